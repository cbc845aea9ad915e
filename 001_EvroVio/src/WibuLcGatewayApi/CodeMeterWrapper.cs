using System;
using System.Collections.Generic;
using CodeMeter;
using NLog;

namespace WibuLcGatewayApi
{
    /// <summary>
    /// The CodeMeter side of a licence transfer through the gateway: the container type of a
    /// local container, its remote context (sent to the gateway as Base64 text), applying the
    /// gateway's remote update and registering a CmActLicense from a licence information file.
    /// Containers are named "mask-serial".
    /// </summary>
    public class CodeMeterWrapper
    {
        static Logger _logger = LogManager.GetCurrentClassLogger();

        private readonly Api _api = new Api();
        private readonly JsonCmContainerType _containerType;
        private readonly string _serial;

        public CodeMeterWrapper(JsonCmContainerType containerType)
        {
            _containerType = containerType;
        }

        public CodeMeterWrapper(string serial)
        {
            _serial = serial;
        }

        /// <summary>
        /// Type of the container: a CmDongle (CmAct id "0") or a CmActLicense with its firm code and
        /// CmAct id; type None when the container cannot be opened.
        /// </summary>
        public JsonCmContainerType GetContainerType()
        {
            HCMSysEntry hbox = Access(_serial, 0);
            if (hbox == null)
            {
                return new JsonCmContainerType();
            }
            try
            {
                CmActLicenseInfo2 info = (CmActLicenseInfo2)_api.CmGetInfo(hbox, CmGetInfoOption.LocalFirmCodeListExt);
                return new JsonCmContainerType
                {
                    firmcode = (info == null) ? 0 : info.FirmCode,
                    cmactid = _api.CmGetCmActId(hbox) ?? JsonCmContainerType.CmActIdDongle
                };
            }
            finally
            {
                _api.CmRelease(hbox);
            }
        }

        /// <summary>
        /// Type of the container for one of its firm codes; null when the container lacks it.
        /// </summary>
        public JsonCmContainerType GetContainerType2(uint firmcode)
        {
            HCMSysEntry hfirm = Access(_serial, firmcode);
            if (hfirm == null)
            {
                return null;
            }
            _api.CmRelease(hfirm);
            JsonCmContainerType type = GetContainerType();
            type.firmcode = firmcode;
            return type;
        }

        /// <summary>
        /// The local containers of this wrapper's container type that hold one of the two firm
        /// codes.
        /// </summary>
        public string[] GetCmContainerList2(uint firmcode1, uint firmcode2)
        {
            List<string> containers = new List<string>();
            HCMSysEntry hsys = _api.CmAccess2(CmAccessOption.Local, new CmAccess2());
            if (hsys == null)
            {
                return containers.ToArray();
            }
            CmBoxInfo[] boxes = _api.CmGetBoxes(hsys, CmGetBoxesOption.AllPorts);
            _api.CmRelease(hsys);
            foreach (CmBoxInfo box in boxes)
            {
                CodeMeterWrapper container = new CodeMeterWrapper(box.BoxMask + "-" + box.SerialNumber);
                JsonCmContainerType type = container.GetContainerType2(firmcode1) ?? container.GetContainerType2(firmcode2);
                if (type != null && type.cmactid == _containerType.cmactid)
                {
                    containers.Add(box.BoxMask + "-" + box.SerialNumber);
                }
            }
            return containers.ToArray();
        }

        /// <summary>
        /// Creates a CmActLicense container from the licence information file (Base64) and hands
        /// back its "mask-serial".
        /// </summary>
        public bool RegisterCmActLicense(string lif, out string serial)
        {
            return ApplyLocally(lif, _api.CmActLicenseRegister, "registering the CmActLicense failed", out serial);
        }

        /// <summary>
        /// The remote context of the container "mask-serial" for this wrapper's firm code, as
        /// Base64.
        /// </summary>
        public bool GetRemoteContext(string serial, out string context)
        {
            context = "";
            HCMSysEntry hbox = Access(serial, 0);
            if (hbox == null)
            {
                _logger.Debug("   CodeMeter: container " + serial + " not found (error " + _api.CmGetLastErrorCode2() + ")");
                return false;
            }
            try
            {
                byte[] buffer = _api.CmGetRemoteContextBuffer(hbox, _containerType.firmcode);
                if (buffer == null)
                {
                    _logger.Debug("   CodeMeter: no remote context of " + serial + " (error " + _api.CmGetLastErrorCode2() + ")");
                    return false;
                }
                context = Convert.ToBase64String(buffer);
                return true;
            }
            finally
            {
                _api.CmRelease(hbox);
            }
        }

        /// <summary>
        /// Applies the remote update (Base64) and hands back the "mask-serial" of the container it
        /// was applied to.
        /// </summary>
        public bool SetRemoteUpdate(string update, out string reply)
        {
            return ApplyLocally(update, _api.CmSetRemoteUpdateBuffer, "the remote update was not applied", out reply);
        }

        /// <summary>
        /// Hands the Base64 data to the local CodeMeter runtime and gives back the "mask-serial" of
        /// the container it went to.
        /// </summary>
        private bool ApplyLocally(string base64, Func<HCMSysEntry, byte[], CmBoxInfo> apply, string failure, out string serial)
        {
            serial = "";
            HCMSysEntry hsys = _api.CmAccess2(CmAccessOption.Local, new CmAccess2());
            if (hsys == null)
            {
                return false;
            }
            try
            {
                CmBoxInfo box = apply(hsys, Convert.FromBase64String(base64));
                if (box == null)
                {
                    _logger.Debug("   CodeMeter: " + failure + " (error " + _api.CmGetLastErrorCode2() + ")");
                    return false;
                }
                serial = box.BoxMask + "-" + box.SerialNumber;
                return true;
            }
            catch (FormatException e)
            {
                _logger.Debug("   " + e.Message);
                return false;
            }
            finally
            {
                _api.CmRelease(hsys);
            }
        }

        /// <summary>
        /// Opens the local container "mask-serial", or its firm item when firmcode is not 0; null
        /// when it is not there.
        /// </summary>
        private HCMSysEntry Access(string serial, uint firmcode)
        {
            string[] parts = serial.Split('-');
            if (parts.Length != 2 || !ushort.TryParse(parts[0], out ushort mask) || !uint.TryParse(parts[1], out uint number))
            {
                return null;
            }
            return _api.CmAccess2(CmAccessOption.Local, new CmAccess2
            {
                BoxMask = mask,
                SerialNumber = number,
                FirmCode = firmcode,
                Ctrl = CmAccess.Option.Force | CmAccess.Option.NoUserLimit
            });
        }
    }
}
