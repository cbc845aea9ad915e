/*
 * Tests TicketContent on ticket information that GatewayCall reads from the running gateway, in
 * the same call order reloadTicket uses.
 */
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

        /// <summary>
        /// storeLicenses runs first, then the status check, then the update status, which is worked
        /// out from the two.
        /// </summary>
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
        public void LicenceInConfirmStateNeedsRepair()
        {
            // This ticket's licence is in the Confirm state, so the content is marked as needing
            // repair.
            TicketContent content = Load("PPPPP-QQQQQ-RRRRR-SSSSS-TTTTT");
            Assert.True(content.NeedsRepair);
            Assert.Equal("Confirm", content.LCticketStatus);
        }
    }
}
