/*
 * Tests the third tab (LAN server state and tooltip, and the server search list read and extended
 * through cmu32) and the fourth tab's product labels. Further tests check the title shown while an
 * operation runs and the status bar's user, machine and address entries. The list text ends each
 * server with "\r\n", including the last one.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using EvroVio.Properties;
using Xunit;

namespace EvroVio.Tests
{
    /// <summary>Tab 3 (LAN server state, server search list through cmu32), Tab 4, title and status bar.</summary>
    public class Tab3Tab4Tests
    {
        [Fact]
        public void ShowsTheLanServerStateItsTooltipAndTheServerSearchList()
        {
            // Writes srv1 and srv2 to ServerSearchList.txt and keeps the cmu32 files in place.
            using (var window = new EvroVioWindow(null, true, "srv1", "srv2"))
            {
                Assert.Equal(Resources.Status_IsLanServer, window.Get<Label>("config_status_license_server").Text);
                Assert.Equal(Resources.ToolTip_LicenseServer, window.Get<ToolTip>("toolTip_ServerInfo").GetToolTip(window.Get<PictureBox>("infoIconTab3")));
                Assert.Equal("srv1\r\nsrv2\r\n", window.Get<Label>("config_list_of_servers").Text);
            }
            // With no containers in the CodeMeter data, the machine is shown as no LAN server.
            using (var window = new EvroVioWindow("<CmData />"))
                Assert.Equal(Resources.Status_IsNotLanServer, window.Get<Label>("config_status_license_server").Text);
        }

        [Fact]
        public void WithoutCmu32TheListSaysNotCallableAndAddingIsDisabled()
        {
            // Deleting the backslash-named cmu32 files leaves the list unreadable. The list label
            // then shows the message, and adding a server is disabled.
            using (var window = new EvroVioWindow(null, false))
            {
                Assert.Equal(Resources.Message_ServerSearchList_notCallable + "\r\n", window.Get<Label>("config_list_of_servers").Text);
                Assert.False(window.Get<Button>("button_Add_Server").Enabled);
            }
        }

        [Fact]
        public void AddsTheNewServerFirstWithoutQuotesAndBackslashes()
        {
            using (var window = new EvroVioWindow(null, true, "srv1", "srv2"))
            {
                // From new"host\1 the quote and backslash are removed, giving newhost1, which goes
                // ahead of the existing entries.
                window.Get<TextBox>("tB_RemoteServerList").Text = "new\"host\\1";
                window.Click("Button_Add_Server_Click");
                Assert.Equal("newhost1\r\nsrv1\r\nsrv2\r\n", window.Get<Label>("config_list_of_servers").Text);
                // Read by relative path; EvroVioWindow made the binaries folder the current
                // directory.
                Assert.Equal(new[] { "newhost1", "srv1", "srv2" }, File.ReadAllLines("ServerSearchList.txt"));
            }
        }

        [Fact]
        public void ShowsProductCopyrightVersionAndTheTitleWithItsWorkSuffix()
        {
            using (var window = new EvroVioWindow())
            {
                Assert.Equal("Product: EvroVio", window.Get<Label>("label_T4_Product").Text);
                Assert.Equal("Copyright © Lanvono", window.Get<Label>("label_T4_Copyright").Text);
                Assert.Equal("Version: 1.0.0.0", window.Get<Label>("label_T4_Version").Text);
                var titles = new List<string>();
                // Subscribing after construction records every title set while the refresh runs.
                // The working suffix must appear there, and the plain title must be back
                // afterwards.
                window.Form.TextChanged += (sender, e) => titles.Add(window.Form.Text);
                window.Click("B_Refresh_Dongle_Click");
                Assert.Contains("EvroVio v1.0" + Resources.OperationInProgress, titles);
                Assert.Equal("EvroVio v1.0", window.Form.Text);
            }
        }

        [Fact]
        public void StatusBarShowsUserMachineAndFirstIPv4Address()
        {
            using (var window = new EvroVioWindow())
            {
                var status = window.Get<StatusStrip>("statusStrip1").Items;
                string[] ips = Dns.GetHostEntry(Dns.GetHostName()).AddressList.Where(a => a.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork).Select(a => a.ToString()).ToArray();
                Assert.Equal(Resources.UserName + ": " + System.Environment.UserDomainName + "\\" + System.Environment.UserName, status[0].Text);
                Assert.Equal(Resources.MachineName + ": " + Dns.GetHostName(), status[1].Text);
                // Only the first IPv4 address is shown; ", ..." is added when there is more than
                // one.
                Assert.Equal("IP: " + ips[0] + (ips.Length > 1 ? ", ..." : ""), status[2].Text);
                // The tooltip lists every IPv4 address, each on its own line after the heading.
                Assert.Equal(Resources.ToolTip_IP_Head + string.Concat(ips.Select(ip => "\n" + ip)), status[2].ToolTipText);
            }
        }
    }
}
