using CodeMeter;
using System;
using System.Linq;
using System.Net;
using NLog;

namespace EvroVio.Data
{
    public class CmServer
    {
        private static Logger _logger = LogManager.GetCurrentClassLogger();
        String _ipAddress;
        String _hostname;
        bool _isRemote;
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="ipAddress"></param>
        public CmServer(string ipAddress)
        {
            // Only the exact text "localhost" counts as local. Any other string, including a
            // loopback address, is remote. A null address throws at Equals.
            _ipAddress = ipAddress;     // localhost or IP number
            _isRemote = !ipAddress.Equals("localhost");
            //try to resolve IP->hostname
            try
            {
                // Blocking DNS lookup in the constructor. On failure the hostname falls back to
                // the address text.
                IPHostEntry hostEntry = Dns.GetHostEntry(ipAddress);
                _hostname = hostEntry.HostName;
            }
            catch (Exception e)
            {
                _logger.Debug($" ! Couldn't get hostname from Server IP {_ipAddress} \nError message: {e}");
                _hostname = ipAddress;
            }
        }
        /// <summary>
        /// Getter for IP address.
        /// </summary>
        public string IpAddress { get { return _ipAddress; } }
        /// <summary>
        /// Getter for hostname.
        /// </summary>
        public string Hostname { get { return _hostname; } }
        /// <summary>
        /// Getter for _bIsRemote
        /// </summary>
        public bool IsRemote { get { return _isRemote; } }
    }
}
