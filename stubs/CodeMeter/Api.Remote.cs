// Stand-in for the CodeMeter .NET API's remote licence transfer calls: reading a container's remote
// context (built from the stand-in's data), applying a remote update and registering a CmActLicense
// from a licence information file. A stand-in cannot check a vendor's update, so it applies none
// and registers no container: both calls fail with UpdateRefused.
using System.Linq;
using System.Text;

namespace CodeMeter
{
    public partial class Api
    {
        /// <summary>Error code of a refused update or registration.</summary>
        public const CmError UpdateRefused = (CmError)1000;

        /// <summary>The CmAct id of the handle's container; null for a CmDongle.</summary>
        public string CmGetCmActId(HCMSysEntry handle)
        {
            if (!Valid(handle) || handle.Box == null)
                return null;
            return handle.Box.CmActId;
        }

        /// <summary>
        /// The remote context of the handle's container for one firm code: the container, its CmAct
        /// id and the product items of that firm code, one per line. Null when the handle is no
        /// container or the container lacks the firm code.
        /// </summary>
        public byte[] CmGetRemoteContextBuffer(HCMSysEntry handle, uint firmCode)
        {
            if (!Valid(handle) || handle.Box == null)
                return null;
            CmData.Box box = handle.Box;
            if (!box.FirmCodes.Contains(firmCode) && !box.Items.Any(i => i.FirmCode == firmCode))
            {
                Fail(CmError.EntryNotFound);
                return null;
            }
            StringBuilder context = new StringBuilder();
            context.AppendLine("Container " + box + " CmActId " + (box.CmActId ?? "-") + " FirmCode " + firmCode);
            foreach (CmData.Item i in box.Items.Where(i => i.FirmCode == firmCode))
                context.AppendLine(string.Format("Item {0} {1} {2} FeatureMap {3} Quantity {4}", i.FirmCode, i.ProductCode, i.Ref, i.FeatureMap, i.Quantity));
            Ok(handle);
            return Encoding.UTF8.GetBytes(context.ToString());
        }

        /// <summary>Applies a remote update; refused by this stand-in (null, UpdateRefused).</summary>
        public CmBoxInfo CmSetRemoteUpdateBuffer(HCMSysEntry handle, byte[] update)
        {
            if (Valid(handle))
                _lastError = UpdateRefused;
            return null;
        }

        /// <summary>
        /// Registers a CmActLicense container from a licence information file; refused by this
        /// stand-in (null, UpdateRefused).
        /// </summary>
        public CmBoxInfo CmActLicenseRegister(HCMSysEntry handle, byte[] licenseInformationFile)
        {
            if (Valid(handle))
                _lastError = UpdateRefused;
            return null;
        }
    }
}
