/*
 * Row model for a license table. The codes, mask and serial are fixed at construction. Name,
 * counts, dates and users are public and filled in afterwards. Key groups rows with the same firm
 * code, product code and dates, and a date in the year 2000 is treated as unset and shown empty.
 */
using System;
using System.Collections.Generic;

namespace EvroVio.Data
{
    public class LicenseTab1
    {
        public string name;

        public uint amount;

        public uint inUse;

        private uint _firmCode;
        private uint _productCode;
        private uint _productItemReference;
        private uint _featureMask;
        private ushort _mask;
        private uint _serial;
        public DateTime expTime;
        public DateTime maintenanceTime;

        public string Key
        {
            // Values are joined with no separator, and the dates use the current culture's default
            // format.
            get {  return string.Format("{0}{1}{2}{3}", _firmCode, _productCode, expTime, maintenanceTime); }
        }
        public string expTimeText
        {
            get
            {
               // Any date in the year 2000, including the DateTime default year only if set so, is
               // shown as empty. Every other year is formatted as yyyy-MM-dd.
               if (expTime.Year == 2000)
                    return string.Empty;
                else
                    return expTime.ToString("yyyy-MM-dd");
            
            }
        }
        public string maintenanceTimeText
        {
            get
            {
                if (maintenanceTime.Year == 2000)
                    return string.Empty;
                else
                    return maintenanceTime.ToString("yyyy-MM-dd");
            }
        }

        public List<LicenseUser> licenseUsers;

        public uint FirmCode => _firmCode;
        public uint ProductCode => _productCode;
        public uint ProductItemReference => _productItemReference;
        public uint FeatureMask => _featureMask;
        public uint Serial => _serial;

        public ushort Mask => _mask;

        public LicenseTab1(uint firmCode, uint productCode, uint productItemReference, uint featureMask, ushort mask, uint serial)
        {
            this._firmCode = firmCode;
            this._productCode = productCode;
            this._productItemReference = productItemReference;
            this._featureMask = featureMask;
            this._mask = mask;
            this._serial = serial;
            this.licenseUsers = new List<LicenseUser>();
        }
        /// <summary>
        /// Copies identity, name and dates only. The amount and inUse counts stay 0, and the user
        /// list starts empty.
        /// </summary>
        public LicenseTab1(LicenseTab1 other)
        {
            this.name = other.name;
            this.expTime = other.expTime;
            this.maintenanceTime = other.maintenanceTime;
            this._firmCode = other.FirmCode;
            this._productCode = other.ProductCode;
            this._productItemReference = other.ProductItemReference;
            this._featureMask = other.FeatureMask;
            this._mask = other.Mask;
            this._serial = other.Serial;
            this.licenseUsers = new List<LicenseUser>();
        }

        public override string ToString()
        {
            // Fixed-width columns for log or list output, with the feature mask shown as 8-wide
            // hexadecimal.
            return string.Format("{0, -45} CmContainer: {1, 3}-{2, -10} FC {3, -7} PC {4, 5} FM {5, 8:X} Used: {6, 3}",
                name, _mask, _serial, _firmCode, _productCode, _featureMask, inUse);
        }
    }
}
