/*
 * Main window that lists the licenses in local CodeMeter containers on the first tab, looks up
 * tickets at a gateway and activates, deactivates, updates or repairs them against a local
 * container on the second tab, and edits the CodeMeter server search list through cmu32 on the
 * configuration tab. The constructor builds everything in a fixed order. It then either fills the
 * container list or hands over to the silent-mode path, which picks a ticket, checks it for an
 * update and exits when there is nothing to do. Ticket work runs through reloadTicket, which
 * refreshes the shared TicketInformation and actualTicket fields that the activation,
 * deactivation, update and repair methods read. Each license operation is a chain of gateway calls
 * and local container steps that stops at the first failed step and reports it through
 * StepFailProcess.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Resources;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using EvroVio;
using EvroVio.common;
using EvroVio.Properties;
using EvroVio.Data;
using WibuLcGatewayApi;
using System.IO;
using System.Diagnostics;

namespace EvroVio
{
    public partial class Main_Form : Form
    {
        // CLASS MEMBERS
        private static NLog.Logger _logger = NLog.LogManager.GetCurrentClassLogger();
        /// <summary>
        /// Looks up localized strings from EvroVio.Properties.Resources. GetString reads
        /// CurrentUICulture at call time, so every lookup follows the culture chosen in the
        /// constructor.
        /// </summary>
        private ResourceManager _rm;
        /// <summary>
        /// Created only outside silent mode, so it stays null there; Timer_splash_Tick and
        /// getTicketInformation check for null before using it.
        /// </summary>
        private SplashScreen _splashScreen;
        /// <summary>
        /// Holds the settings and the user data (stored tickets, LastUsed, LastUpdated), which is
        /// written back with writeUsrXML on close, after a ticket is added and before each
        /// silent-mode exit.
        /// </summary>
        private Configuration _config;
        /// <summary>
        /// False while the constructor builds the form and briefly inside SilentMode. The tab,
        /// container and ticket selection handlers return early while it is false, so filling
        /// controls during setup does not start loads.
        /// </summary>
        private bool _initialized;
        /// <summary>
        /// Re-entry guards for resizeColumn and resizeColumn2: a call made while its flag is true
        /// skips the width change. The constructor sets both to true before the first call, so that
        /// call only clears the flag.
        /// </summary>
        private bool _lvResizing;
        private bool _lvResizing2;
        /// <summary>
        /// Set when silent mode fell back to the normal window. From then on every switch to the
        /// first tab reloads the container list, because the silent start never filled it.
        /// </summary>
        private bool _fallbackFromSilentMode = false;
        /// <summary>
        /// Gate read by SetVisibleCore: while it is false, every request to show the form is turned
        /// into a hide. It becomes true when the splash timer fires or when silent mode finds an
        /// update.
        /// </summary>
        private bool _allowshowform = false;
        // LC members
        private JsonTicketInformation TicketInformation;
        /// <summary>
        /// The ticket chosen in the combo box, rebuilt on each reloadTicket. Activation,
        /// deactivation, update and repair read its TicketID and its active container.
        /// </summary>
        private TicketContent actualTicket;
        // Sorter members
        ListViewItemSorter serverItemsSorter;
        /// <summary>
        /// Both sorters start on column 0 with SortOrder.None. The column-click handlers change
        /// them in place and then call Sort.
        /// </summary>
        ListViewItemSorter ticketItemsSorter;


        #region <Constructors>

        /// <summary>
        /// The setup order matters. Culture comes before InitializeComponent, the form stays hidden
        /// through SetVisibleCore, and _initialized stays false until the sorters are attached, so
        /// the handlers raised by filling controls during setup do nothing.
        /// </summary>
        public Main_Form()
        {
            _initialized = false;
            _config = new Configuration();

            // Setting culture for localization
            _rm = new ResourceManager("EvroVio.Properties.Resources", Assembly.GetExecutingAssembly());
            // '049' switches both culture and UI culture to de-DE and '044' to the invariant
            // culture; any other value keeps the thread's culture. This has to run before
            // InitializeComponent, because ApplyResources picks the localized control texts by
            // CurrentUICulture.
            if (_config.Language == "049")
            {
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
                Thread.CurrentThread.CurrentUICulture = new CultureInfo("de-DE");
            }
            else if (_config.Language == "044")
            {
                // An empty culture name gives the invariant culture, so ApplyResources and _rm
                // fall back to the neutral resources.
                Thread.CurrentThread.CurrentCulture = new CultureInfo("");  // en-US
                Thread.CurrentThread.CurrentUICulture = new CultureInfo("");
            }

            // Create splash screen instance
            if (!_config.SilentMode)
            {
                // In silent mode no splash is created, so nothing is visible until
                // SilentModeUpdate finds an update and shows the form.
                _splashScreen = new SplashScreen();
                _splashScreen.Show();
            }

            // Every control used below exists only after this call.
            InitializeComponent();

            // Runs after InitializeComponent and overwrites the designer colours of every button,
            // including the flat colours set for B_Refresh_CmContainer.
            CD_Formatting();

            // The flag is set to true first, so this call only resets it to false and leaves the
            // widths alone. From then on the Resize handlers do the fitting.
            _lvResizing = true;
            resizeColumn();
            _lvResizing2 = true;
            resizeColumn2();

            // The ticket tab starts with the item list and both action panels hidden behind the
            // placeholders. showTicketItems and showThirdPart swap them in once a ticket is
            // loaded.
            lView_TicketItems.Visible = false;
            panel_Placeholder2.Visible = true;
            panel_Quelle.Visible = false;
            panel_Ziel.Visible = false;
            panel_Placeholder.Visible = true;
            btn_Update.Visible = false;

            // tooltip for Tab 3 Info Icon
            toolTip_ServerInfo.SetToolTip(infoIconTab3, _rm.GetString("ToolTip_LicenseServer"));

            // logging
            string myMode = "Normal";
            if (_config.SilentMode)
            {
                myMode = "Silent";
            }
            _logger.Info(" ");
            _logger.Info("-------------------------------------------------------------------");
            _logger.Info("Starting the License Manager");
            _logger.Info("-------------------------------------------------------------------");
            _logger.Info("");
            _logger.Info("Mode: " + myMode);
            _logger.Info("Language: " + _config.Language);
            _logger.Info("The Server URL of the WebDepot is set to: " + _config.GatewayURL);
            _logger.Debug("Local user data is stored in: " + _config.PathUsrData);
            _logger.Info("");
            _logger.Info("-------------------------------------------------------------------");

            // Info in status bar
            toolStripStatusLabel1.Text = _rm.GetString("UserName") + ": " + System.Environment.UserDomainName + "\\" + System.Environment.UserName;
            // The status bar shows the user with domain, the host name and the first IPv4 address,
            // with all addresses in the tooltip of the third label.
            toolStripStatusLabel2.Text = _rm.GetString("MachineName") + ": " + Dns.GetHostName();
            string IP_adrAll;
            toolStripStatusLabel3.Text = "IP: " + GetIPAddress(out IP_adrAll);
            toolStripStatusLabel3.ToolTipText = IP_adrAll;
            statusStrip1.ShowItemToolTips = true;
            _logger.Debug("\n" + IP_adrAll);

            // Setup order: server state and search list for the configuration tab, then the stored
            // tickets, then the about texts, then the title. LoadPreviousSession only fills the
            // combo box without selecting an item, so no ticket is loaded here.
            InitializeTab3();

            LoadPreviousSession();

            InitializeTab4();

            SetTitle();

            // The sorters are attached before any license list is filled. With SortOrder.None
            // their Compare returns 0 for every pair, so rows keep their insertion order.
            serverItemsSorter = new ListViewItemSorter();
            lView_ServerContent.ListViewItemSorter = serverItemsSorter;

            ticketItemsSorter = new ListViewItemSorter();
            lView_TicketItems.ListViewItemSorter = ticketItemsSorter;

            // From here on the selection handlers are live. In silent mode SilentMode picks a
            // ticket and the first tab stays empty; otherwise refreshContainerListTab1 selects the
            // first container, which in turn loads its licenses.
            _initialized = true;

            if (_config.SilentMode)
            {
                SilentMode();
                return;
            }
            // Only reached outside silent mode, because the silent branch returns before it.
            refreshContainerListTab1();
        }
        #endregion


        #region <Content>
        /// <summary>
        /// Gives column 0 of the server list whatever width the other six columns leave, minus 15
        /// pixels. Example: a client width of 800 with six other columns of 100 each leaves 800 -
        /// 600 - 15 = 185.
        /// </summary>
        private void resizeColumn()
        {
            if (!_lvResizing)
            {
                _lvResizing = true;
                lView_ServerContent.Columns[0].Width = lView_ServerContent.ClientRectangle.Width -
                    lView_ServerContent.Columns[1].Width -
                    lView_ServerContent.Columns[2].Width -
                    lView_ServerContent.Columns[3].Width -
                    lView_ServerContent.Columns[4].Width -
                    lView_ServerContent.Columns[5].Width -
                    lView_ServerContent.Columns[6].Width - 15;
            }
            // The flag is cleared on every path, so only a call made while it is still set is
            // skipped.
            _lvResizing = false;
        }

        /// <summary>
        /// The same fitting for the ticket list, which has five columns: column 0 gets the client
        /// width minus columns 1 to 4 and 15 pixels.
        /// </summary>
        private void resizeColumn2()
        {
            if (!_lvResizing2)
            {
                _lvResizing2 = true;
                lView_TicketItems.Columns[0].Width = lView_TicketItems.ClientRectangle.Width -
                    lView_TicketItems.Columns[1].Width -
                    lView_TicketItems.Columns[2].Width -
                    lView_TicketItems.Columns[3].Width -
                    lView_TicketItems.Columns[4].Width - 15;
            }
            _lvResizing2 = false;
        }
        /// <summary>
        /// Wired in the designer to the list's Resize event, so the first column follows the window
        /// size.
        /// </summary>
        private void LView_ServerContent_Resize(object sender, EventArgs e)
        {
            resizeColumn();
        }

        private void LView_TicketItems_Resize(object sender, EventArgs e)
        {
            resizeColumn2();
        }

        /// <summary>
        /// Only IPv4 addresses are used. The tooltip gets a heading plus one address per line. The
        /// status text shows the first address, followed by ", ..." when there are more, and
        /// nothing without one.
        /// </summary>
        private string GetIPAddress(out string IP_adrAll)
        {
            string IPs = "";
            IP_adrAll = "";
            List<string> localIP = new List<string>();
            IPHostEntry host;
            // Resolves the local host name through DNS and walks the returned addresses in their
            // given order, keeping only the InterNetwork ones.
            host = Dns.GetHostEntry(Dns.GetHostName());
            foreach (IPAddress ip in host.AddressList)
            {
                if (ip.AddressFamily == AddressFamily.InterNetwork)
                {
                    localIP.Add(Convert.ToString(ip));
                    // The heading is added once, before the first address, so a host without IPv4
                    // addresses leaves IP_adrAll empty.
                    if (IP_adrAll == "")
                    {
                        IP_adrAll = _rm.GetString("ToolTip_IP_Head");
                    }
                    IP_adrAll += "\n"+ Convert.ToString(ip);
                }
            }
            IPs += localIP.FirstOrDefault();
            if (localIP.Count > 1)
            {
                IPs += ", ...";
            }
            return IPs;
        }

        /// <summary>
        /// Copies the stored ticket numbers into the combo box in stored order, so combo indices
        /// match the indices kept in LastUsed and LastUpdated.
        /// </summary>
        private void LoadPreviousSession()
        {
            _logger.Info("Loading the user data of the previous session into Tab 2.");
            foreach (string ticket in _config.UsrData.ActivatedTickets)
            {
                cB_TicketList.Items.Add(ticket);
            }

            // With no stored tickets the combo box shows a hint text instead of an item.
            if (cB_TicketList.Items.Count == 0)
            {
                // No tickets available
                _logger.Debug("   No tickets activated yet, leaving method.");
                cB_TicketList.Text = _rm.GetString("Text_noActiveTickets");
                return;
            }
        }


        /// <summary>
        /// Reacts only after construction. Choosing the second tab with tickets starts the 50 ms
        /// timer instead of selecting at once, and its tick selects the remembered ticket. Choosing
        /// the first tab reloads the containers only after a silent-mode fallback.
        /// </summary>
        private void tabControlBar_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!_initialized)
            {
                return;
            }
            if (tabControlBar.SelectedIndex == 1)
            {
                if (cB_TicketList.Items.Count == 0)
                {
                    cB_TicketList.Text = _rm.GetString("Text_noActiveTickets");
                }
                else
                {
                    timer_tab2delay.Start();
                    _logger.Debug("   (Delay started)");
                }
            }
            if (tabControlBar.SelectedIndex == 0)
            {
                if (_fallbackFromSilentMode)
                {
                    refreshContainerListTab1();
                }
            }
        }

        /// <summary>
        /// Saves the user data on every normal close, including LastUsed changed by ticket
        /// selection.
        /// </summary>
        private void Main_Form_FormClosing(object sender, FormClosingEventArgs e)
        {
            _config.writeUsrXML();
            _logger.Debug("Application was closed. User config has been saved.");
        }

        /// <summary>
        /// The designer enables this timer with a 3000 ms interval. On the first tick with a splash
        /// it disables itself, so the splash closes once and the form is allowed to show. In silent
        /// mode the timer keeps ticking and does nothing.
        /// </summary>
        private void Timer_splash_Tick(object sender, EventArgs e)
        {
            // if the splash screen is open when the timer ticks
            if (!_config.SilentMode && (_splashScreen != null))
            {
                timer_splash.Enabled = false;

                // close the splash screen
                _splashScreen.Close();
                // _allowshowform must be true before Visible is set, otherwise SetVisibleCore
                // turns the request into a hide.
                _allowshowform = true;
                this.Visible = true;
                _logger.Debug("");
                _logger.Debug("Splash Screen close.");
                _logger.Debug("Main_Form to foreground.");
                _logger.Debug("");
            }
        }

        /// <summary>
        /// Every show request made before _allowshowform is set reaches the base class as false,
        /// which keeps the form hidden behind the splash or during silent mode. After that the
        /// requested value passes through unchanged.
        /// </summary>
        protected override void SetVisibleCore(bool value)
        {
            // Sets the value of the AllowVisible property.
            base.SetVisibleCore(_allowshowform ? value : _allowshowform);
        }

        /// <summary>
        /// One-shot: it disables itself first, then picks the ticket index remembered in user data,
        /// LastUpdated in silent mode and LastUsed otherwise. A change of SelectedIndex raises
        /// CB_TicketList_SelectedIndexChanged, which loads the ticket.
        /// </summary>
        private void timer_tab2delay_Tick(object sender, EventArgs e)
        {
            timer_tab2delay.Enabled = false;
            _logger.Debug("   (Delay ended)");
            if (_config.SilentMode)
            {
                cB_TicketList.SelectedIndex = _config.UsrData.LastUpdated;
                _logger.Debug("   Ticket to be updated selected.");
            }
            else
            {
                cB_TicketList.SelectedIndex = _config.UsrData.LastUsed;
                _logger.Debug("   Last used ticket selected.");
            }
        }
        #endregion

        #region <SharedEvents>

        // Applies the flat formatting to all buttons of the form
        public void CD_Formatting()
        {
            // Counts the restyled buttons for the log line only.
            var i = 0;
            // GetAll matches the exact runtime type Button, so instances of classes derived from
            // Button would not be restyled.
            foreach (Button button in GetAll(this, typeof(Button)))
            {
                button.FlatStyle = FlatStyle.Flat;
                button.BackColor = Color.LightGray;
                button.FlatAppearance.BorderColor = Color.DimGray;
                button.FlatAppearance.MouseDownBackColor = Color.Gray;  // Color.DimGray takes shape of button borders
                button.FlatAppearance.MouseOverBackColor = Color.DarkGray;
                i++;
            }
            _logger.Debug(string.Format("   {0} Buttons colorized", i));
        }

        // Helper function to get all widgets (GroupBoxes, etc.) contained in a Form
        public IEnumerable<Control> GetAll(Control control, Type type)
        {
            // Walks the control tree depth first: matches from the children's subtrees come first,
            // then this level's direct children, all filtered by exact runtime type. The sequence
            // is lazy and reads the Controls collections only when it is enumerated.
            var controls = control.Controls.Cast<Control>();

            return controls.SelectMany(ctrl => GetAll(ctrl, type))
                      .Concat(controls)
                      .Where(c => c.GetType() == type);
        }

        /// <summary>
        /// Shows the progress suffix in the title and a wait cursor while the container list
        /// reloads, then restores the plain title and the previous cursor.
        /// </summary>
        private void B_Refresh_Dongle_Click(object sender, EventArgs e)
        {
            var formerCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            SetTitle(_rm.GetString("OperationInProgress"));

            refreshContainerListTab1();

            SetTitle();

            Cursor = formerCursor;
        }

        /// <summary>
        /// Rebuilds the container drop-down from every container CmManager returns for the servers
        /// it lists, with CmManager built from the configured firm codes. BeginUpdate and EndUpdate
        /// keep the combo box from redrawing for each added item.
        /// </summary>
        private void refreshContainerListTab1()
        {
            CmManager cmManager = new CmManager(_config.LegitFirmCodes);
            _logger.Debug("");
            _logger.Debug("Reloading container list in Tab 1.");

            // First Combobox: list locally available servers, stored in the LMU
            DropDown_CmContainer.BeginUpdate();
            DropDown_CmContainer.Items.Clear();
            DropDown_CmContainer.Text = "";

            // specifiy local ip adress and call the method directly
            List<CmServer> serverList = cmManager.ListAllServers(true);

            // fill dongle combobox with all found local servers
            foreach (var cmc in cmManager.ListAllCmContainers(serverList))
            {
                DropDown_CmContainer.Items.Add(new ComboboxItem(cmc));
            }
            _logger.Debug("");
            DropDown_CmContainer.EndUpdate();

            // With containers, the no-dongle panel is swapped back for the list and the first
            // entry is selected; once _initialized is true this raises
            // DropDown_Dongle_SelectedIndexChanged and loads its licenses. Without any, the list
            // is hidden and the panel fills the tab with the message.
            if (DropDown_CmContainer.Items.Count > 0)
            {
                if (panel_T1_NoDongleFound.Visible)
                {
                    panel_T1_NoDongleFound.Visible = false;
                    lView_ServerContent.Visible = true;
                    lView_ServerContent.Dock = DockStyle.Fill;
                }
                DropDown_CmContainer.SelectedIndex = 0;
            }
            else if (DropDown_CmContainer.Items.Count == 0)
            {
                lView_ServerContent.Visible = false;
                panel_T1_NoDongleFound.Visible = true;
                panel_T1_NoDongleFound.Dock = DockStyle.Fill;
                label_T1_NoDongleFound.Text = _rm.GetString("Message_NoValidContainers");
                _logger.Info("   No CmContainer with valid Firmcode found.");
                _logger.Debug("");
            }
        }

        /// <summary>
        /// Loads the licenses of the selected container from its own server: a new CmServer is
        /// built from the container's server IP and asked for the licenses of this one container.
        /// An empty result only clears the list; otherwise FormatShow_LV_Tab1 shows the licenses
        /// without user rows.
        /// </summary>
        private void DropDown_Dongle_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!_initialized)
            {
                return;
            }

            ComboboxItem cmcon = (ComboboxItem)DropDown_CmContainer.SelectedItem;
            CmManager cmManager = new CmManager(_config.LegitFirmCodes);
            CmContainer container = cmcon.CmContainer;
            CmServer server = new CmServer(container.Server.IpAddress);
            List<LicenseTab1> licenses = new List<LicenseTab1>();

            _logger.Debug("");
            _logger.Debug(string.Format("Checking Container content ({0}):", container.ToString()));

            // get Cursor Form
            var formerCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // show state
            SetTitle(_rm.GetString("OperationInProgress"));

            licenses = new List<LicenseTab1>( cmManager.ListLicensesSingleServer(server, true, container));

            if (licenses.Count == 0)
            {
                _logger.Debug("   no licenses found.");
                lView_ServerContent.Items.Clear();

                SetTitle();

                // reset cursor
                Cursor = formerCursor;
                return;
            }
            FormatShow_LV_Tab1(licenses,false, null);

            SetTitle();

            // close state
            Cursor = formerCursor;
        }

        /// <summary>
        /// Merges licenses with the same Key into one entry, then writes one row per merged entry
        /// in the order of licenseMap.Values. Each row has seven columns matching the designer
        /// headers: product code, name, amount, in use, expiry text, platform and version. Each
        /// license row keeps its merged entry in Tag, which the selection handler reads back.
        /// </summary>
        private void FormatShow_LV_Tab1(List<LicenseTab1> allLicenses, bool showUsers, LicenseTab1 selectedLicense)
        {
            Dictionary<string, LicenseTab1> licenseMap = new Dictionary<string, LicenseTab1>();
            // show licenses in ListView
            lView_ServerContent.BeginUpdate();
            lView_ServerContent.Items.Clear();
            
            foreach(var license in allLicenses)
            {
                // The first occurrence of a Key is copied through the LicenseTab1 copy
                // constructor. Every occurrence, the first included, then adds its amount, inUse
                // and users to that copy.
                if (!licenseMap.TryGetValue(license.Key, out var existingLicense))
                {
                    // Erstelle neue Lizenz, wenn sie noch nicht existiert
                    existingLicense = new LicenseTab1(license); // Kopie der aktuellen Lizenz
                    licenseMap.Add(license.Key, existingLicense);
                }

                // Lizenzmenge, InUse und Benutzer aggregieren
                existingLicense.amount += license.amount;
                existingLicense.inUse += license.inUse;
                existingLicense.licenseUsers.AddRange(license.licenseUsers);
            }

            foreach (var license in licenseMap.Values)
            { 
                // A missing expiry text is replaced by the configured 'does not expire' text, and
                // that same text exempts the license from the expiry check below.
                string licenseTimeText = string.IsNullOrEmpty(license.expTimeText) ? _config.TEXTdoesNotExpire : license.expTimeText;

                // Container in die Liste eintragen
                var item = new ListViewItem(string.Format("{0}", license.ProductCode));
                item.SubItems.Add(license.name);
                item.Tag = license; // Speichern des Lizenzobjekts im Tag

                // visualize Expired items, don't show if checkbox is not set
                if (license.expTime.CompareTo(DateTime.Now) < 0 && licenseTimeText != _config.TEXTdoesNotExpire)
                {
                    // A license counts as expired only when expTime is in the past and its text is
                    // not the 'does not expire' text. Expired licenses are skipped unless the
                    // checkbox is ticked, in which case they are shown orange. The checkbox has no
                    // handler, so a change takes effect on the next rebuild.
                    if (!cB_showExpired.Checked)
                    {
                        _logger.Debug(string.Format("   {0,-10} License in List, because of unchecked checkbox.", "Skipped:"));
                        continue;
                    }
                    item.BackColor = Color.Orange;
                }

                // A summed amount of 0 is displayed as 1.
                if (license.amount == 0)
                {
                    item.SubItems.Add("1");
                }
                else
                {
                    item.SubItems.Add(license.amount.ToString());
                }
                // platform
                string platform = GetPlatform(license);
                // version
                string version = GetVersion(license);
                item.SubItems.Add(license.inUse.ToString());
                item.SubItems.Add(licenseTimeText);
                item.SubItems.Add(platform);    // OPTICAM / PEPS
                item.SubItems.Add(version);
                lView_ServerContent.Items.Add(item);
                _logger.Debug(string.Format("   {0, -10} {1}", "Added:", license.ToString()));

                // User rows go directly below their license row, and only for the license that
                // matches selectedLicense.
                if (showUsers == true && license.licenseUsers.Count != 0)
                {
                    FormatShow_LV_Tab1_Users(license ,selectedLicense);
                }

            }
            lView_ServerContent.EndUpdate();
        }

        /// <summary>
        /// Adds one row per user below the license only when it is the selected one. The match uses
        /// ProductItemReference, Serial, Mask and FirmCode rather than the reference, because each
        /// rebuild works on fresh copies. User rows carry no Tag, which keeps them out of the next
        /// rebuild, and have only three columns: user, machine and IP.
        /// </summary>
        private void FormatShow_LV_Tab1_Users(LicenseTab1 license, LicenseTab1 selectedLicense)
        {
            if (selectedLicense == null)
            {
                return;
            }
            if (license.ProductItemReference == selectedLicense.ProductItemReference &&
                license.Serial == selectedLicense.Serial &&
                license.Mask == selectedLicense.Mask &&
                license.FirmCode == selectedLicense.FirmCode)
            {
                _logger.Debug("   !!!! checked license is IN USE");
                _logger.Debug("   Users:");
                _logger.Debug(string.Format("         {0,-20}| {1,-30}| {2, -20}", "user", "machine", "IP"));
                _logger.Debug(string.Format("         -------------------------------------------------------------------"));

                // visualize all users of the license
                foreach (var user in license.licenseUsers)
                {
                    _logger.Debug("         " + user.ToString());
                    var item = new ListViewItem(user.userName);
                    item.SubItems.Add(user.machineName);
                    string ip = user.ip;
                    // The IPv6 loopback address is shown as 'localhost'; any other address is
                    // shown as given.
                    if(ip == "::1")
                    {
                        ip = "localhost";
                    }
                    item.SubItems.Add(ip);
                    item.BackColor = Color.Aquamarine;
                    item.Font = new Font(item.Font, item.Font.Style | FontStyle.Italic);
                    lView_ServerContent.Items.Add(item);
                }
                _logger.Debug("");
            }
        }

        /// <summary>
        /// Reuses the container selection handler to reload the licenses of the current container;
        /// with no container listed it does nothing.
        /// </summary>
        private void Button_reloadServerContent_Click(object sender, EventArgs e)
        {
            if (DropDown_CmContainer.Items.Count > 0)
            {
                DropDown_Dongle_SelectedIndexChanged(sender, e);
            }
        }

        /// <summary>
        /// Rebuilds the list with user rows for the focused license. It collects the licenses from
        /// the Tags of the current rows, which skips the user rows, and passes them back through
        /// FormatShow_LV_Tab1. Focusing a user row gives a null selection, so that rebuild shows no
        /// users. Only rows currently shown are collected, so licenses hidden as expired stay out.
        /// </summary>
        private void LView_ServerContent_SelectedIndexChanged(object sender, EventArgs e)
        {
            // if we select a license with user, we need to rearrange lView_ServerContent.
            List<LicenseTab1> licenseList = new List<LicenseTab1>();
            LicenseTab1 selectedLicense = (LicenseTab1)lView_ServerContent.FocusedItem.Tag;

            _logger.Debug("");
            _logger.Debug("Rearranging CmContainer content view.");
            for (int i = 0; i < lView_ServerContent.Items.Count; i++)
            {
                if (lView_ServerContent.Items[i].Tag != null)
                {
                    licenseList.Add((LicenseTab1)lView_ServerContent.Items[i].Tag);
                }
            }
            FormatShow_LV_Tab1(licenseList, true, selectedLicense);
        }

        /// <summary>
        /// Product codes from 3000 to 3999 are labelled OPTICAM, except 3054 and 3055; every other
        /// code is PEPS. Example: 3100 gives OPTICAM, while 3054 and 4100 give PEPS.
        /// </summary>
        private string GetPlatform(LicenseTab1 license)
        {
            string platform = "PEPS";

            if (license.ProductCode >= 3000 &&
                license.ProductCode < 4000 &&
                license.ProductCode != 3054 &&
                license.ProductCode != 3055 )
            {
                platform = "OPTICAM";
            }
            return platform;
        }

        /// <summary>
        /// Chooses the version table: every code from 3000 to 3999 maps to OPTICAM and every other
        /// code to PEPS, so Unknown is never returned.
        /// </summary>
        private PlatformID GetPlatformID(LicenseTab1 license)
        {
            PlatformID platformID = PlatformID.Unknown;
            if (license.ProductCode >= 3000 &&
                license.ProductCode < 4000)
            {
                // OPTICAM
                platformID = PlatformID.OPTICAM;
            }
            else
            {
                // PEPS
                platformID = PlatformID.PEPS;
            }
            return platformID;
        }

        /// <summary>
        /// Keeps the low 20 bits of the mask and accepts only a run of set bits starting at bit 0;
        /// each further bit is the next version. Example: 0x20007F &amp; 0xFFFFF = 0x7F gives
        /// V2023, while a gap such as 0x005 gives '--'.
        /// </summary>
        private string MapFeatureMaskPepsToVersion(uint featureMask)
        {
            string version = "";
            switch (featureMask & 0xFFFFF)
            {
                case 0x001: version = "V7"; break;
                case 0x003: version = "V8.0"; break;
                case 0x007: version = "V8.1"; break;
                case 0x00F: version = "V8.2"; break;
                case 0x01F: version = "V2021"; break;
                case 0x03F: version = "V2022"; break;
                case 0x07F: version = "V2023"; break;
                case 0x0FF: version = "V2024"; break;
                case 0x1FF: version = "V2025"; break;
                case 0x3FF: version = "V2026"; break;
                case 0x7FF: version = "V2027"; break;
                default: version = "--"; break;
            }
            return version;
        }

        /// <summary>
        /// The same scheme with its own sequence: 0x1 is V2010 and each further low bit adds one
        /// year, up to 0x1FFFF for V2026. Example: 0x003FF gives V2019.
        /// </summary>
        private string MapFeatureMaskOpticamToVersion(uint featureMask)
        {
            string version = "";
            switch (featureMask & 0xfffff)
            {
                case 0x00001: version = "V2010"; break;
                case 0x00003: version = "V2011"; break;
                case 0x00007: version = "V2012"; break;
                case 0x0000f: version = "V2013"; break;
                case 0x0001f: version = "V2014"; break;
                case 0x0003f: version = "V2015"; break;
                case 0x0007f: version = "V2016"; break;
                case 0x000ff: version = "V2017"; break;
                case 0x001ff: version = "V2018"; break;
                case 0x003ff: version = "V2019"; break;
                case 0x007ff: version = "V2020"; break;
                case 0x00fff: version = "V2021"; break;
                case 0x01fff: version = "V2022"; break;
                case 0x03fff: version = "V2023"; break;
                case 0x07fff: version = "V2024"; break;
                case 0x0ffff: version = "V2025"; break;
                case 0x1ffff: version = "V2026"; break;
                default: version = "--"; break;
            }
            return version;
        }

        /// <summary>
        /// Applies the table chosen by GetPlatformID to the license's FeatureMask.
        /// </summary>
        private string GetVersion(LicenseTab1 license)
        {
            PlatformID platformID = GetPlatformID(license);
            string version = "";
            switch (platformID)
            {
                case PlatformID.PEPS:
                    version = MapFeatureMaskPepsToVersion(license.FeatureMask);
                    break;
                case PlatformID.OPTICAM:
                    version = MapFeatureMaskOpticamToVersion(license.FeatureMask);
                    break;
                default:
                    version = "--";
                    break;
            }
            return version;
        }

        /// <summary>
        /// Clicking the sorted column flips between ascending and descending; clicking another
        /// column switches to it in ascending order. The sorter starts on column 0 with
        /// SortOrder.None, so the first click on column 0 also gives ascending.
        /// </summary>
        private void LView_ServerContent_SortColumn(object sender, ColumnClickEventArgs e)
        {
            // determine which column was selected
            if (e.Column == serverItemsSorter.Column)
            {
                // toggle sort direction
                if (serverItemsSorter.SortOrder == SortOrder.Ascending)
                {
                    serverItemsSorter.SortOrder = SortOrder.Descending;
                }
                else
                {
                    serverItemsSorter.SortOrder = SortOrder.Ascending;
                }
            }
            else
            {
                // when clicked on new column, set it to ascending
                serverItemsSorter.Column = e.Column;
                serverItemsSorter.SortOrder = SortOrder.Ascending;
            }
            // trigger sorting
            lView_ServerContent.Sort();
        }
        #endregion

        #region <TabActivationCode>
        ////// Ticket part of Tab 2
        private void TextBox_TicketNrPt1_TextChanged(object sender, EventArgs e)
        {
            // Text longer than five characters in the first box is treated as a pasted full
            // number. It is split on '-', and the first five parts, trimmed, go into the five
            // boxes; any further parts are dropped. Example: 'AB12C-DE34F-GH56I-JK78L-MN90P' fills
            // all five boxes. Setting the first box's text raises this handler again with the
            // shorter text.
            if (textBox_TicketNrPt1.Text.Length > 5)
            {
                string[] texts = textBox_TicketNrPt1.Text.Split('-');
                for (int i = 0; i < texts.Length; i++)
                {
                    if (i == 0)
                    {
                        textBox_TicketNrPt1.Text = texts[0].Trim();
                    }
                    if (i == 1)
                    {
                        textBox_TicketNrPt2.Text = texts[1].Trim();
                    }
                    if (i == 2)
                    {
                        textBox_TicketNrPt3.Text = texts[2].Trim();
                    }
                    if (i == 3)
                    {
                        textBox_TicketNrPt4.Text = texts[3].Trim();
                    }
                    if (i == 4)
                    {
                        textBox_TicketNrPt5.Text = texts[4].Trim();
                    }
                }

            }
            // Moves to the second box after five characters, but only while that box is empty, so
            // a paste that already filled it leaves the focus where it is.
            if (textBox_TicketNrPt1.Text.Length == 5 && textBox_TicketNrPt2.Text == "")
            {
                textBox_TicketNrPt2.Focus();
            }

        }

        /// <summary>
        /// Each following box moves focus on at exactly five characters, and the fifth box moves it
        /// to the add button.
        /// </summary>
        private void TextBox_TicketNrPt2_TextChanged(object sender, EventArgs e)
        {
            if (textBox_TicketNrPt2.Text.Length == 5)
            {
                textBox_TicketNrPt3.Focus();
            }

        }

        private void TextBox_TicketNrPt3_TextChanged(object sender, EventArgs e)
        {
            if (textBox_TicketNrPt3.Text.Length == 5)
            {
                textBox_TicketNrPt4.Focus();
            }
        }

        private void TextBox_TicketNrPt4_TextChanged(object sender, EventArgs e)
        {
            if (textBox_TicketNrPt4.Text.Length == 5)
            {
                textBox_TicketNrPt5.Focus();
            }
        }

        private void TextBox_TicketNrPt5_TextChanged(object sender, EventArgs e)
        {
            if (textBox_TicketNrPt5.Text.Length == 5)
            {
                button_AddTicket.Focus();
            }
        }

        /// <summary>
        /// Joins the five boxes with '-' exactly as typed, with no trimming or case change; empty
        /// boxes give consecutive dashes.
        /// </summary>
        private string GetTicketNr()
        {
            return string.Format("{0}-{1}-{2}-{3}-{4}", 
                textBox_TicketNrPt1.Text, 
                textBox_TicketNrPt2.Text, 
                textBox_TicketNrPt3.Text, 
                textBox_TicketNrPt4.Text, 
                textBox_TicketNrPt5.Text);
        }

        /// <summary>
        /// Queries the gateway for the ticket and stores the answer in the TicketInformation field.
        /// refreshCmConTypes, RefreshDestinationList, the activation handler, GetActualBinding and
        /// the license id helpers read that field afterwards. Returns 1 after showing a message on
        /// a client error or any other non-Ok result, and 0 otherwise.
        /// </summary>
        private int getTicketInformation(string ticketstring)
        {
            JsonCmContainerType cmcon = null;
            GatewayCall glu = new GatewayCall(_config.GatewayURL);
            

            JsonReturnType luresult = glu.GetTicketInformation(ticketstring, out TicketInformation);
            if (luresult != JsonReturnType.Ok)
            {
                // A client error shows the gateway's own error text. Any other failure hides the
                // splash if there is one and shows the localized connection error.
                if (luresult == JsonReturnType.ClientError)
                {
                    MessageBox.Show(TicketInformation.returnmessage.errortext, "License Central", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    _logger.Debug("Client Error: " + TicketInformation.returnmessage.errortext);
                    return 1;
                }
                else
                {
                    if (_splashScreen != null)
                    {
                        _splashScreen.Hide();
                    }
                    MessageBox.Show(_rm.GetString("ErrorMessage_Connection"), 
                        _rm.GetString("ErrorMessage_Connection_Head"), 
                        MessageBoxButtons.OK, 
                        MessageBoxIcon.Error);
                    _logger.Info(" ! LC request for Ticket not successful. Response: " + luresult.ToString());
                    return 1;
                }
            }
            else
            {
                // On success the container types are only inspected: with several types the second
                // entry is taken for the log line, and with none an internal-error message
                // appears. A temporarily blocked first ticket only shows a message. All these
                // cases still return 0, so callers go on.
                if (TicketInformation.result.cmcontainertypes.Count() > 1)
                {
                    cmcon = TicketInformation.result.cmcontainertypes[1];
                    _logger.Debug(string.Format("   Different FirmCodes / CodeMeterActIDs in one ticket found. Taking (FirmCode: {0},CodeMeterActID: {1}).", cmcon.firmcode, cmcon.cmactid));
                }
                else if (TicketInformation.result.cmcontainertypes.Count() == 0 )
                {
                    MessageBox.Show(_rm.GetString("ErrorMessage_InternalError"));
                }
                else
                {
                    cmcon = TicketInformation.result.cmcontainertypes[0];
                }

                if(TicketInformation.result.tickets[0].tempblocked == true)
                {
                    MessageBox.Show(_rm.GetString("ErrorMessage_LockedTicket"));
                }


                return 0;
            }


        }

        /// <summary>
        /// Clearing raises each box's TextChanged handler, which acts only at five characters or
        /// more, so empty texts move no focus.
        /// </summary>
        private void ClearTicketNr()
        {
            textBox_TicketNrPt1.Text = "";
            textBox_TicketNrPt2.Text = "";
            textBox_TicketNrPt3.Text = "";
            textBox_TicketNrPt4.Text = "";
            textBox_TicketNrPt5.Text = "";
        }

        /// <summary>
        /// Validates and stores a new ticket number without activating anything. Each of the five
        /// parts must be exactly five non-blank characters, and a '-' typed inside a box creates an
        /// extra part that must pass too. Example: 'ABCDE-FGHIJ-KLMNO-PQRST-UVWX' is rejected
        /// because its last part has four characters.
        /// </summary>
        private void Button_AddTicket_Click(object sender, EventArgs e)
        {
            // this is only for adding a new ticket to the usrdata file. not for activation.
            string[] texts = GetTicketNr().Split('-');
            string newTicket = GetTicketNr();

            _logger.Info("Adding Ticket to the License Manager...");
            foreach (string item in texts)
            {
                if (string.IsNullOrWhiteSpace(item) || item.Length != 5)
                {
                    _logger.Debug("   Syntax of ticket is wrong. Leaving Button_AddTicket_Click.");
                    MessageBox.Show(_rm.GetString("ErrorMessage_InvalidTicketSyntax"), _rm.GetString("ErrorMessage_InvalidTicketSyntax_Head"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
            }

            // it is also not permitted to add tickets that are already in the local program data
            foreach (string tic in _config.UsrData.ActivatedTickets)
            {
                // Duplicates are found by exact string comparison against the stored tickets, so
                // only the same case and spacing count as equal.
                if (tic == newTicket)
                {
                    _logger.Debug("... ticket already exists in the local program data / was already activated by actual user. Leaving Button_AddTicket_Click.");
                    MessageBox.Show(_rm.GetString("ErrorMessage_TicketAlreadyActivated"), _rm.GetString("ErrorMessage_TicketAlreadyActivated_Head"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
            }
            // also leaving when ticket information request didn't work (getTicketInformation != OK)
            if (getTicketInformation(newTicket) == 1)
            {
                // The gateway must know the ticket before it is stored; getTicketInformation has
                // already shown its message on failure.
                _logger.Debug("... couldn't get ticket information. Leaving Button_AddTicket_Click.");
                return;
            }

            // ticket was now added to local data
            _config.UsrData.ActivatedTickets.Add(newTicket);
            // The ticket is appended to the user data and to the combo box at the same position,
            // which keeps combo indices equal to the stored indices, and the user data is saved at
            // once.
            cB_TicketList.Items.Add(newTicket);
            _config.writeUsrXML();

            _logger.Info("...Ticket was successfully added to local program data.");
            MessageBox.Show(_rm.GetString("Ticket") + ":\n" + newTicket+"\n"+ _rm.GetString("Message_Added"), _rm.GetString("Message_TicketAdded_Head"), MessageBoxButtons.OK, MessageBoxIcon.Information);
            ClearTicketNr();
            // Selecting the new item raises CB_TicketList_SelectedIndexChanged, which records it
            // as last used and loads its content.
            cB_TicketList.SelectedItem = newTicket;
        }

        /// <summary>
        /// Fills the ticket list from actualTicket.Licenses in reverse order, so the last stored
        /// license is the first row. Rows of licenses flagged for update are orange, and the list
        /// replaces the placeholder panel.
        /// </summary>
        private void showTicketItems()
        {
            ListViewItem item;

            lView_TicketItems.Items.Clear();
            lView_TicketItems.Visible = true;
            lView_TicketItems.Dock = DockStyle.Fill;
            panel_Placeholder2.Visible = false;
            // Add ticket items to list view
            lView_TicketItems.BeginUpdate();
            for (int i = actualTicket.Licenses.Count -1; i >= 0; i--)
            {
                item = new ListViewItem(actualTicket.Licenses[i].itemID);
                item.SubItems.Add(actualTicket.Licenses[i].name);
                item.SubItems.Add(actualTicket.Licenses[i].container);
                item.SubItems.Add(actualTicket.Licenses[i].amount.ToString());
                item.SubItems.Add(actualTicket.Licenses[i].updateText);
                if (actualTicket.Licenses[i].Update == true)
                {
                    item.BackColor = Color.Orange;
                }
                lView_TicketItems.Items.Add(item);
            }
            lView_TicketItems.EndUpdate();
        }

        /// <summary>
        /// Shows the panel for the ticket state. An inactive ticket gets the destination panel with
        /// the container types to activate into; an active ticket gets the source panel with its
        /// bound container for deactivation or update. The hidden panel is undocked and the visible
        /// one docked to Fill, so the visible one takes the whole area.
        /// </summary>
        private void showThirdPart()
        {
            if (!actualTicket.IsActivated)
            {
                // Show panel with cmcon types and dongle destinations (3rd party tools)
                panel_Quelle.Visible = false;
                panel_Quelle.Dock = DockStyle.None;
                panel_Ziel.Visible = true;
                panel_Ziel.Dock = DockStyle.Fill;
                _logger.Info("Checking the CmContainer types that are active in the ticket.");
                refreshCmConTypes();
            }
            else
            {
                // Show panel with source dongle list and button (3rd party tools)
                panel_Ziel.Visible = false;
                panel_Ziel.Dock = DockStyle.None;
                panel_Quelle.Visible = true;
                panel_Quelle.Dock = DockStyle.Fill;
                refreshSourceList();
            }
        }

        /// <summary>
        /// Re-enables the controls that reloadTicket disabled and returns focus to the ticket list.
        /// </summary>
        private void resetVisualsTab2()
        {
            btn_reloadTicket.Enabled = true;
            cB_TicketList.Enabled = true;
            cB_TicketList.Focus();
        }

        /// <summary>
        /// Loads the selected ticket from the gateway and rebuilds the ticket tab, with selection
        /// and reload disabled until resetVisualsTab2 runs. The order is fixed: the gateway answer
        /// goes into TicketInformation, actualTicket is filled from it, its status and update flags
        /// are derived, and only then are the list and panels drawn, because they read those flags.
        /// </summary>
        private void reloadTicket()
        {
            // deactivate change of ticket, until process is finished
            btn_reloadTicket.Enabled = false;
            cB_TicketList.Enabled = false;

            // Set wait cursor
            var formerCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // show state
            SetTitle(_rm.GetString("OperationInProgress"));

            // Clear elements
            DropDown_ContainerTypes.Items.Clear();
            // Clears all three drop-downs and re-enables the type list, which refreshCmConTypes
            // disables when a ticket has only one type.
            DropDown_ContainerTypes.Text = "";
            DropDown_ContainerTypes.Enabled = true;
            DropDown_Destination.Items.Clear();
            DropDown_Destination.Text = "";
            DropDown_Source.Items.Clear();
            DropDown_Source.Text = "";
            label_AmountContainers.Visible = false;
            btn_Update.Visible = false;

            // With no ticket selected, SelectedItem.ToString throws and the catch below handles
            // it; the controls are restored after the try either way.
            try
            {
                // store selected ticket information
                actualTicket = new TicketContent(cB_TicketList.SelectedItem.ToString());
                _logger.Debug(" * Loading and showing Ticket Information. Ticket ID is " + actualTicket.TicketID + " ...");
                
                // Check with server for license information for the selected ticket
                if (getTicketInformation(actualTicket.TicketID) == 1)
                {
                    _logger.Debug("   Leaving event handling, since the request contained an error.");
                    resetVisualsTab2();

                    SetTitle();

                    // reset cursor
                    Cursor = formerCursor;

                    return;
                }

                // store the content of the ticket in TicketObject
                actualTicket.storeLicenses(TicketInformation);

                // check if license(s) were activated/updated/returned
                actualTicket.checkLCticketStatus(TicketInformation);

                // check if license(s) needs update
                actualTicket.setTicketUpdateStatus();

                // show Ticket Items in the Tab2 Listview
                showTicketItems();

                // If Ticket is not activated yet, show options for activation
                showThirdPart();

                // licenses in intermediate state (needsRepair)
                if (actualTicket.NeedsRepair)
                {
                    // A ticket in an intermediate state offers a repair. performRepair ends with
                    // its own reloadTicket, so the tab is rebuilt from inside this call.
                    DialogResult choice = MessageBox.Show(_rm.GetString("Message_NeedsRepair"), _rm.GetString("Message_NeedsRepair_Head"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    _logger.Info(" ! Ticket is in an intermediate state and needs to be repaired.");
                    if (choice == DialogResult.Yes)
                    {
                        // repair chosen
                        _logger.Info("   -> Repair process chosen:");
                        performRepair();
                    }
                    else if (choice == DialogResult.No)
                    {
                        _logger.Info("   -> User decided against repairing process.");
                    }
                }





                // SilentMode
                if (_config.SilentMode)
                {
                    // In silent mode the update decision is made here. SilentModeUpdate exits the
                    // process itself on 'no update needed' or 'No'. When it returns false, because
                    // the container was disconnected or the update failed, the program falls back
                    // to normal mode: LastUpdated is rotated back and saved, silent mode is
                    // switched off, and the ticket is loaded once more.
                    bool handledSilently = SilentModeUpdate(actualTicket.NeedsUpdate);

                    if (!handledSilently)
                    {
                        _config.UsrData.RotateBackwards();
                        _config.writeUsrXML();
                        _config.SilentMode = false;
                        _fallbackFromSilentMode = true;
                        _logger.Debug("");
                        _logger.Info("   SilentMode: off");
                        _logger.Debug("");

                        _logger.Debug("====================");
                        _logger.Debug("|     Fallback     |");
                        _logger.Debug("====================");
                        _logger.Debug("");
                        // The nested reload sees SilentMode false, so it cannot enter this branch
                        // again.
                        reloadTicket();
                    }
                }
                _logger.Debug("");
            }
            catch (Exception ex)
            {
                // Any exception during the load ends here; it is logged and the title and cursor
                // are restored.
                _logger.Debug("   Exception: " + ex.Message);

                SetTitle();

                // reset cursor
                Cursor = formerCursor;
            }
            // set wait-cursor back before leaving
            resetVisualsTab2();

            SetTitle();

            // reset cursor
            Cursor = formerCursor;
        }

        /// <summary>
        /// Stores the new index as LastUsed before loading, so it is saved on close. This runs for
        /// user selections and for selections made in code by the timer, SilentMode and ticket
        /// adding.
        /// </summary>
        private void CB_TicketList_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!_initialized)
            {
                return;
            }
            _logger.Info("Change of selected ticket detected.");
            _config.UsrData.LastUsed = cB_TicketList.SelectedIndex;
            _logger.Debug(string.Format("   last used Ticket set to: {0}", _config.UsrData.LastUsed));
            reloadTicket();
        }

        private void Btn_reloadTicket_Click(object sender, EventArgs e)
        {
            _logger.Info("Reloading the ticket content:");
            reloadTicket();
        }

        /// <summary>
        /// Fills the type drop-down in the same order as cmcontainertypes, so a selected index can
        /// later index that array directly. A type whose container type cannot be determined is
        /// marked 'invalid' and 'unknown' but is still listed.
        /// </summary>
        private bool refreshCmConTypes()
        {
            var ctypes = TicketInformation.result.cmcontainertypes;
            DropDown_ContainerTypes.Items.Clear();
            DropDown_ContainerTypes.Text = "";

            _logger.Debug(" * Checking ticket container types...");
            _logger.Debug(string.Format("   ...   {0} found.", ctypes.Length));

            if (ctypes.Length == 0)
            {
                _logger.Debug("   Internal Error.");
                return false;
            }
            else
            {
                // differentiate FirmCodes for System Name String
                foreach (var type in ctypes)
                {
                    string ctype = "";
                    // Types with the first configured firm code are always renamed after the
                    // company; types with the third are renamed only when their name is empty.
                    if (type.firmcode == _config.LegitFirmCodes[0])
                    {
                        type.name = _config.CompanyName + " CmDongle";
                    }
                    if (type.firmcode == _config.LegitFirmCodes[2])
                    {
                        if (type.name == "")
                        {
                            type.name = _config.CompanyName + " CmDongle";
                        }
                    }
                    // getCmContainerType can throw on an unusable CmActID; the type then keeps its
                    // entry with cmactid set to 'invalid'.
                    try
                    {
                        ctype = type.getCmContainerType().ToString();
                    }catch(Exception e)
                    {
                        _logger.Debug(string.Format("   Invalid CmActID found at {0}. Error: {1}", type.id, e.Message));
                        type.cmactid = "invalid";
                        ctype = "unknown";
                    }
                    

                    DropDown_ContainerTypes.Items.Add(string.Format("{0} ( FC: {1} )", type.name, type.firmcode));
                    _logger.Debug(string.Format("   > {0,-20}  ( ActID: {1, -5} --> type: {2, -20} FC: {3, 7} ) added.",
                         type.name, type.cmactid, ctype, type.firmcode));
                }
                // A single type is selected and locked. The selection raises
                // DropDown_ContainerTypes_SelectedIndexChanged, which fills the destination list.
                // With several types the user has to choose, and the method returns false.
                if (ctypes.Length == 1)
                {
                    DropDown_ContainerTypes.SelectedIndex = 0;
                    DropDown_ContainerTypes.Enabled = false;
                    return true;
                }
                else
                {
                    DropDown_ContainerTypes.Text = _rm.GetString("DropDownMessage_choose");
                }
            }
            return false;
        }

        private void Btn_RefreshCmConTypes_Click(object sender, EventArgs e)
        {
            _logger.Info("Refreshing the CmContainer types list.");
            refreshCmConTypes();
        }

        private void DropDown_ContainerTypes_SelectedIndexChanged(object sender, EventArgs e)
        {
            _logger.Debug("");
            _logger.Debug("Chosen Cm Container type changed.");
            RefreshDestinationList();
        }

        /// <summary>
        /// Lists the containers on 'localhost' whose type matches the chosen ticket container type,
        /// and preselects the first match as the activation target. The counter label shows all
        /// local containers before filtering, so '[3]' may stand above a single matching entry.
        /// </summary>
        private void RefreshDestinationList()
        {
            CmManager cmManager = new CmManager(_config.LegitFirmCodes);
            CmContainer[] cmContainers;

            var server = new CmServer("localhost");
            _logger.Info("");
            _logger.Info("Refreshing the destination list:");

            // Clear previous entries
            DropDown_Destination.Items.Clear();
            DropDown_Destination.Text = "";
            label_AmountContainers.Visible = false;

            // check for more than one dongle ( for legacy checking)
            int dongleamount = cmManager.CheckAmountOfDongles();
            // With more than one dongle reported the method warns and stops, leaving the
            // destination list empty and the counter hidden.
            if (dongleamount > 1)
            {
                MessageBox.Show(_rm.GetString("ErrorMessage_TooManyDongles") + "\n\n" + $"[Dongles: {dongleamount}]",
                    _rm.GetString("ErrorMessage_TooManyDongles_Head"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning);
                _logger.Info(string.Format("!  More than one Dongle connected. [Dongles: {0}] Activation not permitted.", dongleamount));
                return;
            }

            // get local connected containers
            cmContainers = cmManager.ListCmContainersSingleServer(server);


            // Update label with the amount of cmcontainers found.
            label_AmountContainers.Visible = true;
            label_AmountContainers.Text = "[" + cmContainers.Length.ToString() + "]";
            _logger.Debug(string.Format("   [ {0} found. ]", cmContainers.Length));

            // filter for correct container type
            JsonCmContainerType chosenConType;
            // The drop-down index addresses cmcontainertypes directly, which works because
            // refreshCmConTypes added the types in array order.
            if (DropDown_ContainerTypes.SelectedIndex >= 0)
            {
                chosenConType = TicketInformation.result.cmcontainertypes[DropDown_ContainerTypes.SelectedIndex];
                _logger.Debug(string.Format(" i chosen CmContainer type: {0}", chosenConType.getCmContainerType()));
            }
            else
            {
                _logger.Debug(" ! No CmContainer type selected. Filtering therefore not possible. Abborting the refresh.");
                return;
            }

            _logger.Debug(" * Filtering for correct CmC type...");
            JsonCmContainerType ctyp;
            foreach (var cmc in cmContainers)
            {
                // The type of each local container is read through a CodeMeterWrapper built from
                // the container's text and compared by CmContainerType only, not by firm code.
                CodeMeterWrapper cmcHelper = new CodeMeterWrapper(cmc.ToString());
                ctyp = cmcHelper.GetContainerType();
                if (chosenConType.getCmContainerType() == ctyp.getCmContainerType())
                {
                    DropDown_Destination.Items.Add(new ComboboxItem(cmc));
                    _logger.Debug(string.Format("   > {0} (type {1}) added.", cmc, ctyp.getCmContainerType()));
                }
                else
                {
                    _logger.Debug(string.Format("   {0} skipped since it's the wrong container type ({1})  (FC {2}).", cmc, ctyp.getCmContainerType(), ctyp.firmcode));
                }
            }

            // Check if are local CmCon of chosen type found
            if (DropDown_Destination.Items.Count == 0)
            {
                _logger.Info(" ! No local CmContainer found.");
                DropDown_Destination.Text = _rm.GetString("Message_NoLocalCmContainers");
            }
            else
            {
                DropDown_Destination.SelectedIndex = 0;
            }
        }
        // old: RefreshDestinationList by files
        private void RefreshDestinationList2()
        {
            // Variant that takes the destination names from CodeMeterWrapper.GetCmContainerList2
            // for the first and third configured firm codes instead of asking CmManager, and adds
            // them as plain strings. Like RefreshDestinationList it stops on more than one dongle
            // or when no type is chosen.
            CmManager cmManager = new CmManager(_config.LegitFirmCodes);

            _logger.Info("");
            _logger.Info("Refreshing the destination list:");

            // Clear previous entries
            DropDown_Destination.Items.Clear();
            DropDown_Destination.Text = "";
            label_AmountContainers.Visible = false;

            // check for more than one dongle ( for legacy checking)
            int dongleamount = cmManager.CheckAmountOfDongles();
            if (dongleamount > 1)
            {
                MessageBox.Show(_rm.GetString("ErrorMessage_TooManyDongles") + "\n\n" + $"[Dongles: {dongleamount}]",
                    _rm.GetString("ErrorMessage_TooManyDongles_Head"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning);
                return;
            }


            JsonCmContainerType chosenConType;
            if (DropDown_ContainerTypes.SelectedIndex >= 0)
            {
                chosenConType = TicketInformation.result.cmcontainertypes[DropDown_ContainerTypes.SelectedIndex];
                _logger.Debug(string.Format("   chosen CmContainer type: {0}", chosenConType.getCmContainerType()));
            }
            else
            {
                _logger.Debug(" ! No CmContainer type selected. Filtering therefore not possible. Abborting the refresh.");
                return;
            }


            // legacy handling of firmcode                     
            if (chosenConType.firmcode == _config.LegitFirmCodes[0])
            {
                _logger.Debug("   --> Legacy Dongle Type selected.");
            }

            CodeMeterWrapper cmcHelper = new CodeMeterWrapper(chosenConType);
            string[] containerList = cmcHelper.GetCmContainerList2(_config.LegitFirmCodes[0], _config.LegitFirmCodes[2]);
            _logger.Debug(string.Format(" * Found containers with specified container type: {0}", containerList.Length));

            // Add items from path
            foreach (string cmcName in containerList)
            {
                DropDown_Destination.Items.Add(cmcName);
                _logger.Debug("   > " + cmcName + " added.");
            }

            // Check if are local CmCon of chosen type found
            if (DropDown_Destination.Items.Count == 0)
            {
                _logger.Info(" ! No local CmContainer found.");
                DropDown_Destination.Text = _rm.GetString("Message_NoLocalCmContainers");
            }
            else
            {
                // This variant also makes the activate button visible when destinations are found.
                btn_ActivateTicket.Visible = true;
                DropDown_Destination.SelectedIndex = 0;
            }

            
        }
        /// <summary>
        /// Warns instead of refreshing when no type is chosen; RefreshDestinationList itself would
        /// only log and return.
        /// </summary>
        private void Button_RefreshDestinationList_Click(object sender, EventArgs e)
        {
            if (DropDown_ContainerTypes.SelectedIndex == -1)
            {
                _logger.Debug(" ! No CmC type selected in above drop down. Aborting the refresh.");
                MessageBox.Show(_rm.GetString("Message_NoCmConType"), _rm.GetString("Message_NoCmConType_Head"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            RefreshDestinationList();
        }

        /// <summary>
        /// The source list holds at most one entry: the container the ticket is active in, and only
        /// when CmManager reports it as connected. Deactivate appears with that entry, and update
        /// only when the ticket needs one. Without a connected container both buttons are hidden
        /// and a hint is shown. A ticket without an active container returns before that, leaving
        /// the list empty.
        /// </summary>
        private void refreshSourceList()
        {
            CmManager cmManager = new CmManager(null);
            DropDown_Source.Items.Clear();
            DropDown_Source.Text = "";

            string activeCmCon = actualTicket.getActiveContainer();
            if (activeCmCon == "")
            {
                return;
            }

            if (cmManager.CheckIfCmContainerIsConnected(activeCmCon))
            {
                DropDown_Source.Items.Add(activeCmCon);
                btn_DeactivateTicket.Visible = true;
                if (actualTicket.NeedsUpdate)
                {
                    btn_Update.Visible = true;
                }
            }
            if (DropDown_Source.Items.Count == 0)
            {
                DropDown_Source.Text = _rm.GetString("ErrorMessage_NoneConnected");
                btn_Update.Visible = false;
                btn_DeactivateTicket.Visible = false;
            }
            else
            {
                DropDown_Source.SelectedIndex = 0;
            }

        }

        private void Button_Refresh_Source_Click(object sender, EventArgs e)
        {
            refreshSourceList();
        }

        // Activation
        private string GetAllLicensesIds()
        {
            // Joins the ids of all licenses of the first ticket with ';'. Example: ids 11, 12 and
            // 13 give '11;12;13'; no licenses give an empty string.
            string ret = "";
            foreach (JsonLicense lic in TicketInformation.result.tickets[0].licenses)
            {
                if (ret != "")
                {
                    ret += ";";
                }
                ret += lic.id;
            }
            return ret;
        }

        /// <summary>
        /// Reports a failed step only when response is not Ok; otherwise it does nothing. The
        /// message names the process through the localized resource whose key is the process
        /// string, and appends the failed step. One specific gateway return code selects a
        /// dedicated message instead.
        /// </summary>
        private void StepFailProcess(string process, string actualStep, JsonReturnType response, uint errorcode = 0)
        {
            if (response != JsonReturnType.Ok)
            {
                if (process == null)
                {
                    process = "<undefined>";
                }
                _logger.Debug(string.Format("   ... operation failed! ({0})", response));
                _logger.Debug("----------------------------------------------------------");
                _logger.Debug(process + " process interrupted.");
                // container is not activated for this ticket
                if (errorcode == 403046422u)
                {
                    MessageBox.Show(_rm.GetString("ErrorMessage_WrongTicketForContainer"),
                        _rm.GetString("ErrorMessage_ProcessFailed_Head"),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                }
                else
                {
                    // The step text is appended to the format string before formatting. Step texts
                    // contain no braces, so they come through string.Format unchanged.
                    MessageBox.Show(string.Format(_rm.GetString("ErrorMessage_ProcessFailed") + "\n" + actualStep, _rm.GetString(process)),
                        _rm.GetString("ErrorMessage_ProcessFailed_Head"),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// The steps feed each other: a remote context of the container goes to the gateway, the
        /// returned update is written into the container, and the context read back from the
        /// container's reply is sent as the receipt. Any failed step calls StepFailProcess and
        /// returns false; only a complete run shows the success message and returns true.
        /// </summary>
        public bool doActivation(string ticket, JsonCmContainerType cmContainerType, string serial, string licensesIds, bool getContainerAutomatically)
        {
            string activate_cmserial = serial;
            string actualStep = "";
            string process_activation = "Activation";
            // Numbers the steps in the log and the error text: with automatic container creation
            // they run from (1) to (6), otherwise from (1) to (4).
            int processcounter = 0;
            bool ret = false;

            // logging: Starting
                _logger.Debug("");
                _logger.Debug("Starting " + process_activation + " process, please wait.");
                _logger.Debug("----------------------------------------------------------");

            MessageBoxButtons button = MessageBoxButtons.OK;

            bool result;
            JsonReturnType response;
            GatewayCall gmngr = new GatewayCall(_config.GatewayURL);
            gmngr.Comment = "EvroVio";

            CodeMeterWrapper containerWrapper = new CodeMeterWrapper(cmContainerType);
            response = JsonReturnType.Ok;
            JsonUpdate lu;

            // With automatic creation, license information for the firm code and CmActID is
            // fetched and registered locally first. The serial returned by registration replaces
            // the passed one, which is null when the activate handler creates a container.
            if (getContainerAutomatically)
            {
                // First Step
                processcounter++;
                actualStep = string.Format("({0}) Getting License Information File", processcounter);
                _logger.Debug(" " + actualStep);
                response = gmngr.GetLicenseInformationFile(cmContainerType.firmcode, cmContainerType.cmactid, out var updateInfo);
                
                if (response != JsonReturnType.Ok)
                {
                    // No Answer/Correct Answer from LC
                    StepFailProcess(process_activation, actualStep, response);
                    return ret;
                }
                else
                {
                    // create a context file from Info json
                    processcounter++;
                    actualStep = string.Format("({0}) Registering License Information File", processcounter);
                    _logger.Debug(" " + actualStep);

                    //call wibucodemeter:  
                    string activationSerial = "";
                    result = containerWrapper.RegisterCmActLicense(updateInfo.result.content, out activationSerial);

                    if (result == false)
                    {
                        StepFailProcess(process_activation, actualStep, response);
                        return ret;
                    }
                    else
                    {
                        activate_cmserial = activationSerial;
                    }

                }
            }

            // 2nd step
            processcounter++;
            actualStep = string.Format("({0}) Getting Remote Context File", processcounter);
            _logger.Debug(" " + actualStep);
            // Reads the container's current state as the request for the gateway, taken from the
            // serial the licenses are to be bound to.
            result = containerWrapper.GetRemoteContext(activate_cmserial, out string request);

            if (result == false)
            {
                StepFailProcess(process_activation, actualStep, response);
                return ret;
            }

            // 3rd step
            processcounter++;
            actualStep = string.Format("({0}) Getting License from Server", processcounter);
            _logger.Debug(" " + actualStep);
            // The gateway answers with the update content in lu. On failure its return code, or 0
            // when no answer or message came back, is passed on to choose the error text.
            response = gmngr.DoActivation(ticket, cmContainerType.firmcode, request, licensesIds, cmContainerType.cmactid, activate_cmserial, out lu);
            if (response != JsonReturnType.Ok)
            {
                StepFailProcess(process_activation, actualStep, response, (uint)(lu?.returnmessage?.returncode ?? 0));
                _logger.Debug(string.Format("   LC:  {0} - {1}", lu.returnmessage.returncode, lu.returnmessage.errortext));
                return ret;
            }

            // 4th step
            processcounter++;
            actualStep = string.Format("({0}) Setting Remote Update File", processcounter);
            _logger.Debug(" " + actualStep);
            // Writes the update into the container; the reply is the input for the receipt context
            // in the next step.
            result = containerWrapper.SetRemoteUpdate(lu.result.content, out string reply);
            if (result == false)
            {
                StepFailProcess(process_activation, actualStep, response);
                _logger.Debug(string.Format("   LC: {0}",result));
                return ret;
            }

            // 5th step
            processcounter++;
            actualStep = string.Format("({0}) Getting Remote Context File for Receipt", processcounter);
            _logger.Debug(" " + actualStep);
            // The context is read again from the reply, so the receipt reflects the container
            // after the update.
            result = containerWrapper.GetRemoteContext(reply, out request);
            if (result == false)
            {
                StepFailProcess(process_activation, actualStep, response);
                return ret;
            }

            // 6th step
            processcounter++;
            actualStep = string.Format("({0}) Sending Receipt to Server", processcounter);
            _logger.Debug(" " + actualStep);
            // The receipt goes back with the ticket as confirmation, and only after it the run
            // counts as successful.
            response = gmngr.ConfirmLicenseUpdate(request, ticket, serial, out JsonConfirmation jc);
            if (response != JsonReturnType.Ok)
            {
                StepFailProcess(process_activation, actualStep, response);
                return ret;
            }

            // finish
            _logger.Debug("----------------------------------------------------------");
            _logger.Debug(process_activation + " process successfull finished.");
            _logger.Debug("");
            MessageBox.Show(_rm.GetString("Message_ActivationSuccess"), _rm.GetString("Message_ActivationSuccess_Head"), button, MessageBoxIcon.Information);
            return true;
        }

        /// <summary>
        /// Activates the whole ticket into the chosen destination. The type is taken from
        /// cmcontainertypes at the drop-down index; with nothing selected the index is -1, and the
        /// resulting IndexOutOfRangeException becomes a warning. The type name is read only for
        /// logging and stays 'none' when it cannot be determined.
        /// </summary>
        private void Btn_ActivateTicket_Click(object sender, EventArgs e)
        {
            JsonCmContainerType chosenConType;
            string cmcType = "none";
            try
            {
                chosenConType = TicketInformation.result.cmcontainertypes[DropDown_ContainerTypes.SelectedIndex];
            }
            catch (IndexOutOfRangeException)
            {
                _logger.Debug("No CmContainer type selected. Can't activate.");
                MessageBox.Show(_rm.GetString("Message_ChooseContainerType"), _rm.GetString("Message_ChooseContainerType"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            try
            {
                cmcType = chosenConType.getCmContainerType().ToString();
            }
            catch (Exception ex)
            {
                _logger.Debug("Exception: " + ex.Message);
            }


            // With a destination present, doActivation runs on a task and the UI thread blocks on
            // Wait until it ends. The text of the selected destination is passed as the serial.
            if (DropDown_Destination.Items.Count > 0)
            {
                // Set wait cursor
                _logger.Debug("");
                _logger.Debug(string.Format("Activating with following ContainerType:  {0} ( FC {1} )", cmcType, chosenConType.firmcode));
                var formerCursor = Cursor;
                Cursor = Cursors.WaitCursor;

                // show state
                SetTitle(_rm.GetString("OperationInProgress"));


                string destination = DropDown_Destination.SelectedItem.ToString();
                // GetAllLicensesIds is evaluated inside the task, so it reads TicketInformation as
                // it stands when the task runs.
                Task<bool> myDoActivationThread = Task.Factory.StartNew(() => doActivation(actualTicket.TicketID, chosenConType, destination, GetAllLicensesIds(), false));
                myDoActivationThread.Wait();

                SetTitle();

                // reset cursor
                Cursor = formerCursor;

            }
            else
            {
                // Without a destination only CmAct container types can go on: after confirmation,
                // doActivation creates the container itself, with a null serial and automatic
                // creation switched on. Any other type, or declining, returns without reloading
                // the ticket.
                _logger.Info("   No CmContainer of chosen type present!");

                var chosenCmContainerType = chosenConType.getCmContainerType();
                if (chosenCmContainerType == JsonCmContainerType.CmContainerType.None)
                {
                    return;
                }

                //  for CmAct typed containers, we should be able to create a container on the fly in local registry
                if (chosenCmContainerType == JsonCmContainerType.CmContainerType.CmActLicense ||
                    chosenCmContainerType == JsonCmContainerType.CmContainerType.CmActLicenseOld)
                {
                    _logger.Debug("   Do you want to create a new CmActLicense Container?");
                    DialogResult choice = MessageBox.Show(_rm.GetString("Message_CreateNewContainer"), _rm.GetString("Message_CreateNewContainer_Head"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (choice == DialogResult.Yes)
                    {
                        _logger.Debug("   -> decided for activation in new CmAct Container");
                        _logger.Debug("");
                        _logger.Debug(string.Format("Activating with following ContainerType:  {0} ( FC {1} )", cmcType, chosenConType.firmcode));
                        _logger.Debug("and creating new CmActContainer");
                        // Set wait cursor
                        var formerCursor = Cursor;
                        Cursor = Cursors.WaitCursor;

                        // show state
                        SetTitle(_rm.GetString("OperationInProgress"));

                        // activate
                        Task<bool> myTask2_DoActivationThread = Task.Factory.StartNew(() => doActivation(actualTicket.TicketID, chosenConType, null, GetAllLicensesIds(), true));
                        myTask2_DoActivationThread.Wait();
                        SetTitle();

                        // reset cursor
                        Cursor = formerCursor;
                    }
                    else
                    {
                        _logger.Debug("   -> decided against.");
                        return;
                    }
                }
                else
                {
                    return;
                }
            }
            // if there was CmC with correct firmcode and cmactid available
            reloadTicket();

        }

        /// <summary>
        /// Like GetAllLicensesIds, but keeps only licenses bound to a container, that is with a
        /// non-empty cmcontainer. Example: 11 bound, 12 unbound and 13 bound give '11;13'.
        /// </summary>
        private string GetActiveLicenseIds()
        {
            string ret = "";
            foreach (JsonLicense lic in TicketInformation.result.tickets[0].licenses)
            {
                if (lic.cmcontainer != "")
                {
                    if (ret != "")
                    {
                        ret += ";";
                    }
                    ret += lic.id;
                }
            }
            return ret;
        }

        /// <summary>
        /// Finds the container type the ticket is bound to. The serial is ticketSerial or, without
        /// one, the selected source entry; an empty source list gives 'None' and a null result. The
        /// type is then read from the local container for the reported firm code, and its id is
        /// taken from the ticket's container type with the same CmActID.
        /// </summary>
        private JsonCmContainerType GetActualBinding(out string chosenSerial, string ticketSerial = null)
        {
            chosenSerial = ticketSerial;
            if (string.IsNullOrEmpty(ticketSerial))     // without a ticket serial the selected source container is used
            {
            try
            {
                chosenSerial = DropDown_Source.SelectedItem.ToString();
            }
            catch (Exception)
            {
                chosenSerial = "None";
                    return null;

                }
            }
            // The gateway answer must name exactly one container, and its serial must equal the
            // chosen one; otherwise an internal error is shown and null is returned.
            if (TicketInformation.result.cmcontainers == null)
            {
                _logger.Debug(" ! Error: No Containers in Json Response found. Please check Gateway version.");
            }
            _logger.Debug(string.Format("   Ticket items in {0} containers activated. Only one allowed.", TicketInformation.result.cmcontainers.Length));
            if (chosenSerial != TicketInformation.result.cmcontainers[0].cmserial ||
                TicketInformation.result.cmcontainers.Length != 1)
            {
                _logger.Debug(" ! Internal Error!");
                MessageBox.Show(_rm.GetString("ErrorMessage_InternalError"), _rm.GetString("LicenseManager"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return null;
            }
            uint chosenFirmCode = TicketInformation.result.cmcontainers[0].firmcode;

            CodeMeterWrapper CMwrapi = new CodeMeterWrapper(chosenSerial);
            JsonCmContainerType chosenCmcon = CMwrapi.GetContainerType2(chosenFirmCode);
            // cmactid did get updated too!!!
            // so lets fetch the id from actual ticket information and fill it in chosenContype
            if (chosenCmcon != null)
            {
                foreach (var contype in TicketInformation.result.cmcontainertypes)
                {
                    // The first type with a matching CmActID wins; without a match the id stays as
                    // GetContainerType2 set it.
                    if (contype.cmactid == chosenCmcon.cmactid)//names doesn't change
                    {
                        chosenCmcon.id = contype.id;
                        break;
                    }
                }
            }
            return chosenCmcon;
        }

        // Deactivation
        public bool doDeactivation(string ticket, JsonCmContainerType cmContainerType, string serial, string licensesIds)
        {
            // Returns the ticket's bound licenses in five steps: the container context goes to the
            // gateway, the gateway update is written into the container, a receipt context is read
            // from the reply and confirmed. Each failure reports through StepFailProcess and
            // returns false; success shows a message and returns true.
            string actualStep;
            string process_deactivation = "Deactivation";
            _logger.Info("");
            _logger.Info("Starting " + process_deactivation + " process, please wait.");
            _logger.Info("----------------------------------------------------------");

            GatewayCall gmngr = new GatewayCall(_config.GatewayURL);
            gmngr.Comment = "EvroVio";

            CodeMeterWrapper containerWrapper = new CodeMeterWrapper(cmContainerType);
            JsonReturnType response = JsonReturnType.Ok;

            // First Step
            actualStep = "(1) Getting Remote Context File";
            _logger.Info(" " + actualStep);
            // The context has to come from the same serial that is passed to the gateway and to
            // the confirmation.
            var result = containerWrapper.GetRemoteContext(serial, out string request);
            if (result == false)
            {
                StepFailProcess(process_deactivation, actualStep, response);
                return false;
            }
            
            // 2nd Step
            actualStep = "(2) Getting License from Server";
            _logger.Info(" " + actualStep);
            response = gmngr.DoDeactivation(ticket, cmContainerType.firmcode, request, licensesIds, cmContainerType.cmactid, serial, out JsonUpdate lu);
            if (response != JsonReturnType.Ok)
            {
                StepFailProcess(process_deactivation, actualStep, response);
                _logger.Debug(string.Format("\nLC: {0} \nErrorcode: {1}",lu.returnmessage.errortext, lu.returnmessage.internalerrorcode));
                return false;
            }

            // 3rd Step
            actualStep = "(3) Setting Remote Update File";
            _logger.Info(" " + actualStep);
            result = containerWrapper.SetRemoteUpdate(lu.result.content, out string reply);
            if (result == false)
            {
                StepFailProcess(process_deactivation, actualStep, response);
                return false;
            }

            // 4th Step
            actualStep = "(4) Getting Remote Context File for Receipt";
            _logger.Info(" " + actualStep);
            result = containerWrapper.GetRemoteContext(reply, out request);
            if (result == false)
            {
                StepFailProcess(process_deactivation, actualStep, response);
                return false;
            }

            // 5th Step
            actualStep = "(5) Sending Receipt to Server";
            _logger.Info(" " + actualStep);
            response = gmngr.ConfirmLicenseUpdate(request, ticket, serial, out JsonConfirmation jc);
            if (response != JsonReturnType.Ok)
            {
                StepFailProcess(process_deactivation, actualStep, response);
                _logger.Debug(string.Format("\nLC: {0}", jc.result));
                return false;
            }

            // Finish
            _logger.Info("----------------------------------------------------------");
            _logger.Info("Licenses successfull returned.");
            _logger.Info("");
            MessageBox.Show(_rm.GetString("Message_DeactivationSuccess"), _rm.GetString("Message_DeactivationSuccess_Head"), MessageBoxButtons.OK, MessageBoxIcon.Information);
            return true;
        }

        /// <summary>
        /// Deactivates the container-bound licenses (GetActiveLicenseIds) from the container that
        /// GetActualBinding confirms. A null binding shows the 'none connected' error and refreshes
        /// the source list.
        /// </summary>
        private void Btn_DeactivateTicket_Click(object sender, EventArgs e)
        {
            _logger.Debug("Deactivation button clicked...");
            JsonCmContainerType chosenConType = GetActualBinding(out string chosenSerial);
            if (chosenConType == null)
            {
                _logger.Info(" ! The desired CmContainer is not present on the local machine. Leaving deactivation process.");
                MessageBox.Show(_rm.GetString("ErrorMessage_NoneConnected"), _rm.GetString("LicenseManager"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                refreshSourceList();
                return;
            }
            _logger.Debug(string.Format("   chosen CmContainer: {0}  type: {1}  FC: {2}", chosenSerial, chosenConType.getCmContainerType(), chosenConType.firmcode));

            // This check comes after the binding, which already returned null for an empty source
            // list.
            if (DropDown_Source.Items.Count == 0)
            {
                _logger.Debug("Deactivation not possible. No source is selected.");
                return;
            }
            else
            {
                // Set wait cursor
                var formerCursor = Cursor;
                Cursor = Cursors.WaitCursor;

                // show state
                SetTitle(_rm.GetString("OperationInProgress"));

                // The task is waited on synchronously on the UI thread. The ticket is reloaded
                // only after a successful run, so after a failure the tab stays as it was.
                Task<bool> myDoDeactivationThread = Task<bool>.Factory.StartNew(() => doDeactivation(actualTicket.TicketID, chosenConType, chosenSerial, GetActiveLicenseIds()));
                myDoDeactivationThread.Wait();
                SetTitle();

                // reset cursor
                Cursor = formerCursor;

                if (myDoDeactivationThread.Result == true)
                {
                    reloadTicket();
                }
            }
        }

        // Update
        private bool doAutoUpdate(string ticket, JsonCmContainerType cmContainerType, string serial)
        {
            // Updates licenses already in the container without new license ids, in five steps
            // that stop at the first failure. The ticket is needed only for the closing receipt.
            string activate_cmserial = serial;
            string actualStep = "";
            string process_autoUpdate = "AutoUpdate";
            int processcounter = 0;
            bool ret = false;

            // logging: Starting
            _logger.Debug("");
            _logger.Debug("Starting " + process_autoUpdate + " process, please wait.");
            _logger.Debug("----------------------------------------------------------");

            bool result;
            JsonReturnType response;
            GatewayCall gmngr = new GatewayCall(_config.GatewayURL);
            gmngr.Comment = "EvroVio";

            CodeMeterWrapper containerWrapper = new CodeMeterWrapper(cmContainerType);
            response = JsonReturnType.Ok;
            JsonUpdate lu;

            // 1st step
            processcounter++;
            actualStep = string.Format("({0}) Getting Remote Context File", processcounter);
            _logger.Debug(" " + actualStep);
            result = containerWrapper.GetRemoteContext(activate_cmserial, out string request);
            if (result == false)
            {
                StepFailProcess(process_autoUpdate, actualStep, response);
                return ret;
            }

            // 2nd step
            processcounter++;
            actualStep = string.Format("({0}) Getting License from Server", processcounter);
            _logger.Debug(" " + actualStep);
            // DoAutoUpdate gets firm code, serial, context and CmActID, but no ticket or license
            // ids.
            response = gmngr.DoAutoUpdate(cmContainerType.firmcode, activate_cmserial, request, cmContainerType.cmactid, out lu);
            if (response != JsonReturnType.Ok)
            {
                StepFailProcess(process_autoUpdate, actualStep, response, (uint)(lu?.returnmessage?.returncode ?? 0));
                // The gateway text is logged only when an answer with a message came back.
                if (lu != null && lu.returnmessage != null)
                {
                    _logger.Debug("   LC: " + lu.returnmessage.errortext);
                }
                return ret;
            }

            // 3rd step
            processcounter++;
            actualStep = string.Format("({0}) Setting Remote Update File", processcounter);
            _logger.Debug(" " + actualStep);
            result = containerWrapper.SetRemoteUpdate(lu.result.content, out string reply);
            if (result == false)
            {
                StepFailProcess(process_autoUpdate, actualStep, response);
                _logger.Debug(string.Format("   LC: {0}", result));
                return ret;
            }

            // 4th step
            processcounter++;
            actualStep = string.Format("({0}) Getting Remote Context File for Receipt", processcounter);
            _logger.Debug(" " + actualStep);
            result = containerWrapper.GetRemoteContext(reply, out request);
            if (result == false)
            {
                StepFailProcess(process_autoUpdate, actualStep, response);
                return ret;
            }

            // 5th step
            processcounter++;
            actualStep = string.Format("({0}) Sending Receipt to Server", processcounter);
            _logger.Debug(" " + actualStep);
            response = gmngr.ConfirmLicenseUpdate(request, ticket, activate_cmserial, out JsonConfirmation jc);
            if (response != JsonReturnType.Ok)
            {
                StepFailProcess(process_autoUpdate, actualStep, response);
                return ret;
            }

            // finish
            _logger.Debug("----------------------------------------------------------");
            _logger.Debug(process_autoUpdate + " process successfull finished.");
            _logger.Debug("");
            return true;
        }

        /// <summary>
        /// Chooses the update path from the ticket data. Licenses with ActionActivate are new and
        /// are activated by id into the bound container; if there are none, the existing licenses
        /// are refreshed with doAutoUpdate. Example: licenses 11 (activate), 12 and 13 (activate)
        /// give '11;13' and path (A). Returns the result of the chosen task and is called from the
        /// update button and from SilentModeUpdate.
        /// </summary>
        private bool performUpdate()
        {
            bool ret = false;
            _logger.Info("Performing Update of ticket " + actualTicket.TicketID);
            JsonCmContainerType actualCmCtype = GetActualBinding(out string chosenSerial);
            _logger.Debug("   chosenSerial is:  " + chosenSerial);

            // Get all licenseids from json file with action = activate 
            _logger.Debug(" * Collecting new licenses...");
            string activate_Ids = "";
            foreach (JsonLicense lic in TicketInformation.result.tickets[0].licenses)
            {
                if (lic.ActionActivate)
                {
                    if (activate_Ids != "")
                    {
                        activate_Ids += ";";
                    }
                    activate_Ids += lic.id;
                }
            }
            _logger.Debug("   New licenseIDs are: " + activate_Ids);

            // Both paths use the binding from the selected source entry and the serial that
            // GetActualBinding returned.
            if (activate_Ids != "")
            {
                // use doActivation with licenseIDs
                // Call doActivation function
                _logger.Debug("   (A) Activating all new licenses.");
                Task<bool> myTask2_DoActivationThread = Task.Factory.StartNew(() => doActivation(actualTicket.TicketID, actualCmCtype, chosenSerial , activate_Ids, false));
                myTask2_DoActivationThread.Wait();
                ret = myTask2_DoActivationThread.Result;
            }
            else
            {
                // use doAutoUpgrade
                _logger.Debug("   (B) Updating existing licenses.");
                Task<bool> myTask_DoAutoUpdateThread = Task.Factory.StartNew(() => doAutoUpdate(actualTicket.TicketID, actualCmCtype, chosenSerial));
                myTask_DoAutoUpdateThread.Wait();
                ret = myTask_DoAutoUpdateThread.Result;
            }

            return ret;
        }

        /// <summary>
        /// Runs the update and then always reloads the ticket, whatever the result; failures were
        /// already reported by StepFailProcess.
        /// </summary>
        private void Btn_Update_Click(object sender, EventArgs e)
        {
            _logger.Debug("Update button clicked...");

            // Set wait cursor
            var formerCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // show state
            SetTitle(_rm.GetString("OperationInProgress"));

            performUpdate();

            SetTitle();

            // reset cursor
            Cursor = formerCursor;

            reloadTicket();
        }

        /// <summary>
        /// Asks whether to update, passing the ticket ID and the active container as the two format
        /// arguments of the message. The container is also handed out for the connection check in
        /// SilentModeUpdate.
        /// </summary>
        private DialogResult UpdateDialog(out string activeContainer)
        {
            activeContainer = actualTicket.getActiveContainer();

            return MessageBox.Show(string.Format(_rm.GetString("Message_UpdateAvailable"), actualTicket.TicketID, activeContainer), _rm.GetString("Message_UpdateAvailable_Head"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
        }

        /// <summary>
        /// Repairs without writing anything into the container: the gateway is asked for the last
        /// update again, ju is used only for its error text, a fresh context of the container is
        /// read, and that context is sent as the receipt. The three steps are numbered (1) to (3)
        /// and stop at the first failure.
        /// </summary>
        private bool doRepair(string ticket, string serial, JsonCmContainerType actualCmCtype)
        {
            string actualStep;
            string process = "Repair";

            _logger.Debug("");
            _logger.Debug("Starting " + process + " process, please wait.");
            _logger.Debug("----------------------------------------------------------");

            GatewayCall gmngr = new GatewayCall(_config.GatewayURL);
            gmngr.Comment = "EvroVio";

            CodeMeterWrapper containerWrapper = new CodeMeterWrapper(actualCmCtype);
            JsonReturnType response = JsonReturnType.Ok;

            // First and "Third" Step
            int stepcounter = 0;
            stepcounter++;
            actualStep = string.Format("({0}) Getting License from Server", stepcounter);
            _logger.Debug(" " + actualStep);
            // DoLicenseUpdateAgain is keyed only by ticket and serial.
            response = gmngr.DoLicenseUpdateAgain(ticket, serial, out JsonUpdate ju);
            if (response != JsonReturnType.Ok)
            {
                StepFailProcess(process, actualStep, response);
                _logger.Debug("   LC: " + ju.returnmessage.errortext);
                return false;
            }

            // Second and "Fourth" Step
            stepcounter++;
            actualStep = string.Format("({0}) Getting Remote Context File for Receipt", stepcounter);
            _logger.Debug(" " + actualStep);
            bool result = containerWrapper.GetRemoteContext(serial, out string request);
            if (result == false)
            {
                StepFailProcess(process, actualStep, response);
                return false;
            }

            // 5th step
            stepcounter++;
            actualStep = string.Format("({0}) Sending Receipt to Server", stepcounter);
            _logger.Debug(" " + actualStep);
            response = gmngr.ConfirmLicenseUpdate(request, ticket, serial, out JsonConfirmation jc);
            if (response != JsonReturnType.Ok)
            {
                StepFailProcess(process, actualStep, response);
                return false;
            }

            _logger.Debug("----------------------------------------------------------");
            _logger.Debug(process + " process successfull finished.");
            _logger.Debug("");
            return true;
        }

        /// <summary>
        /// Binds to the ticket's active container directly instead of the source drop-down, runs
        /// doRepair on a task and waits, and shows the success message only on true. It then
        /// reloads the ticket; because it is called from inside reloadTicket, that reload is nested
        /// and offers the repair again if the ticket still needs it.
        /// </summary>
        private void performRepair()
        {
            _logger.Info("Performing Repair of ticket " + actualTicket.TicketID);

            // Set wait cursor
            var formerCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // show state
            SetTitle(_rm.GetString("OperationInProgress"));

            // get binding CmC
            JsonCmContainerType actualCmCtype = GetActualBinding(out string chosenSerial, actualTicket.getActiveContainer());

            // chosenSerial is the ticket's active container whenever one is set, because
            // GetActualBinding keeps a non-empty ticketSerial as it is.
            Task<bool> myRepairThread = Task.Factory.StartNew(() => doRepair(actualTicket.TicketID, chosenSerial,actualCmCtype));
            myRepairThread.Wait();
            if (myRepairThread.Result == true)
            {
                MessageBox.Show(_rm.GetString("Message_RepairSuccess"), _rm.GetString("Message_RepairSuccess_Head"), MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            SetTitle();

            // reset cursor
            Cursor = formerCursor;
            reloadTicket();
        }

        /// <summary>
        /// The same toggle logic as the server list sorter, applied to the ticket item list.
        /// </summary>
        private void LView_TicketItems_SortColumn(object sender, ColumnClickEventArgs e)
        {
            // determine which column was selected
            if (e.Column == ticketItemsSorter.Column)
            {
                // toggle sort direction
                if (ticketItemsSorter.SortOrder == SortOrder.Ascending)
                {
                    ticketItemsSorter.SortOrder = SortOrder.Descending;
                }
                else
                {
                    ticketItemsSorter.SortOrder = SortOrder.Ascending;
                }
            }
            else
            {
                // when clicked on new column, set it to ascending
                ticketItemsSorter.Column = e.Column;
                ticketItemsSorter.SortOrder = SortOrder.Ascending;
            }
            // trigger sorting
            lView_TicketItems.Sort();
        }

        #endregion

        //********************************************
        // Tab 3 Config

        // extracts the servers from the cmu32.exe output and stores them in a list
        private List<string> ExtractServers(string result)
        {
            // Turns cmu32 output into server names: the first line is skipped, the remaining lines
            // are trimmed and blank ones dropped. Example: 'header\r\n  srvA\r\n\r\nsrvB' gives
            // srvA and srvB. A null or 'Error' result gives a single hint entry and disables the
            // add button.
            List<string> serverList = new List<string>();

            if (result == null || result == "Error")
            {
                serverList.Add(_rm.GetString("Message_ServerSearchList_notCallable"));
                button_Add_Server.Enabled = false;
                return serverList;
            }

            // tab 3
            _logger.Debug("   Extracting Servers from Registry (cmu result)");
            string[] lineBreak = new string[] { "\r\n" };
            string[] serversPara = result.Split(lineBreak, StringSplitOptions.None);
            // Splitting only on CRLF keeps the text of an LF-only output in one line, which would
            // then be skipped as the first line.
            for (int i = 1; i < serversPara.Count(); i++)
            {
                string newServer = serversPara[i].Trim();

                if (newServer != "")
                {
                    serverList.Add(newServer);
                }
            }
            return serverList;
        }

        /// <summary>
        /// Runs cmu32.exe without a window and returns its whole standard output, or 'Error' when
        /// the program is missing or starting it fails.
        /// </summary>
        private static string CallCmu32(string arguments)
        {
            _logger.Debug("   calling cmu32");
            string theProgVerX64 = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86);
            string theProgVerX86 = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles);
            // The path under the ProgramFilesX86 folder is tried first, then the one under
            // ProgramFiles.
            string deviceName = Path.Combine(theProgVerX64, @"Codemeter\Runtime\bin\cmu32.exe");
            if (File.Exists(deviceName) == false)
            {
                // check x86 version
                deviceName = Path.Combine(theProgVerX86, @"Codemeter\Runtime\bin\cmu32.exe");
                if (File.Exists(deviceName) == false)
                {
                    _logger.Info("   Error: cmu32.exe not found!");
                    return "Error";
                }
            }
            try
            {
                using Process process = new Process
                {
                    StartInfo =
                    {
                        FileName = deviceName,
                        Arguments = arguments,
                        UseShellExecute = false,
                        CreateNoWindow = true,
                        RedirectStandardOutput = true
                    }
                };
                // The output is read only after the process has exited; the using declaration
                // disposes the process when the try block is left.
                process.Start();
                process.WaitForExit();

                return process.StandardOutput.ReadToEnd();
            }
            catch(Exception e)
            {
                _logger.Debug("   Error: " + e.Message);
                return "Error";
            }
            
        }

        /// <summary>
        /// Writes the servers into the label, one per line, each followed by CRLF.
        /// </summary>
        private void UpdateServerSearchList(List<string> servers)
        {
            string result = "";
            foreach (string server in servers)
            {
                result += server + "\r\n";
            }
            config_list_of_servers.Text = result;
        }

        /// <summary>
        /// Sets the status text from CmManager.IsLanServer.
        /// </summary>
        private void CheckServerState()
        {
            _logger.Debug("   checking server state");
            CmManager cmManager = new CmManager(_config.LegitFirmCodes);
            if (cmManager.IsLanServer())
            {
                config_status_license_server.Text = _rm.GetString("Status_IsLanServer");
            }
            else
            {
                config_status_license_server.Text = _rm.GetString("Status_IsNotLanServer");
            }
        }

        /// <summary>
        /// Configuration tab setup: the server status first, then the current search list read
        /// through cmu32.
        /// </summary>
        private void InitializeTab3()
        {
            _logger.Debug("Initialize Tab 3");
            CheckServerState();
            string result = CallCmu32("--show-serversearchlist");
            List<string> servers = ExtractServers(result);
            UpdateServerSearchList(servers);
            _logger.Debug("   ...done.");
        }

        // tab 4 about/credits
        private void InitializeTab4()
        {
            label_T4_Product.Text += Assembly.GetExecutingAssembly().GetName().Name;
            label_T4_Copyright.Text = Assembly.GetExecutingAssembly().GetCustomAttribute<AssemblyCopyrightAttribute>().Copyright;
            label_T4_Version.Text += Assembly.GetExecutingAssembly().GetName().Version.ToString();
        }

        private void SetTitle(string extraString = "")
        {
            // tab 4 relevant
            if (_rm.GetString("EvroVio") != null)
            {
                Text = _rm.GetString("EvroVio");
            }
            else
            {
                Text = "EvroVio";
            }
            // Build and revision are left out of the title; the about tab shows the full version.
            string version = " v" + Assembly.GetExecutingAssembly().GetName().Version.Major.ToString() + "." + Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString();
            this.Text += version;
            if (extraString != null)
            {
                this.Text += extraString;
            }
        }

        /// <summary>
        /// Puts a new server at the top of the search list. The current list is read and cleared,
        /// the new name is added first, and the old entries are added back in their previous order.
        /// The button is disabled during the calls, and the label is refreshed from a final read.
        /// </summary>
        private void Button_Add_Server_Click(object sender, EventArgs e)
        {
            button_Add_Server.Enabled = false;
            if (tB_RemoteServerList.Text != "")
            {
                string result = CallCmu32("--show-serversearchlist");
                List<string> servers = ExtractServers(result);

                // add new server
                CallCmu32("--clear-serversearchlist");
                // Quotes and backslashes are removed and the name is wrapped in quotes, so the
                // input srv\x is added as "srvx"; the re-added old entries are passed without
                // quotes.
                CallCmu32("--add-server \"" + tB_RemoteServerList.Text.Replace("\"", "").Replace("\\", "") + "\"");
                foreach (string server in servers)
                {
                    CallCmu32("--add-server " + server);
                }
                result = CallCmu32("--show-serversearchlist");
                servers = ExtractServers(result);
                UpdateServerSearchList(servers);
            }
            button_Add_Server.Enabled = true;
        }

        /// <summary>
        /// Silent start. It switches to the ticket tab, advances LastUpdated with RotateLastUpdated
        /// and selects that ticket. The selection loads the ticket through
        /// CB_TicketList_SelectedIndexChanged and reaches SilentModeUpdate inside reloadTicket.
        /// Without stored tickets it saves the user data and exits with code 0.
        /// </summary>
        void SilentMode()
        {
            _logger.Debug("");
            _logger.Debug(">>SilentMode<<");
            // _initialized is switched off for the tab change, so the tab handler does not start
            // its delay timer and the ticket is selected directly below instead.
            _initialized = false;
            tabControlBar.SelectedIndex = 1;    // activation tab
            _initialized = true;

            // The selection also goes through CB_TicketList_SelectedIndexChanged, so LastUsed is
            // set to the same index.
            _config.UsrData.RotateLastUpdated();
            int newSel = _config.UsrData.LastUpdated;
            if (_config.UsrData.ActivatedTickets.Count > 0)
            {
                cB_TicketList.SelectedIndex = newSel;
            }
            else
            {
                // No tickets activated yet
                _logger.Info("No tickets activated yet on this machine and SilentMode is active: leaving application.");
                _logger.Debug(">>SilentMode End<<");
                // Environment.Exit ends the process without raising FormClosing, so the user data
                // is saved explicitly first.
                _config.writeUsrXML();
                Environment.Exit(0);
            }
        }

        /// <summary>
        /// Decides the silent update. Without a needed update it saves and exits; otherwise it
        /// shows the form for the first time and asks. Yes runs performUpdate if the bound
        /// container is still connected, and No saves and exits. It returns false when the
        /// container is gone or the update failed, which makes reloadTicket fall back to normal
        /// mode.
        /// </summary>
        bool SilentModeUpdate(bool needsUpdate)
        {
            CmManager cmManager = new CmManager(null);
            bool retVal = false;
            string activeCmCon;
            int newSel = _config.UsrData.LastUpdated;

            // only if update is needed, we get to show a messagebox, else we escape the process
            if (!needsUpdate)
            {
                _logger.Debug(string.Format("Ticket checked for update: {0}  [index: {1}]", _config.UsrData.ActivatedTickets[newSel], newSel));
                _logger.Debug("--> Doesn't need update and SilentMode is active: leaving application.");
                _logger.Debug(">>SilentMode End<<");
                _config.writeUsrXML();
                Environment.Exit(0);
            }
            else
            {
                // The form becomes visible here, so a later fallback to normal mode already has
                // its window shown.
                _allowshowform = true;
                this.Visible = true;
                _logger.Debug(" Main_Form to foreground.");
            }

            // The returned container name is checked for connection right before updating, since
            // it may have been removed while the dialog was open.
            DialogResult choice = UpdateDialog(out activeCmCon);

            if (choice == DialogResult.Yes)
            {
                _logger.Debug("User chose to perform update.");
                if (!cmManager.CheckIfCmContainerIsConnected(activeCmCon))
                {
                    _logger.Debug("  The CmContainer was disconnected meanwhile.");
                    return retVal;
                }
                retVal = performUpdate();
                return retVal;
            }
            else if (choice == DialogResult.No)
            {
                // user decied to leave immediately without updating
                _logger.Debug("User decided against update. Fallback to License Manager.");
                _logger.Debug(">>SilentMode End<<");
                // write user configuration file and exit application
                _config.writeUsrXML();
                _logger.Debug("Application was closed. User config has been saved.");
                Environment.Exit(0);
            }
            // in any other case (fail) continue with Tab 2, no matter what
            _logger.Debug("User decided against update. Fallback to License Manager.");
            _logger.Debug(">>SilentMode End<<");
            _logger.Debug("");
            return retVal;
        }

        /// <summary>
        /// Shows the text form of the currently loaded ticket in a message box.
        /// </summary>
        private void Btn_TicketContent_Click(object sender, EventArgs e)
        {
            MessageBox.Show(actualTicket.ToString(), "Actual TicketObject Content");
        }

        /// <summary>
        /// Comparer assigned to both list views; the column-click handlers set Column and SortOrder
        /// and then call Sort.
        /// </summary>
        public class ListViewItemSorter : IComparer
        {
            private int column;
            private SortOrder sortOrder;

            /// <summary>
            /// Starts on column 0 with SortOrder.None, so Compare returns 0 for every pair until a
            /// header is clicked.
            /// </summary>
            public ListViewItemSorter()
            {
                Column = 0;
                SortOrder = SortOrder.None;
            }
            public int Column
            {
                get
                {
                    return column;
                }
                set
                {
                    column = value;
                }
            }
            public SortOrder SortOrder
            {
                get
                {
                    return sortOrder;
                }
                set
                {
                    sortOrder = value;
                }
            }

            /// <summary>
            /// Compares the texts of sub-item Column: numerically when both parse as int, otherwise
            /// with string.Compare under the current culture. Example: '10' and '9' put 9 first as
            /// numbers, while '10a' and '9a' put '10a' first as text. Descending negates the
            /// result, and None gives 0.
            /// </summary>
            public int Compare(object item0, object item1)
            {
                try
                {
                    bool isNum = true;
                    // A row with fewer sub-items than Column, such as a user row with only three,
                    // throws ArgumentOutOfRangeException here, and the catch treats the pair as
                    // equal.
                    string str0 = ((ListViewItem)item0).SubItems[Column].Text;
                    string str1 = ((ListViewItem)item1).SubItems[Column].Text;
                    // The non-short-circuit & makes both TryParse calls run, so num0 and num1 are
                    // both definitely assigned before they are used.
                    isNum = isNum &
                            int.TryParse(str0, out int num0) &
                            int.TryParse(str1, out int num1);
                    int cmp_value = 0;
                    if (isNum)
                    {
                        cmp_value = num0.CompareTo(num1);
                    }
                    else
                    {
                        cmp_value = string.Compare(str0, str1);
                    }


                    if (SortOrder == SortOrder.Ascending)
                    {
                        return cmp_value;
                    }
                    else if (SortOrder == SortOrder.Descending)
                    {
                        return -cmp_value;
                    }
                    else
                    {
                        return 0;
                    }
                }
                catch (ArgumentOutOfRangeException)
                {
                    // when the last item is selected, the Compare attempts an overstep
                    return 0;
                }
            }
        }
        /// <summary>
        /// This nested enum hides System.PlatformID inside Main_Form, so GetPlatformID and
        /// GetVersion use it; Unknown is the zero default.
        /// </summary>
        private enum PlatformID
        {
            Unknown = 0,
            PEPS,
            OPTICAM
        }
    }
}
