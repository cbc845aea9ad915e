/*
 * Models one CodeMeter license entry in a container. The constructor sets its fixed identity.
 * SetLicenseStatus later supplies the counts and the user list, and SetExpirationTime may be
 * called several times, keeping the earliest nonzero time. Once that time has passed,
 * TotalLicenses and AvailableLicenses report zero, while UsedLicenses keeps its stored value.
 */
using CodeMeter;

namespace EvroVio.Data
{
    public class CmLicense
    {
        private uint firmCode;
        private uint productCode;
        private uint productItemReference;
        private uint licenseQuantity;
        private uint totalLicenses;
        private uint availableLicenses;
        private uint usedLicenses;
        /// <summary>
        /// Starts as an empty array. SetLicenseStatus stores whatever array it is given.
        /// </summary>
        private string[] users;
        /// <summary>
        /// Stays null until a nonzero expiration time arrives. Null means the license never
        /// expires.
        /// </summary>
        private CmTimeExtended effectiveExpirationTime;
        private CmContainer cmContainer;
        private string text;

        public CmContainer CmContainer => cmContainer;
        public uint FirmCode => firmCode;
        public uint ProductCode => productCode;

        /// <summary>
        /// Expired licenses report zero here and in AvailableLicenses, whatever the stored counts
        /// are.
        /// </summary>
        public uint TotalLicenses => IsExpired ? 0 : totalLicenses;
        public uint UsedLicenses => usedLicenses;
        public uint AvailableLicenses => IsExpired ? 0 : availableLicenses;
        public string Users 
        { 
            get
            {
                // The separator is added only between entries. For example, {"a","b"} gives "a|b"
                // and an empty array gives "".
                string usrs = "";
                foreach (string user in users)
                {
                    if (usrs != "")
                        usrs += "|";
                    usrs += user;
                }
                return usrs;
            } 
        }
        public uint ProductItemReference => productItemReference;
        /// <summary>
        /// Mask and Serial are read from the container on each access, not copied.
        /// </summary>
        public ushort Mask => cmContainer.Mask;
        public uint Serial => cmContainer.Serial;
        public uint LicenseQuantity => licenseQuantity;
        public CmTimeExtended EffectiveExpirationTime => effectiveExpirationTime;
        public string Text => text;

        public CmLicense(CmContainer cmContainer, uint firmCode, uint productCode, uint productItemReference, uint licenseQuantity, string text)
        {
            this.firmCode = firmCode;
            this.productItemReference = productItemReference;
            this.licenseQuantity = licenseQuantity;
            this.productCode = productCode;
            this.cmContainer = cmContainer;
            this.text = text;

            // usedLicenses is not set here, so it keeps the field default of 0 until
            // SetLicenseStatus runs.
            effectiveExpirationTime = null;
            totalLicenses = 0;
            availableLicenses = 0;
            users = new string[0];
        }
        /// <summary>
        /// Replaces all four status values together, including the users array reference.
        /// </summary>
        public void SetLicenseStatus(uint totalLicenses, uint availableLicenses, string[] users, uint usedLicenses)
        {
            this.totalLicenses = totalLicenses;
            this.availableLicenses = availableLicenses;
            this.users = users;
            this.usedLicenses = usedLicenses;
        }
        public void SetExpirationTime(CmTime expirationTime)
        {
            SetEffectiveTime(expirationTime);
        }
        /// <summary>
        /// A null time or a zero time is ignored. A stored time is replaced only when none is set,
        /// when it is zero, or when the new time is earlier. For example, with 500 stored, 300
        /// replaces it but 700 leaves 500.
        /// </summary>
        private void SetEffectiveTime(CmTime cmTime)
        {
            if (cmTime != null)
            {
                if (cmTime.SecondsSince01_01_2000 != 0)
                {
                    if (effectiveExpirationTime == null)
                    {
                        effectiveExpirationTime = new CmTimeExtended(cmTime);
                    }
                    else if (effectiveExpirationTime.SecondsSince01_01_2000 == 0)
                    {
                        effectiveExpirationTime = new CmTimeExtended(cmTime);
                    }
                    else if (effectiveExpirationTime.SecondsSince01_01_2000 > cmTime.SecondsSince01_01_2000)
                    {
                        effectiveExpirationTime = new CmTimeExtended(cmTime);
                    }
                }
            }
        }
        public bool IsExpired
        {
            get 
            {
                // With no expiration time the license is never expired. Otherwise it is expired as
                // soon as the stored time is no longer later than now.
                if (effectiveExpirationTime == null)
                {
                    return false;
                }
                else if (this.effectiveExpirationTime.CompareTo(new CmTimeExtended(System.DateTime.Now)) > 0)
                {
                    return false;
                }
                return true;
            }
        }
    }
}
