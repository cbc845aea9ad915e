/*
 * Holds one license item from a ticket as public fields. Setting Update to true also loads the
 * localized "update available" text into updateText.
 */
using System.Resources;

namespace EvroVio.Data
{
    public class License
    {
        public string itemID;
        public string name;
        public int amount;
        private bool _update;
        public bool activated;
        public bool replaced;

        public bool Update
        {
            set
            {
                _update = value;
                // Setting false stores the flag but leaves any earlier updateText unchanged.
                if (value == true)
                {
                    ResourceManager languageCache = new ResourceManager("EvroVio.Properties.Resources", typeof(Program).Assembly);
                    updateText = languageCache.GetString("Status_UpdateAvailable");
                }
            }
            get { return _update; }
        }

        public string container = "";
        public string updateText = "";

        /// <summary>
        /// Lists the main fields one per line. The replaced flag and updateText are not included.
        /// </summary>
        public string ToString()
        {
            return string.Format("itemID:    {0}\n" +
                "name:      {1}\n" +
                "amount:    {2}\n" +
                "container: {3}\n" +
                "update:    {4}\n" +
                "activated: {5}\n", itemID, name, amount, container, _update.ToString(), activated.ToString());
        }
    }
}
