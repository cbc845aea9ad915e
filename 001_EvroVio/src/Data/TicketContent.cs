/*
 * Collects the gateway's information for one ticket into a list of License entries. storeLicenses
 * first scans every license to set the ticket-wide activation flag, then merges each JSON license
 * by itemid, counting repeats. Because checkForLicenseUpdate reads that flag, the scan has to come
 * first. setTicketUpdateStatus, checkLCticketStatus and getActiveContainer then derive the
 * ticket's update, status and container values from the stored data. Only tickets[0] of the
 * response is read.
 */
using System.Collections.Generic;
using System.Linq;
using NLog;
using static WibuLcGatewayApi.JsonLicense;

namespace EvroVio.Data
{
    public class TicketContent
    {

        static Logger _logger = LogManager.GetCurrentClassLogger();

        private string _ticketID;
        private List<License> _licenses;

        /// <summary>
        /// These flags are turned on only by the methods below, and only the property setters turn
        /// them off again.
        /// </summary>
        private bool _needsUpdate;
        private bool _isActivated;
        private bool _needsRepair;
        private string _lcTicketStatus;

        public TicketContent(string ticketID)
        {
            _ticketID = ticketID;
            _needsUpdate = false;
            _isActivated = false;
            _needsRepair = false;

            _licenses = new List<License>();

            _lcTicketStatus = null;
        }

        public string TicketID
        {
            get { return _ticketID; }
            set { _ticketID = value; }
        }
        public List<License> Licenses
        {
            get { return _licenses; }
            set { _licenses = value; }
        }
        public bool NeedsUpdate
        {
            get { return _needsUpdate; }
            set { _needsUpdate = value; }
        }
        public bool IsActivated
        {
            get { return _isActivated; }
            set { _isActivated = value; }
        }
        public bool NeedsRepair
        {
            get { return _needsRepair; }
            set { _needsRepair = value; }
        }
        public string LCticketStatus
        {
            get { return _lcTicketStatus; }
            set { _lcTicketStatus = value; }
        }

        private void getTicketActivationStatus(WibuLcGatewayApi.JsonLicense[] ticketLicenses)
        {
            foreach (WibuLcGatewayApi.JsonLicense jsonLicense in ticketLicenses)
            {
                if (jsonLicense.cmcontainer != "")
                {
                    // ORed across licenses, so one qualifying license makes the whole ticket count
                    // as activated. Licenses with an empty container are skipped.
                    _isActivated |= jsonLicense.ActionDeactivate || jsonLicense.ActionConfirm;
                }
            }
        }

        private bool checkForLicenseUpdate(WibuLcGatewayApi.JsonLicense license)
        {
            // True only when one of these action flags is set and the ticket as a whole is
            // activated.
            if (license.ActionActivate || license.ActionReplace || license.ActionToBeReplaced || license.ActionWithdraw || license.ActionAutoUpdate)
            {
                if (_isActivated)
                    return true;
                else
                    return false;
            }
            else
                return false;
        }

        /// <summary>
        /// Requires the response to contain at least one ticket, since tickets[0] is indexed
        /// directly.
        /// </summary>
        public void storeLicenses(WibuLcGatewayApi.JsonTicketInformation ticketInformation)
        {
            _logger.Debug(" * Method 'storeLicenses' called for each License in JsonTicket:");

            // have to sweep through all licenses variables to get full ticket activationStatus
            getTicketActivationStatus(ticketInformation.result.tickets[0].licenses);


            for (int iJsonLicense = 0; iJsonLicense < ticketInformation.result.tickets[0].licenses.Count(); iJsonLicense++)
            {
                string actualItemId = ticketInformation.result.tickets[0].licenses[iJsonLicense].itemid;
                _logger.Debug("   JsonTicketInfo.License[" + iJsonLicense.ToString() + "]:");
                // Holds the index of the first stored license with the same itemid, or -1 when
                // there is none.
                int modifyCase = checkForExistingLicense(actualItemId);
                if (modifyCase == -1)
                {
                    // -> add case
                    License licenseTempStore = new License();
                    licenseTempStore.itemID = ticketInformation.result.tickets[0].licenses[iJsonLicense].itemid;
                    licenseTempStore.name = ticketInformation.result.tickets[0].licenses[iJsonLicense].name;
                    // The count starts at 1 and is raised by each later entry with the same
                    // itemid.
                    licenseTempStore.amount = 1;
                    licenseTempStore.container = ticketInformation.result.tickets[0].licenses[iJsonLicense].cmcontainer;
                    // An entry that still offers activation is stored as not activated.
                    licenseTempStore.activated = !ticketInformation.result.tickets[0].licenses[iJsonLicense].ActionActivate;
                    licenseTempStore.replaced = ticketInformation.result.tickets[0].licenses[iJsonLicense].ActionToBeReplaced;
                    licenseTempStore.Update = checkForLicenseUpdate(ticketInformation.result.tickets[0].licenses[iJsonLicense]);

                    Licenses.Add(licenseTempStore);
                    _logger.Info("   --> Added: '" + licenseTempStore.name + "'");
                }
                else
                {
                    // -> equal case; update license infos
                    if (Licenses[modifyCase].replaced == false)
                    {
                        Licenses[modifyCase].amount += 1;
                        _logger.Debug(string.Format("   --> Equal case found at Licenses[{0}];  Counting up to  {1}", modifyCase, Licenses[modifyCase].amount));
                    }
                    // Each repeat overwrites Update, so the last occurrence decides the flag. A
                    // later false does not clear updateText.
                    Licenses[modifyCase].Update = checkForLicenseUpdate(ticketInformation.result.tickets[0].licenses[iJsonLicense]);
                }
            }
            _logger.Debug("");
        }

