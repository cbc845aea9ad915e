using EvroVio.Data;
using Xunit;

namespace EvroVio.Tests
{
    /// <summary>TicketContent on ticket information read by GatewayCall from the gateway stand-in, as reloadTicket joins them.</summary>
    public class TicketContentTests : IClassFixture<GatewayStandIn>
    {
        private readonly GatewayStandIn _gateway;

        public TicketContentTests(GatewayStandIn gateway)
        {
            _gateway = gateway;
        }

        private TicketContent Load(string ticket)
        {
            var information = _gateway.Ticket(ticket);
            TicketContent content = new TicketContent(ticket);
            content.storeLicenses(information);
            content.checkLCticketStatus(information);
            content.setTicketUpdateStatus();
            return content;
        }

        [Fact]
        public void NotActivatedTicketMergesItemsByIdAndOffersNoUpdate()
        {
            TicketContent content = Load("AAAAA-BBBBB-CCCCC-DDDDD-EEEEE");
            Assert.Equal(new[] { "PEPS-MILL", "PEPS-TURN" }, content.Licenses.ConvertAll(l => l.itemID));
            Assert.Equal(new[] { 2, 1 }, content.Licenses.ConvertAll(l => l.amount));
            Assert.False(content.IsActivated);
            Assert.False(content.NeedsUpdate);
            Assert.Equal("", content.getActiveContainer());
        }

        [Fact]
        public void ActivatedTicketWithAutoUpdateNeedsUpdate()
        {
            TicketContent content = Load("KKKKK-LLLLL-MMMMM-NNNNN-OOOOO");
            Assert.True(content.IsActivated);
            Assert.True(content.NeedsUpdate);
            Assert.Equal(new[] { false, true }, content.Licenses.ConvertAll(l => l.Update));
            Assert.Equal("3-3500001", content.getActiveContainer());
            Assert.False(content.NeedsRepair);
        }

        [Fact]
        public void LicenceInConfirmStateNeedsRepair()
        {
            TicketContent content = Load("PPPPP-QQQQQ-RRRRR-SSSSS-TTTTT");
            Assert.True(content.NeedsRepair);
            Assert.Equal("Confirm", content.LCticketStatus);
        }
    }
}
