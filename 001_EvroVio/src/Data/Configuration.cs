/*
 * Builds the application settings in one pass during construction. Hard-coded defaults come first,
 * then App.config supplies the user-data folder, the file name and the gateway URL. The user-data
 * XML is then loaded, and it is created first if it is absent. Command-line switches run last, so
 * they override the silent mode and language defaults. This order matters: readUsrXML relies on
 * _fullPathUsrData being resolved, and writeUsrXML serializes whatever UsrData holds at that
 * moment.
 */
using System.Collections.Generic;
using System.Configuration;
using System;
using NLog;
using System.IO;
using System.Xml.Serialization;
using System.Reflection;

namespace EvroVio.Data
{
    public class Configuration
    {

        static Logger _logger = LogManager.GetCurrentClassLogger();

        private string _language;
        private bool _silentMode;

        private string _gatewayURL;

        private string _defaultPathUsrData;
        private string _pathUsrData;
        private string _nameUsrData;
        private string _fullPathUsrData;
        private string _firmCode1;
        private string _firmCode2;
        private string _firmCode3;
        /// <summary>
        /// Filled in the constructor by parsing the three firm-code strings as decimal uint values.
        /// </summary>
        private List<uint> _legitFirmCodes;
        private string _companyName;

        /// <summary>
        /// Public display texts for the expired and never-expiring cases.
        /// </summary>
        public string TEXTisExpired;
        public string TEXTdoesNotExpire;

        /// <summary>
        /// Starts as a fresh default object. It is replaced only when readUsrXML deserializes the
        /// file successfully.
        /// </summary>
        private UsrData _usrData;

        public Configuration()
        {
            _usrData = new UsrData();
            _legitFirmCodes = new List<uint>();

            _language = "System(default)";
            _silentMode = false;
            _defaultPathUsrData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "EvroVio");
            _firmCode1 = "101425";
            _firmCode2 = "5000062";
            _firmCode3 = "6000287";
            _companyName = "Lanvono";
            TEXTisExpired = "- expired -";
            TEXTdoesNotExpire = "-";

