using NLog;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace EvroVio.Data
{
    /// <summary>
    /// Filters containers and licenses by the firm codes given at construction. All CodeMeter calls
    /// go through the one Api instance held here.
    /// </summary>
    public class CmManager
    {

        static Logger _logger = LogManager.GetCurrentClassLogger();
        /// <summary>
        /// Only containers and licenses under one of these firm codes are listed. The caller's list
        /// is stored by reference, so later changes to it take effect here.
        /// </summary>
        List<UInt32> _validFirmCodes;

        CodeMeter.Api _cmApi;


        /// <summary>
        ///  Constructor of Manager. Hands over the firm codes that shall be considered while accessing CM Containers.
        /// </summary>
        /// <param name="validFirmCodes"> List of valid firm codes.</param>
        public CmManager(List<UInt32> validFirmCodes)
        {
            this._validFirmCodes = validFirmCodes;
            _cmApi = new CodeMeter.Api();
        }
        /// <summary>
        ///  Constructor (overloaded) to handle a single firm code that is to be checked.
        /// </summary>
        /// <param name="firmCode"> Firm code that shall be considered while accessing CM Containers.</param>
        public CmManager(UInt32 firmCode)
        {
            this._validFirmCodes = new List<uint>();
            this._validFirmCodes.Add(firmCode);
            _cmApi = new CodeMeter.Api();
        }


        /// <summary>
        ///  Lists all CmContainers of all servers.
        /// </summary>
        /// <param name="serverList"> List of Servers that shall be scanned.</param>
        /// <returns>list of datatype CmContainer  that contains all CmContainers that are reachable.</returns>
        public CmContainer[] ListAllCmContainers(List<CmServer> serverList)
        {
            // Starts empty, so an empty server list yields an empty array rather than null. A null
            // list makes the foreach throw.
            CmContainer[] result = new CmContainer[0];
            foreach (CmServer server in serverList)
            {
                // Each round copies the whole array. The result runs server by server, and each
                // server's part is in the order ListCmContainersSingleServer returns.
                result = result.Concat(ListCmContainersSingleServer(server)).ToArray();
            }
            return result;
        }
        /// <summary>
        ///  Lists all CmContainers of a single server.
        /// </summary>
        /// <param name="server"> Server that shall be scanned.</param>
        /// <returns>list of datatype CmContainer  that contains all CmContainers that are reachable.</returns>
        public CmContainer[] ListCmContainersSingleServer(CmServer server)
        {
            _logger.Info(" * Listing CmContainers of server " + server.IpAddress + ":");
            string msg;
            // Keyed by the "mask-serial" text, so containers are ordered by string comparison, not
            // numerically. For example, "10-5" comes before "3-5".
            SortedList<String, CmContainer> ContainerCollection = new SortedList<string, CmContainer>();



            CodeMeter.HCMSysEntry hsys = null;
            // A failed subsystem access is only logged. hsys then stays null and an empty array is
            // returned.
            try
            {
                hsys = this.GetHandleSubsystem(server);
                msg = "   System handle received.";
            }
            catch (Exception)
            {
                msg = " ! System handle not received.";
                _logger.Debug(msg);
            }

            CmContainer[] Containers;
            if (hsys != null)
            {
                CodeMeter.CmBoxInfo[] boxes = this._cmApi.CmGetBoxes(hsys, CodeMeter.CmGetBoxesOption.AllPorts);

                // The subsystem handle is released as soon as the box list is read. Each box below
                // is opened with its own handle.
                _cmApi.CmRelease(hsys);
                msg += "     ... released.";
                _logger.Debug(msg);
                // A box is kept only if it passes the mask and serial filter below, is not mask
                // 140, can be opened, and its firm code is in _validFirmCodes.
                foreach (CodeMeter.CmBoxInfo boxInfo in boxes)
                {
                    // Firm Code 999999 is supported since version of 1602 and the universal container firm code since FW 3.44
                    if (boxInfo.BoxMask < 3 || (boxInfo.BoxMask == 3 && boxInfo.SerialNumber < 3440000) || (100 < boxInfo.BoxMask && boxInfo.BoxMask < 130) || boxInfo.BoxMask == 32767)
                    {
                        _logger.Info($"   CmContainer '{boxInfo.BoxMask}-{boxInfo.SerialNumber}' doesn't support Univeral Firm Code -- skipping");
                        continue;
                    }
                    if (boxInfo.BoxMask == 140)
                    {
                        _logger.Info($"   CmCloudContainer '{boxInfo.BoxMask}-{boxInfo.SerialNumber}' not supported -- skipping");
                        continue;
                    }

                    try
                    {
                        // GetHandleBox throws when access fails. The outer catch then logs the
                        // message and skips this box.
                        CodeMeter.HCMSysEntry hbox = this.GetHandleBox(boxInfo.BoxMask, boxInfo.SerialNumber, server);
                        // The finally releases the box handle on every path, including the
                        // continue for an unmatched firm code.
                        try
                        {
                            _logger.Debug($"   Accessed CmContainer  '{boxInfo.BoxMask}-{boxInfo.SerialNumber}' -- handle {hbox}");

                            // A null result keeps the box. A result of another type makes the cast
                            // throw, which skips the box through the outer catch.
                            var fcInfo = (CodeMeter.CmActLicenseInfo2)_cmApi.CmGetInfo(hbox, CodeMeter.CmGetInfoOption.LocalFirmCodeListExt);
                            if (fcInfo != null && (!_validFirmCodes.Contains(fcInfo.FirmCode)))
                            {
                                _logger.Info($"   CmContainer '{boxInfo.BoxMask}-{boxInfo.SerialNumber}' doesn't support needed firm codes -- skipping");
                                continue;
                            }
                        }
                        finally
                        {
                            _cmApi.CmRelease(hbox);
                            _logger.Debug($"   Box handle {hbox} released");
                        }
                        CmContainer Container = new CmContainer(boxInfo.BoxMask, boxInfo.SerialNumber, server);
                        // Add throws on a key that is already present. The outer catch then logs
                        // it and drops the second entry.
                        ContainerCollection.Add(Container.ToString(), Container);
                        _logger.Info($"   > Container {Container} added.");
                    }
                    catch (Exception e)
                    {
                        _logger.Debug("   " + e.Message);
                        continue;
                    }
                }
            }
            // Values come out in key order, so the array is sorted by the mask-serial string.
            Containers = new CmContainer[ContainerCollection.Count];
            for (int i = 0; i < ContainerCollection.Count; i++) Containers[i] = ContainerCollection.Values[i];
            _logger.Debug("");
            return Containers;
        }

        /// <summary>
        /// Retrieves handle to CAS Subsystem
        /// <exception cref="System.Exception"> Thrown when the subsystem could not be accessed.</exception>
        /// </summary>
        /// <returns>A handle to the CAS (CodeMeter access protocol) Subsystem</returns>
        private CodeMeter.HCMSysEntry GetHandleSubsystem(CmServer server)
        {
            CodeMeter.CmAccess2 accessInfo = new CodeMeter.CmAccess2
            {
                Ctrl = CodeMeter.CmAccess.Option.RefreshInfo
            };
            // Only the exact string "localhost" selects local access. Any other text, including a
            // loopback address, goes over LAN to that name. A null server throws here.
            CodeMeter.CmAccessOption ctrl = CodeMeter.CmAccessOption.Local;   // = open subsystem
            if (!server.IpAddress.Equals("localhost"))
            {
                ctrl = CodeMeter.CmAccessOption.Lan;
                accessInfo.Servername = server.IpAddress;
            }
            CodeMeter.HCMSysEntry hsys = this._cmApi.CmAccess2(ctrl, accessInfo);
            // A null handle is turned into an exception so callers can handle failure with
            // try/catch.
            if (hsys == null)
            {
                throw new Exception("Subsystem Access Failed.");
            }
            return hsys;
        }
        /// <summary>
        /// Retrieves handle to CmContainer
        /// </summary>
        /// <param name="mask">Mask of CmContainer</param>
        /// <param name="serial">Serial of CmContainer</param>
        /// <returns>Handle to CmContainer</returns>
        /// <exception cref="System.Exception"> Access to CmContainer Box failed.</exception>
        private CodeMeter.HCMSysEntry GetHandleBox(UInt16 mask, UInt32 serial, CmServer server)
        {
            CodeMeter.CmAccess2 accessInfo = new CodeMeter.CmAccess2
            {
                BoxMask = mask,
                SerialNumber = serial,
                Ctrl = CodeMeter.CmAccess.Option.Force | CodeMeter.CmAccess.Option.NoUserLimit
            };

            // A null server selects LocalLan, "localhost" selects Local, and anything else is a
            // LAN access to that address.
            CodeMeter.CmAccessOption ctrl = CodeMeter.CmAccessOption.Local;
            if (server == null)
            {
                ctrl = CodeMeter.CmAccessOption.LocalLan;
            }
            else if (!server.IpAddress.Equals("localhost"))
            {
                ctrl = CodeMeter.CmAccessOption.Lan;
                accessInfo.Servername = server.IpAddress;
            }
            CodeMeter.HCMSysEntry hsys = this._cmApi.CmAccess2(ctrl, accessInfo);
            if (hsys == null)
            {
                // The error code is read right after the failed call, before another API call can
                // replace it.
                throw new Exception(string.Format("Access to CmContainer '{0}-{1}' failed (error {2})", mask, serial, this._cmApi.CmGetLastErrorCode2()));
            }
            return hsys;
        }
        /// <summary>
        /// Opens the firm item of firmCode in the given container. Product code 0 addresses the
        /// firm item, matching the entries skipped as firm items in ListLicensesSingleContainer.
        /// Throws when no handle is returned.
        /// </summary>
        private CodeMeter.HCMSysEntry GetHandleFirmItem(CmContainer cmContainer, UInt32 firmCode)
        {
            CodeMeter.CmAccess2 accessInfo = new CodeMeter.CmAccess2
            {
                BoxMask = cmContainer.Mask,
                SerialNumber = cmContainer.Serial,
                FirmCode = firmCode,
                ProductCode = 0,
                Ctrl = CodeMeter.CmAccess.Option.Force | CodeMeter.CmAccess.Option.NoUserLimit
            };

            CodeMeter.CmAccessOption ctrl = CodeMeter.CmAccessOption.Local;
            if (cmContainer.Server == null)
            {
                ctrl = CodeMeter.CmAccessOption.LocalLan;
            }
            else if (!cmContainer.Server.IpAddress.Equals("localhost"))
            {
                ctrl = CodeMeter.CmAccessOption.Lan;
                accessInfo.Servername = cmContainer.Server.IpAddress;
            }

            CodeMeter.HCMSysEntry hsys = this._cmApi.CmAccess2(ctrl, accessInfo);

            if (hsys == null)
            {
                // Placeholder {1} is the firm code, right-aligned in 10 characters. {0} is the
                // container text, right-aligned in 15.
                throw new Exception(string.Format("Firm Code {1,10} in CmContainer {0,15} not found.", cmContainer.ToString(), accessInfo.FirmCode));
            }
            return hsys;
        }
        /// <summary>
        /// Lists all available servers (including the local machine).
        /// </summary>
        /// <param name="includeRemoteServers">Should remote server also be included? </param>
        /// <returns>List of License Servers.</returns>
        public List<CmServer> ListAllServers(bool includeRemoteServers)
        {
            // localhost is always added first, so index 0 is the local server.
            List<CmServer> serverList = new List<CmServer>();

            // Acquire local server, it is always available
            CmServer localHostServer = new CmServer("localhost");
            serverList.Add(localHostServer);

            // Acquire remote servers, if they shall be included
            if (includeRemoteServers)
            {
                // Each returned address becomes a CmServer, whose constructor does a blocking DNS
                // lookup.
                string[] remoteIpAddrs = _cmApi.CmGetServers(CodeMeter.CmGetServersOption.CmAllServers);
                foreach (string remoteIpAddr in remoteIpAddrs)
                {
                    CmServer remoteServer = new CmServer(remoteIpAddr);
                    serverList.Add(remoteServer);
                }
            }

            return serverList;
        }


        /// <summary>
        ///  Lists all available licenses on one server. For each license the available amount and the current usage statistics are also contained in the list.
        /// </summary>
        /// <param name="server">Server to be scanned.</param>
        /// <param name="includeUsageInformation">When true, usage statistics of licences are also listed (number of users, username etc.)</param>
        /// <param name="cmContainer">Container to be listed, or null for all containers of the server.</param>
        /// <returns>List of all licenses.</returns>
        public List<LicenseTab1> ListLicensesSingleServer(CmServer server, bool includeUsageInformation, CmContainer cmContainer)
        {
            // Any exception ends the scan and returns the licenses collected so far. The exception
            // itself is discarded.
            List<LicenseTab1> cmLicenses = new List<LicenseTab1>();

            // Get CMBoxes on this server
            try
            {
                CodeMeter.HCMSysEntry hcmeSys = this.GetHandleSubsystem(server);
                CodeMeter.CmBoxInfo[] boxes = this._cmApi.CmGetBoxes(hcmeSys, CodeMeter.CmGetBoxesOption.AllPorts);
                foreach (CodeMeter.CmBoxInfo boxInfo in boxes)
                {
                    // With cmContainer null, every box on the server is listed. Otherwise only the
                    // box with the same mask and serial is listed.
                    if (cmContainer == null || ((cmContainer.Mask == boxInfo.BoxMask) && (cmContainer.Serial == boxInfo.SerialNumber)))
                    {
                        ListLicensesSingleContainer(server, hcmeSys, cmLicenses, boxInfo);
                    }
                }
                if (includeUsageInformation)
                {
                    // Runs after all boxes are listed because it fills in users on the collected
                    // licenses. It must also run before the release below, since it queries the
                    // same handle.
                    this.GetCurrentUsageInformation(cmLicenses, hcmeSys);
                }

                this._cmApi.CmRelease(hcmeSys);
            }
            catch (Exception ex)
            {
                ex.Message.ToString();
            }


            return cmLicenses;
        }

        /// <summary>
        /// Appends one LicenseTab1 per product item of each valid firm code in this box. An
        /// exception stops the scan of this box but keeps entries already added.
        /// </summary>
        private void ListLicensesSingleContainer(CmServer server, CodeMeter.HCMSysEntry hcmseSystem, List<LicenseTab1> cmLicenses, CodeMeter.CmBoxInfo boxInfo)
        {
            try
            {
                // Loop over firmCodes defined in this._validFirmCodes
                foreach (UInt32 firmCode in this._validFirmCodes)
                {
                    // Get content of current box
                    CodeMeter.CmBoxEntry2[] entries = new CodeMeter.CmBoxEntry2[0];
                    entries = this._cmApi.CmGetBoxContents2(hcmseSystem, CodeMeter.CmGetBoxContentsOption.Licenses, firmCode, boxInfo);

                    foreach (CodeMeter.CmBoxEntry2 entry in entries)
                    {
                        // Looking for pure license items (hide firm items)
                        if (entry.FirmCode == 0 || entry.ProductCode == 0 || entry.TransferStatus == CodeMeter.CmBoxEntry2.Status.Executable) continue;

                        // Preparing an access to the license
                        CodeMeter.CmAccess2 caas = new CodeMeter.CmAccess2
                        {
                            Servername = server.IpAddress,
                            BoxMask = boxInfo.BoxMask,
                            SerialNumber = boxInfo.SerialNumber,
                            FirmCode = entry.FirmCode,
                            ProductCode = entry.ProductCode,
                            ProductItemReference = entry.ProductItemRef,
                            Ctrl = CodeMeter.CmAccess.Option.NoUserLimit | CodeMeter.CmAccess.Option.Force,
                        };
                        CodeMeter.CmAccessOption option = CodeMeter.CmAccessOption.Local;
                        if (server.IpAddress != "localhost")
                        {
                            option = CodeMeter.CmAccessOption.Lan;
                            caas.Servername = server.IpAddress;
                        }

                        CodeMeter.HCMSysEntry hcmeSys = this._cmApi.CmAccess2(option, caas);
                        // A product item that cannot be opened is skipped without logging.
                        if (hcmeSys == null)
                        {
                            continue;
                        }
                        CodeMeter.CmLtTransferOptions lastError = (CodeMeter.CmLtTransferOptions)this._cmApi.CmGetInfo(hcmeSys, CodeMeter.CmGetInfoOption.LicenseTransferCheck);


                        // Both infos must be read before the handle is released below.
                        CodeMeter.CmBoxEntry2 bbox = (CodeMeter.CmBoxEntry2)this._cmApi.CmGetInfo(hcmeSys, CodeMeter.CmGetInfoOption.BoxEntryExt);
                        CodeMeter.CmEntryData[] output = (CodeMeter.CmEntryData[])this._cmApi.CmGetInfo(hcmeSys, CodeMeter.CmGetInfoOption.LicenseInfo);
                        // Check if productItemRef and ModuleRef are not the same and skip the container
                        if (bbox.ProductItemRef != bbox.ModuleRef)
                        {
                            // Released on the skip path as well, since the release below is not
                            // reached.
                            this._cmApi.CmRelease(hcmeSys);
                            continue;
                        }

                        this._cmApi.CmRelease(hcmeSys);


                        // Found licenses are now stored in output. iterate through it
                        string name = "";
                        // If several LimAccount entries exist, the last one wins. If there are
                        // none, the name stays empty.
                        foreach (CodeMeter.CmEntryData cmEntryData in output)
                        {
                            if (CodeMeter.CmConvert.ToGlobalEntryOption(cmEntryData.Ctrl) == CodeMeter.CmGetInfoOption.LimAccount)
                            {
                                // Substring throws if DataLen exceeds the decoded character count,
                                // which ends the scan of this box through the outer catch.
                                name = System.Text.Encoding.Unicode.GetString(cmEntryData.Data).Substring(0, (int)cmEntryData.DataLen); // Just interested that this string has an ending. in contrast to eDataType Blob.
                            }
                        }



                        // handle license validity
                        CodeMeter.CmTime expTime = bbox.ExpirationTime;
                        CodeMeter.CmTime maintenanceTime = bbox.MaintenancePeriodEnd;



                        LicenseTab1 cmLicense = new LicenseTab1(bbox.FirmCode, bbox.ProductCode, (uint)bbox.ProductItemRef, bbox.FeatureMap, boxInfo.BoxMask, boxInfo.SerialNumber);
                        cmLicense.name = name;
                        cmLicense.amount = bbox.LicenseQuantity;
                        // Stays 0 unless GetCurrentUsageInformation finds a matching cluster
                        // entry.
                        cmLicense.inUse = 0;

                        // Only the date is kept. A time with zero fields (no date set) becomes
                        // 2000-01-01, which LicenseTab1 shows as no date. The checked casts throw
                        // on overflow. DateTime throws on a year outside 1 to 9999, a month
                        // outside 1 to 12 or an invalid day, and either failure ends this box's scan.
                        cmLicense.expTime = expTime.Year == 0 ? new DateTime(2000, 1, 1) : new DateTime(checked((int)expTime.Year), checked((int)expTime.Month), checked((int)expTime.Day));
                        cmLicense.maintenanceTime = maintenanceTime.Year == 0 ? new DateTime(2000, 1, 1) : new DateTime(checked((int)maintenanceTime.Year), checked((int)maintenanceTime.Month), checked((int)maintenanceTime.Day));

                        cmLicenses.Add(cmLicense);
                    }
                }
            }


            catch (Exception ex)
            {
                var ssz = ex.Message;
            }
        }


        /// <summary>
        /// GetCurrentUsageInformation adds all license users and the usage statistics of each license to lic.licenseUsers and lic.inUse.
        /// </summary>
        /// <param name="licenses"></param>
        /// <param name="hcmseSystem"></param>
        private void GetCurrentUsageInformation(List<LicenseTab1> licenses, CodeMeter.HCMSysEntry hcmseSystem)
        {
            // Both lists are read once and matched against every license. A null list makes the
            // foreach below throw, and the caller's catch then ends the listing.
            CodeMeter.CmNetInfoCluster[] cluster = (CodeMeter.CmNetInfoCluster[])this._cmApi.CmGetInfo(hcmseSystem, CodeMeter.CmGetInfoOption.ClusterList);
            CodeMeter.CmNetInfoUserExt[] userExts = (CodeMeter.CmNetInfoUserExt[])this._cmApi.CmGetInfo(hcmseSystem, CodeMeter.CmGetInfoOption.UserListExt);
            foreach (LicenseTab1 lic in licenses)
            {
                // A license matches a cluster entry on product item reference, serial, mask and
                // firm code. Users are matched on the same four fields.
                foreach (CodeMeter.CmNetInfoCluster clusterEntry in cluster)
                {
                    if (lic.ProductItemReference == clusterEntry.ProductItemRef)
                    {
                        if ((lic.Serial == clusterEntry.Serial) && (lic.Mask == clusterEntry.Mask) && (lic.FirmCode == clusterEntry.FirmCode))
                        {
                            foreach (CodeMeter.CmNetInfoUserExt userExt in userExts)
                            {
                                if (lic.ProductItemReference == userExt.ProductItemRef)
                                {
                                    if (lic.Serial == userExt.Serial)
                                    {
                                        if (lic.Mask == userExt.Mask)
                                        {
                                            if (lic.FirmCode == userExt.FirmCode)
                                            {
                                                LicenseUser lu = new LicenseUser();
                                                lu.userName = $"{userExt.Credential.Domain}\\{userExt.Credential.Username}";
                                                lu.ip = userExt.ClientAddress;
                                                try
                                                {
                                                    // A blocking reverse DNS lookup is made for each
                                                    // user. On failure the name falls back to " - ".
                                                    lu.machineName = System.Net.Dns.GetHostEntry(lu.ip).HostName;
                                                }
                                                catch (System.Exception ex)
                                                {
                                                    //Couldn't determine machine name
                                                    _logger.Debug("Exception caught: " + ex.Message);
                                                    lu.machineName = " - ";
                                                }

                                                lic.licenseUsers.Add(lu);

                                                _logger.Debug($"   -> User added to {lic.name} (FC: {lic.FirmCode} PC: {lic.ProductCode})");
                                            }
                                        }
                                    }
                                }
                            }
                            // Overwritten, not summed, so when several cluster entries match, the
                            // last one sets the count.
                            uint usedCount = clusterEntry.UsedLicenses;

                            lic.inUse = usedCount;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Returns the number of connected CmHardware. 
        /// </summary>
        /// <returns> Number of connected hardware units. Zero if none is found.</returns>
        public int CheckAmountOfDongles()
        {
            // Counts local USB containers only. A failed subsystem access throws to the caller.
            CmServer relevantServer = new CmServer("localhost");

            _logger.Debug(" * Checking amount of CmDongles...");

            // Prepare structures to access cm
            CodeMeter.HCMSysEntry cmSubsystem = this.GetHandleSubsystem(relevantServer);
            CodeMeter.CmBoxInfo[] connectedBoxes = this._cmApi.CmGetBoxes(cmSubsystem, CodeMeter.CmGetBoxesOption.Usb);

            _cmApi.CmRelease(cmSubsystem);
            _logger.Debug($"   {connectedBoxes.Length} dongles found.");
            // Check how many container are available
            return connectedBoxes.Length;
        }

        /// <summary>
        /// Whether the local CodeMeter runtime runs as a network licence server. Any failure reads
        /// as not a LAN server.
        /// </summary>
        public bool IsLanServer()
        {
            try
            {
                CodeMeter.HCMSysEntry cmSubsystem = this.GetHandleSubsystem(new CmServer("localhost"));
                var system = (CodeMeter.CmSystem)this._cmApi.CmGetInfo(cmSubsystem, CodeMeter.CmGetInfoOption.System);
                _cmApi.CmRelease(cmSubsystem);
                return system != null && system.LanServer;
            }
            catch (Exception e)
            {
                _logger.Debug(" ! LAN server state not read: " + e.Message);
                return false;
            }
        }

        /// <summary>
        /// Checks if a specific dongle is connected
        /// </summary>
        /// <param name="container"></param>
        /// <returns></returns>
        public bool CheckIfCmContainerIsConnected(string container)
        {
            // The text must be exactly the decimal "mask-serial" form, e.g. "3-1234567". Leading
            // zeros or spaces never match. A failed subsystem access throws to the caller.
            CmServer relevantServer = new CmServer("localhost");

            _logger.Debug("   Checking if " + container + " is connected to CodeMeter(AllPorts)...");

            // Prepare structures to access cm
            CodeMeter.HCMSysEntry cmSubsystem = this.GetHandleSubsystem(relevantServer);
            CodeMeter.CmBoxInfo[] AllContainer = this._cmApi.CmGetBoxes(cmSubsystem, CodeMeter.CmGetBoxesOption.AllPorts);
            // Released before matching, since only the box list is needed.
            _cmApi.CmRelease(cmSubsystem);
            if (AllContainer.Length > 0)
            {
                foreach (CodeMeter.CmBoxInfo boxInfo in AllContainer)
                {
                    if ((boxInfo.BoxMask.ToString() + "-" + boxInfo.SerialNumber.ToString()) == container)
                    {
                        _logger.Debug("   ... is connected.");
                        return true;
                    }
                }
            }
            _logger.Debug("   ... CmContainer not found.");
            return false;
        }

    }
}
