using System;

namespace WibuLcGatewayApi
{
    /// <summary>
    /// A kind of container that licences can be activated in: a firm code and a CmAct id. The
    /// CmAct id tells the kind: "" none, "0" a CmDongle, CmActIdLicense and CmActIdLicenseOld the
    /// two generations of CmActLicense.
    /// </summary>
    public class JsonCmContainerType
    {
        public enum CmContainerType
        {
            None,
            CmDongle,
            CmActLicense,
            CmActLicenseOld
        }

        public const string CmActIdDongle = "0";
        public const string CmActIdLicense = "1001";
        public const string CmActIdLicenseOld = "1000";

        public string id = "";
        public uint firmcode;
        public string cmactid = "";
        public string name = "";

        /// <summary>
        /// Throws on a CmAct id that is none of the known ones.
        /// </summary>
        public CmContainerType getCmContainerType()
        {
            switch (cmactid)
            {
                case "":
                    return CmContainerType.None;
                case CmActIdDongle:
                    return CmContainerType.CmDongle;
                case CmActIdLicense:
                    return CmContainerType.CmActLicense;
                case CmActIdLicenseOld:
                    return CmContainerType.CmActLicenseOld;
                default:
                    throw new ArgumentException("Unknown CmActID: " + cmactid);
            }
        }
    }
}
