/*
 * Tests the first tab of the main window over the CodeMeter data from the stubs folder. Each test
 * opens its own EvroVioWindow and reads or drives private controls by reflection. The tests cover
 * the container drop-down, which gathers containers from every server, and the licence list of the
 * selected container, with merged rows, expired rows and user rows. They also cover the German
 * switch and the panel shown when no container qualifies.
 */
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using EvroVio.common;
using EvroVio.Properties;
using Xunit;

namespace EvroVio.Tests
{
    /// <summary>Tab 1: containers and licences of the CodeMeter stand-in's sample data.</summary>
    public class Tab1Tests
    {
        /// <summary>
        /// The first sub-item holds the item's own text, so the array starts with the first column.
        /// </summary>
        static string[] Row(ListViewItem item) => item.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text).ToArray();

        // Mono's Environment.GetCommandLineArgs reads the runtime's main arguments, set here.
        [DllImport("__Internal")]
        static extern int mono_runtime_set_main_args(int argc, string[] argv);

        [Fact]
        public void TheSwitchC049ShowsTheWindowInGerman()
        {
            string[] args = System.Environment.GetCommandLineArgs();
            CultureInfo culture = Thread.CurrentThread.CurrentCulture, uiCulture = Thread.CurrentThread.CurrentUICulture;
            // Appends the switch for this test only. The finally block puts back the arguments and
            // both thread cultures, so later tests on the same thread see the window in its
            // default language.
            mono_runtime_set_main_args(args.Length + 1, args.Concat(new[] { "-c049" }).ToArray());
            try
            {
                using (var window = new EvroVioWindow())
                    Assert.Equal("Einstellungen", window.Get<TabPage>("tab_Config").Text);
            }
            finally
            {
                mono_runtime_set_main_args(args.Length, args);
                Thread.CurrentThread.CurrentCulture = culture;
                Thread.CurrentThread.CurrentUICulture = uiCulture;
            }
        }

        [Fact]
        public void ListsTheContainersOfAllServersWithAValidMaskAndFirmCode()
        {
            using (var window = new EvroVioWindow())
            {
                var items = window.Get<ComboBox>("DropDown_CmContainer").Items.Cast<ComboboxItem>().ToArray();
                // 2-1200001 has too old a mask, 130-1000002 only a foreign firm code; 3-3500002 is on the remote server.
                Assert.Equal(new[] { "130-1000001", "3-3500001", "3-3500002" }, items.Select(i => i.CmContainer.ToString()));
                Assert.Equal("127.0.0.1", items[2].CmContainer.Server.IpAddress);
                // The licence row shown before any selection is made in the drop-down.
                Assert.Equal(new[] { "2005", "PEPS Sheet Metal", "3", "0", "2029-03-31", "PEPS", "V2026" },
                    Row(window.Get<ListView>("lView_ServerContent").Items[0]));
            }
        }

        [Fact]
        public void MergesEqualLicencesAndHidesExpiredOnesUnlessTicked()
        {
            using (var window = new EvroVioWindow())
            {
                var list = window.Get<ListView>("lView_ServerContent");
                // Setting the index selects 3-3500001 and refills the list for it.
                window.Get<ComboBox>("DropDown_CmContainer").SelectedIndex = 1;
                // Sorted by the first column, so the test does not depend on the order in which
                // rows were added.
                var rows = list.Items.Cast<ListViewItem>().Select(Row).OrderBy(r => r[0]).ToArray();
                // Two rows: equal licences are merged into one row and the expired licence is left
                // out.
                Assert.Equal(2, rows.Length);
                Assert.Equal(new[] { "2001", "PEPS Milling", "2", "1", "2030-12-31", "PEPS", "V2024" }, rows[0]);
                Assert.Equal(new[] { "3010", "OPTICAM Turning", "2", "0", "-", "OPTICAM", "V2025" }, rows[1]);

                window.Get<CheckBox>("cB_showExpired").Checked = true;
                // Rebuilds the list now that the box is ticked, bringing in the expired licence
                // 2002.
                window.Click("Button_reloadServerContent_Click");
                ListViewItem expired = list.Items.Cast<ListViewItem>().Single(i => i.Text == "2002");
                Assert.Equal(Color.Orange, expired.BackColor);
                Assert.Equal("2024-01-31", expired.SubItems[4].Text);
            }
        }

        [Fact]
        public void ShowsTheUsersOfAClickedLicenceUnderIt()
        {
            using (var window = new EvroVioWindow())
            {
                var list = window.Get<ListView>("lView_ServerContent");
                window.Get<ComboBox>("DropDown_CmContainer").SelectedIndex = 1;
                // Reading Handle creates the control's window before focus is set on one of its
                // items.
                list.Handle.ToString();
                list.Items.Cast<ListViewItem>().Single(i => i.Text == "2001").Focused = true;
                window.Click("LView_ServerContent_SelectedIndexChanged");
                // A user row is inserted directly below its licence. It has no Tag, its text is
                // the user and its third column is the address. That gives three rows: two
                // licences and one user.
                int row = list.Items.Cast<ListViewItem>().ToList().FindIndex(i => i.Text == "2001");
                ListViewItem user = list.Items[row + 1];
                Assert.Null(user.Tag);
                Assert.Equal(@"LAB\alice", user.Text);
                Assert.Equal("127.0.0.1", user.SubItems[2].Text);
                Assert.Equal(3, list.Items.Count);
            }
        }

        [Fact]
        public void ShowsTheNoValidContainersPanelWithoutAValidContainer()
        {
            // Neither box is accepted, one because of its mask and the other because of its firm
            // code.
            using (var window = new EvroVioWindow("<CmData><Box Mask='2' Serial='7' FirmCodes='101425' /><Box Mask='130' Serial='8' CmActId='9' FirmCodes='1' /></CmData>"))
            {
                Assert.Empty(window.Get<ComboBox>("DropDown_CmContainer").Items);
                Assert.Equal(Resources.Message_NoValidContainers, window.Get<Label>("label_T1_NoDongleFound").Text);
                Assert.Equal(DockStyle.Fill, window.Get<Panel>("panel_T1_NoDongleFound").Dock);
            }
        }
    }
}