        /// <summary>
        /// Linear search that returns the first match. The progress string is logged only when
        /// nothing is found.
        /// </summary>
        private int checkForExistingLicense(string itemid)
        {
            string logstring = "    Checking licenses in actualTicket object.";
            for (int iLicense = 0; iLicense < Licenses.Count; iLicense++)
            {
                logstring += string.Format(" [{0}/{1}]", iLicense + 1, Licenses.Count);
                if (Licenses[iLicense].itemID == itemid)
                {
                    return iLicense;
                }
            }
            _logger.Debug(logstring);
            return -1;
        }

        public void setTicketUpdateStatus()
        {
            _logger.Debug(" * Method 'setTicketUpdateStatus' called.");
            // Can set NeedsUpdate to true but never back to false.
            foreach (License license in Licenses)
            {
                if (license.Update)
                    NeedsUpdate = true;
            }

            if (NeedsUpdate)
                _logger.Debug("   ! needs update.");
            else
                _logger.Debug("   no update available.");
            _logger.Debug("");
        }

        public void checkLCticketStatus(WibuLcGatewayApi.JsonTicketInformation ticketInformation)
        {
            _logger.Debug(" * Method 'checkLCticketStatus' ...");
            foreach (WibuLcGatewayApi.JsonLicense license in ticketInformation.result.tickets[0].licenses)
            {
                Action licenseStatus = (Action)license.actionmask;

                // Overwritten on each iteration, so it ends as the last license's action.
                _lcTicketStatus = licenseStatus.ToString();
                _logger.Debug("   " + LCticketStatus + " for " + license.name);

                // Any license in the Confirm state marks the ticket as needing repair, and the
                // flag stays set.
                if (licenseStatus == Action.Confirm)
                {
                    NeedsRepair = true;
                }
            }
            _logger.Debug("");
        }

        /// <summary>
        /// Gathers the distinct non-empty containers in list order. It returns "" when there are
        /// none and the first one when there are several, logging a warning in that case.
        /// </summary>
        public string getActiveContainer()
        {
            List<string> activeContainerList = new List<string>();

            _logger.Debug(" * Collecting the active CmContainers in the ticket (should be only one) ...");
            foreach (License license in Licenses)
            {
                if ((license.container != "") && !activeContainerList.Contains(license.container))
                {
                    activeContainerList.Add(license.container);

                    _logger.Debug("   >" + license.container + " added.");
                }
            }
            _logger.Debug(string.Format("   ... {0} found.", activeContainerList.Count));

            if (activeContainerList.Count() == 0)
            {
                _logger.Debug("   ! Ticket is not activated!");
                return "";
            }
            else if (activeContainerList.Count() > 1)
            {
                _logger.Debug(" ! Ticket items were activated on different CmContainers. First deactivate all affected licenses.");
            }


            return activeContainerList[0];
        }

        public string ToString()
        {
            string tmpString = "";
            foreach (License lic in Licenses)
            {
                tmpString += string.Format("{0:-30} | n: {1} \n", lic.name, lic.amount);
            }
            return string.Format("TicketID: {0}\n" +
                "Lizenzen: {1}\n" +
                "Status:   {2}\n" +
                "--------------------------------------\n" +
                "{3}", TicketID, Licenses.Count, LCticketStatus, tmpString);
        }
    }
}
