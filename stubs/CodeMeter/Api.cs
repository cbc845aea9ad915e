// Stand-in for the CodeMeter runtime's .NET API (class CodeMeter.Api): the calls the licence
// manager makes, answered from the data file described in CmData.cs. Opening a handle needs the
// server, container and item to be in that data; nothing here changes a licence.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace CodeMeter
{
    public partial class Api
    {
        internal readonly CmData Data = CmData.Load();
        CmError _lastError;

        /// <summary>
        /// Opens the runtime (no mask, serial or firm code), a container, a firm item (product
        /// code 0) or a product item. Local and LocalLan reach the local runtime, Lan the server
        /// named in Servername, which must be one of the data's servers. Null when not found.
        /// </summary>
        public HCMSysEntry CmAccess2(CmAccessOption option, CmAccess2 access)
        {
            string server = option == CmAccessOption.Lan ? access.Servername : "localhost";
            if (option == CmAccessOption.Lan && !Data.Servers.Contains(server))
                return Fail(CmError.ServerNotFound);
            if (access.BoxMask == 0 && access.SerialNumber == 0 && access.FirmCode == 0)
                return Ok(new HCMSysEntry { Server = server });

            CmData.Box box = Data.Boxes.FirstOrDefault(b => b.Server == server
                && (access.BoxMask == 0 || b.Mask == access.BoxMask)
                && (access.SerialNumber == 0 || b.Serial == access.SerialNumber)
                && (access.FirmCode == 0 || b.FirmCodes.Contains(access.FirmCode) || b.Items.Any(i => i.FirmCode == access.FirmCode)));
            if (box == null)
                return Fail(CmError.BoxNotFound);
            if (access.FirmCode == 0)
                return Ok(new HCMSysEntry { Server = server, Box = box });
            if (access.ProductCode == 0)
                return box.FirmCodes.Contains(access.FirmCode) ? Ok(new HCMSysEntry { Server = server, Box = box }) : Fail(CmError.EntryNotFound);

            CmData.Item item = box.Items.FirstOrDefault(i => i.FirmCode == access.FirmCode && i.ProductCode == access.ProductCode
                && (access.ProductItemReference == 0 || i.Ref == access.ProductItemReference));
            return item == null ? Fail(CmError.EntryNotFound) : Ok(new HCMSysEntry { Server = server, Box = box, Item = item });
        }

        public bool CmRelease(HCMSysEntry handle)
        {
            if (!Valid(handle))
                return false;
            handle.Released = true;
            return true;
        }

        public CmError CmGetLastErrorCode2() => _lastError;

        /// <summary>The remote licence servers of the data.</summary>
        public string[] CmGetServers(CmGetServersOption option) => Data.Servers.ToArray();

        /// <summary>The containers on the handle's server; Usb: only the CmDongles.</summary>
        public CmBoxInfo[] CmGetBoxes(HCMSysEntry handle, CmGetBoxesOption option)
        {
            if (!Valid(handle))
                return new CmBoxInfo[0];
            return Data.Boxes.Where(b => b.Server == handle.Server && (option != CmGetBoxesOption.Usb || b.Usb))
                .Select(b => new CmBoxInfo { BoxMask = b.Mask, SerialNumber = b.Serial }).ToArray();
        }

        /// <summary>The product items of one firm code in the given container.</summary>
        public CmBoxEntry2[] CmGetBoxContents2(HCMSysEntry handle, CmGetBoxContentsOption option, uint firmCode, CmBoxInfo boxInfo)
        {
            if (!Valid(handle))
                return new CmBoxEntry2[0];
            return Data.Boxes.Where(b => b.Server == handle.Server && b.Mask == boxInfo.BoxMask && b.Serial == boxInfo.SerialNumber)
                .SelectMany(b => b.Items).Where(i => i.FirmCode == firmCode).Select(Entry).ToArray();
        }

        /// <summary>
        /// System, ClusterList and UserListExt ask a runtime handle; LocalFirmCodeListExt a
        /// container (null for a CmDongle); the others a product item. Null on a wrong handle.
        /// </summary>
        public object CmGetInfo(HCMSysEntry handle, CmGetInfoOption option)
        {
            if (!Valid(handle))
                return null;
            IEnumerable<CmData.Box> boxes = Data.Boxes.Where(b => b.Server == handle.Server);
            switch (option)
            {
                case CmGetInfoOption.System:
                    return new CmSystem { LanServer = handle.Server == "localhost" && Data.LanServer };
                case CmGetInfoOption.LocalFirmCodeListExt when handle.Box != null:
                    return handle.Box.CmActId == null ? null : new CmActLicenseInfo2 { FirmCode = handle.Box.FirmCodes.FirstOrDefault() };
                case CmGetInfoOption.LicenseTransferCheck when handle.Item != null:
                    return CmLtTransferOptions.None;
                case CmGetInfoOption.BoxEntryExt when handle.Item != null:
                    return Entry(handle.Item);
                case CmGetInfoOption.LicenseInfo when handle.Item != null:
                    string name = handle.Item.Name;
                    return new[] { new CmEntryData { Ctrl = (uint)CmGetInfoOption.LimAccount, Data = Encoding.Unicode.GetBytes(name), DataLen = (uint)name.Length } };
                case CmGetInfoOption.ClusterList:
                    return (from b in boxes from i in b.Items where i.Users.Count > 0
                            select new CmNetInfoCluster { FirmCode = i.FirmCode, ProductItemRef = i.Ref, Mask = b.Mask, Serial = b.Serial, UsedLicenses = (uint)i.Users.Count }).ToArray();
                case CmGetInfoOption.UserListExt:
                    return (from b in boxes from i in b.Items from u in i.Users
                            select new CmNetInfoUserExt
                            {
                                FirmCode = i.FirmCode, ProductItemRef = i.Ref, Mask = b.Mask, Serial = b.Serial, ClientAddress = u.Address,
                                Credential = new CmNetInfoUserExt.CmCredential { Domain = u.Domain, Username = u.Name }
                            }).ToArray();
            }
            Fail(CmError.InvalidHandle);
            return null;
        }

        static CmBoxEntry2 Entry(CmData.Item i) => new CmBoxEntry2
        {
            FirmCode = i.FirmCode, ProductCode = i.ProductCode, ProductItemRef = i.Ref, ModuleRef = i.ModuleRef,
            FeatureMap = i.FeatureMap, LicenseQuantity = i.Quantity, ExpirationTime = Time(i.Expiry), MaintenancePeriodEnd = Time(i.MaintenanceEnd)
        };

        static CmTime Time(DateTime? date) =>
            new CmTime(date == null ? 0 : (uint)(date.Value - new DateTime(2000, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds);

        bool Valid(HCMSysEntry handle) => (handle != null && !handle.Released) || Fail(CmError.InvalidHandle) != null;

        HCMSysEntry Ok(HCMSysEntry handle)
        {
            _lastError = CmError.NoError;
            return handle;
        }

        HCMSysEntry Fail(CmError error)
        {
            _lastError = error;
            return null;
        }
    }
}
