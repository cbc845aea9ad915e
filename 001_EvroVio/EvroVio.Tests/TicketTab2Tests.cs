/*
 * Tests the second tab of the main window against the running gateway, with one dongle and one
 * CmActLicense in the CodeMeter data. Open points the window's configuration at the gateway and
 * then selects a ticket in the ticket list, which loads it. The tests cover splitting a pasted
 * ticket, the items and container choices of an activated and a not-activated ticket, and sorting
 * by column.
 */
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using EvroVio.Data;
using Xunit;

namespace EvroVio.Tests
{
    /// <summary>Tab 2 of the main window on tickets of the gateway stand-in.</summary>
    public class TicketTab2Tests : IClassFixture<GatewayStandIn>
    {
        private readonly GatewayStandIn _gateway;

        public TicketTab2Tests(GatewayStandIn gateway)
        {
            _gateway = gateway;
        }

        /// <summary>Selects the ticket in the ticket list, which loads it.</summary>
        private EvroVioWindow Open(string ticket)
        {
            EvroVioWindow window = new EvroVioWindow(GatewayStandIn.CmData);
            // The gateway URL must be set before the ticket is selected, since selecting it loads
            // the ticket from that address. The caller disposes the returned window.
            window.Get<Configuration>("_config").GatewayURL = _gateway.Url;
            ComboBox tickets = window.Get<ComboBox>("cB_TicketList");
            tickets.Items.Add(ticket);
            tickets.SelectedItem = ticket;
            return window;
        }

        private static string[] Column(ListView list, int column) => list.Items.Cast<ListViewItem>().Select(i => i.SubItems[column].Text).ToArray();

        [Fact]
        public void PastedTicketIsSplitIntoTheFiveBoxes()
        {
            using (EvroVioWindow window = new EvroVioWindow(GatewayStandIn.CmData))
            {
                // A whole ticket pasted into the first box is spread over all five boxes, and
                // GetTicketNr joins the parts back with hyphens.
                window.Get<TextBox>("textBox_TicketNrPt1").Text = "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE";
                Assert.Equal("CCCCC", window.Get<TextBox>("textBox_TicketNrPt3").Text);
                Assert.Equal("AAAAA-BBBBB-CCCCC-DDDDD-EEEEE", typeof(Main_Form).GetMethod("GetTicketNr", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window.Form, null));
            }
        }

        [Fact]
        public void NotActivatedTicketOffersItsSingleTypeAndTheLocalContainersOfIt()
        {
            using (EvroVioWindow window = Open("AAAAA-BBBBB-CCCCC-DDDDD-EEEEE"))
            {
                ListView items = window.Get<ListView>("lView_TicketItems");
                Assert.Equal(new[] { "PEPS-TURN", "PEPS-MILL" }, Column(items, 0));
                // The fourth column holds the amounts of the two items.
                Assert.Equal(new[] { "1", "2" }, Column(items, 3));
                ComboBox types = window.Get<ComboBox>("DropDown_ContainerTypes");
                // The ticket allows a single container type, so it is preselected and the choice
                // is disabled.
                Assert.Equal(0, types.SelectedIndex);
                Assert.False(types.Enabled);
                // Only the local dongle matches that type.
                Assert.Equal(new[] { "3-3500001" }, window.Get<ComboBox>("DropDown_Destination").Items.Cast<object>().Select(i => i.ToString()));
                Assert.Equal("[2]", window.Get<Label>("label_AmountContainers").Text);
            }
        }

        [Fact]
        public void ActivatedTicketShowsItsContainerAsSourceAndUpdateRowsOrange()
        {
            using (EvroVioWindow window = Open("KKKKK-LLLLL-MMMMM-NNNNN-OOOOO"))
            {
                ListView items = window.Get<ListView>("lView_TicketItems");
                // The first row is orange, while the second keeps the list's own background.
                Assert.Equal(new[] { Color.Orange, items.BackColor }, items.Items.Cast<ListViewItem>().Select(i => i.BackColor));
                Assert.Equal(new object[] { "3-3500001" }, window.Get<ComboBox>("DropDown_Source").Items.Cast<object>());
            }
        }

        [Fact]
        public void ClickedColumnHeaderSortsTheTicketItemsAndAgainReversesThem()
        {
            using (EvroVioWindow window = Open("KKKKK-LLLLL-MMMMM-NNNNN-OOOOO"))
            {
                ListView items = window.Get<ListView>("lView_TicketItems");
                items.Handle.ToString();   // Mono's ListView sorts only once it has a window handle
                MethodInfo sort = typeof(Main_Form).GetMethod("LView_TicketItems_SortColumn", BindingFlags.NonPublic | BindingFlags.Instance);
                // The first click on column 1 sorts its texts ascending, and a second click on the
                // same column reverses them.
                sort.Invoke(window.Form, new object[] { items, new ColumnClickEventArgs(1) });
                Assert.Equal(new[] { "PEPS Milling", "PEPS Wire EDM" }, Column(items, 1));
                sort.Invoke(window.Form, new object[] { items, new ColumnClickEventArgs(1) });
                Assert.Equal(new[] { "PEPS Wire EDM", "PEPS Milling" }, Column(items, 1));
            }
        }
    }
}