            // read App.config parameters:
            _pathUsrData = ConfigurationManager.AppSettings["pathUsrData"];
            // A configured value is placed under the common application data folder. When it is
            // empty or missing, validateFolder falls back to the default path.
            if (!string.IsNullOrEmpty(_pathUsrData))
                _pathUsrData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), _pathUsrData);
            _pathUsrData = validateFolder(_pathUsrData, _defaultPathUsrData);
            _nameUsrData = ConfigurationManager.AppSettings["nameUsrData"];
            // When the nameUsrData setting is missing, the null concatenates as empty, so the file
            // name becomes just ".xml".
            _fullPathUsrData = Path.Combine(_pathUsrData, _nameUsrData + ".xml");

            _gatewayURL = ConfigurationManager.AppSettings["gatewayUrl"];

            _legitFirmCodes.Add(Convert.ToUInt32(_firmCode1));
            _legitFirmCodes.Add(Convert.ToUInt32(_firmCode2));
            _legitFirmCodes.Add(Convert.ToUInt32(_firmCode3));

            string version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
            _logger.Debug("");
            _logger.Debug("-------------------------------------------------------------------");
            _logger.Debug("EvroVio --- Debug Log");
            _logger.Debug("-------------------------------------------------------------------");
            _logger.Debug("Assembly version: " + version);
            _logger.Debug("...App.config loaded.");
            _logger.Debug("Chosen user data path is: " + _pathUsrData);
            // Must run after _fullPathUsrData is set, because a missing file is written to that
            // path before it is read.
            readUsrXML();
            // Runs last so that "-s" and "-c" override the defaults set above.
            CheckCmdLineArgs();
        }

        public string Language
        {
            get { return _language; }
            set { _language = value; }
        }
        public bool SilentMode
        {
            get { return _silentMode; }
            set { _silentMode = value; }
        }
        public string PathUsrData => _pathUsrData;
        public string FullPathUsrData => _fullPathUsrData;
        public string GatewayURL
        {
            get { return _gatewayURL; }
            set { _gatewayURL = value; }
        }
        public UsrData UsrData
        {
            get { return _usrData; }
            set { _usrData = value; }
        }
        public List<uint> LegitFirmCodes => _legitFirmCodes;
        public string CompanyName => _companyName;

        /// <summary>
        /// Returns the folder with exactly one trailing separator and makes sure the directory
        /// exists. For example, "Data" becomes "Data" plus the separator. An empty value resolves
        /// to the full path of the default.
        /// </summary>
        private string validateFolder(string configuredPath, string defaultPath)
        {
            string folder = configuredPath;
            if (string.IsNullOrEmpty(folder))
                folder = Path.GetFullPath(defaultPath);
            if (!folder.EndsWith(Path.DirectorySeparatorChar.ToString()))
                folder = folder + Path.DirectorySeparatorChar.ToString();

            // create path if not existent.
            Directory.CreateDirectory(folder.TrimEnd(Path.DirectorySeparatorChar));

            return folder;
        }

        public void writeUsrXML()
        {
            _logger.Debug("");
            _logger.Debug(" * Writing user data to XML.");
            XmlSerializer usrSerializer = new XmlSerializer(typeof(UsrData));

            // create new directory if not existant.
            if (!Directory.Exists(_pathUsrData))
                Directory.CreateDirectory(_pathUsrData);

            // File.Create truncates any existing file, so the XML always reflects only the current
            // UsrData.
            FileStream writer = File.Create(_fullPathUsrData);
            usrSerializer.Serialize(writer, this.UsrData);
            writer.Close();

            _logger.Info("   User data written to XML: " + _fullPathUsrData + " .");
        }

        /// <summary>
        /// If deserialization fails, the error is logged and the defaults stay in use.
        /// </summary>
        private void readUsrXML()
        {
            // When the file is missing, it is first written from the current defaults, so the read
            // below has something to deserialize.
            XmlSerializer usrSerializer = new XmlSerializer(typeof(UsrData));

            // create file and folders if not existent.
            if (!File.Exists(_fullPathUsrData))
            {
                writeUsrXML();
                _logger.Info("File or folder with " + _nameUsrData + ".xml not found. Created new file.");
            }

            try
            {
                using StreamReader reader = new StreamReader(_fullPathUsrData);
                // If deserialization throws, _usrData keeps its previous value and the success log
                // is skipped.
                _usrData = (UsrData)usrSerializer.Deserialize(reader);
                reader.Close();
            }
            catch (Exception ex)
            {
                _logger.Error("Couldn't read " + _nameUsrData + ".xml, using defaults: " + ex.Message);
                return;
            }

            _logger.Debug("User data from xml read successfully. \n" + _usrData.ToString());
        }

        private void CheckCmdLineArgs()
        {
            // The first element is the executable path, which is why the count logged excludes
            // one. Every element is still scanned.
            string[] cmdLineArgs = Environment.GetCommandLineArgs();
            _logger.Debug(string.Format("evaluating {0} arguments", cmdLineArgs.Length - 1));
            foreach (string cmdArg in cmdLineArgs)
            {
                if (cmdArg.Length >= 2)
                {
                    // Only the second character selects the option. "-s..." turns on silent mode,
                    // "-cXX" sets the language to "XX", and any other letter is ignored.
                    if (cmdArg.StartsWith("-"))
                    {
                        switch (cmdArg.Substring(1, 1))
                        {
                            case "s":
                                _silentMode = true;
                                _logger.Debug("Silent mode set to : " + _silentMode.ToString());
                                break;
                            case "c":
                                // A bare "-c" sets the language to an empty string.
                                _language = cmdArg.Substring(2);
                                _logger.Debug("Language set to : " + _language);
                                break;
                            default:
                                break;
                        }
                    }
                }
            }
        }
    }
}
