/*
 * Runs the gateway executable from the stubs folder under mono on a free loopback port and tests
 * GatewayCall and CodeMeterWrapper against it. xUnit's IClassFixture creates one GatewayStandIn
 * for all tests of the class. The fixture waits for the process's first output line before the URL
 * is used, and it kills the process on disposal. The tests cover reading a ticket into the JSON
 * classes, gateway error texts becoming ClientError, an address with no listener, and container
 * types and a remote context read from a two-container CodeMeter data file.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using WibuLcGatewayApi;
using Xunit;

namespace EvroVio.Tests
{
    /// <summary>The gateway stand-in (stubs/LicenseCentralGateway) with its tickets, on a free port of 127.0.0.1.</summary>
    public sealed class GatewayStandIn : IDisposable
    {
        /// <summary>CodeMeter stand-in data: one CmDongle and one CmActLicense (CmAct id 1000) on this machine.</summary>
        public const string CmData = "<CmData><Box Mask='3' Serial='3500001' Usb='true' FirmCodes='101425'/>"
            + "<Box Mask='130' Serial='1000001' CmActId='1000' FirmCodes='5000062'/></CmData>";

        private readonly Process _process;
        public readonly string Url;

        public GatewayStandIn()
        {
            // Binding to port 0 lets the system pick an unused port. The listener is stopped at
            // once so the gateway process can bind that port itself.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            string exe = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory,
                "../../../../../stubs/LicenseCentralGateway/bin/Debug/net48/LicenseCentralGateway.exe"));
            _process = Process.Start(new ProcessStartInfo("mono", "\"" + exe + "\" " + port) { UseShellExecute = false, RedirectStandardOutput = true });
            _process.StandardOutput.ReadLine();   // written once it listens
            Url = "http://127.0.0.1:" + port + "/";
        }

        /// <summary>
        /// Asserts that the call returned Ok, so a test using this helper fails right here when the
        /// gateway cannot read the ticket.
        /// </summary>
        public JsonTicketInformation Ticket(string ticket)
        {
            Assert.Equal(JsonReturnType.Ok, new GatewayCall(Url).GetTicketInformation(ticket, out JsonTicketInformation information));
            return information;
        }

        public void Dispose()
        {
            _process.Kill();
            _process.Dispose();
        }
    }

    public class GatewayTests : IClassFixture<GatewayStandIn>
    {
        private readonly GatewayStandIn _gateway;

        public GatewayTests(GatewayStandIn gateway)
        {
            _gateway = gateway;
        }

        [Fact]
        public void KnownTicketIsReadIntoTheJsonClasses()
        {
            JsonTicketInformation information = _gateway.Ticket("FFFFF-GGGGG-HHHHH-IIIII-JJJJJ");
            // The firm codes come back in the order of the ticket's container types: the dongle's
            // 101425 first, then 5000062.
            Assert.Equal(new uint[] { 101425, 5000062 }, Array.ConvertAll(information.result.cmcontainertypes, t => t.firmcode));
            Assert.Equal(JsonCmContainerType.CmContainerType.CmActLicenseOld, information.result.cmcontainertypes[1].getCmContainerType());
            Assert.True(information.result.tickets[0].licenses[0].ActionActivate);
            Assert.Equal("", information.returnmessage.errortext);
        }

        [Fact]
        public void UnknownTicketIsAClientErrorWithTheGatewaysText()
        {
            // The unknown ticket is echoed inside the error text. Any non-empty error text makes
            // Post return ClientError whatever the HTTP status below 500.
            Assert.Equal(JsonReturnType.ClientError, new GatewayCall(_gateway.Url).GetTicketInformation("ZZZZZ-ZZZZZ-ZZZZZ-ZZZZZ-ZZZZZ", out JsonTicketInformation information));
            Assert.Contains("ZZZZZ-ZZZZZ-ZZZZZ-ZZZZZ-ZZZZZ", information.returnmessage.errortext);
        }

        [Fact]
        public void LicenceTransactionIsRefusedAsAClientError()
        {
            GatewayCall call = new GatewayCall(_gateway.Url) { Comment = "EvroVio" };
            // The gateway refuses the activation with an error text, so the result is ClientError
            // rather than an HTTP failure.
            Assert.Equal(JsonReturnType.ClientError, call.DoActivation("AAAAA-BBBBB-CCCCC-DDDDD-EEEEE", 101425, "Y29udGV4dA==", "11;12", "0", "3-3500001", out JsonUpdate update));
            Assert.Contains("refuses", update.returnmessage.errortext);
        }

        [Fact]
        public void NoServerAtTheAddressIsServerNotFound()
        {
            // The port is released again before the call, so nothing listens there. The connection
            // fails and Post maps ConnectFailure to ServerNotFound, filling the error text of the
            // answer it created first.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            Assert.Equal(JsonReturnType.ServerNotFound, new GatewayCall("http://127.0.0.1:" + port + "/").ConfirmLicenseUpdate("r", "t", "3-3500001", out JsonConfirmation confirmation));
            Assert.NotNull(confirmation.returnmessage);
        }

        [Fact]
        public void CodeMeterGivesContainerTypesAndContext()
        {
            // Writes the data file with one dongle and one CmActLicense before any wrapper opens a
            // container.
            File.WriteAllText(AppDomain.CurrentDomain.BaseDirectory + "CodeMeterData.xml", GatewayStandIn.CmData);
            Assert.Equal(JsonCmContainerType.CmContainerType.CmDongle, new CodeMeterWrapper("3-3500001").GetContainerType().getCmContainerType());
            Assert.Equal(JsonCmContainerType.CmContainerType.CmActLicenseOld, new CodeMeterWrapper("130-1000001").GetContainerType().getCmContainerType());
            // Container 130-1000001 holds only firm code 5000062, so opening its firm item 101425
            // gives no handle and GetContainerType2 returns null.
            Assert.Null(new CodeMeterWrapper("130-1000001").GetContainerType2(101425));
            // Only the firm code matters to GetRemoteContext. It opens 3-3500001 without a firm
            // code and asks for the context of 101425, which it hands back as Base64.
            CodeMeterWrapper wrapper = new CodeMeterWrapper(new JsonCmContainerType { firmcode = 101425, cmactid = "0" });
            Assert.True(wrapper.GetRemoteContext("3-3500001", out string context) && context.Length > 0);
        }
    }
}
