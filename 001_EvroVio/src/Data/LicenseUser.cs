/*
 * Holds one license user, with fields preset to " - " for display.
 */
namespace EvroVio.Data
{
    public class LicenseUser
    {
        public string userName;
        public string machineName;
        public string ip;

        public LicenseUser()
        {
            this.userName = " - ";
            this.machineName = " - ";
            this.ip = " - ";
        }

        public override string ToString()
        {
            string tmpIP = ip;
            // The IPv6 loopback "::1" is shown as "localhost". Every other address is printed
            // unchanged.
            if (ip == "::1")
                tmpIP = "localhost";

            return string.Format("{0,-20}| {1,-30}| {2, -20}",
                userName, machineName, tmpIP);
        }
    }
}
