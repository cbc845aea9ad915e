// Stand-in for the CodeMeter runtime: the servers, containers, product items and users it serves.
//
// They come from an XML file named by the appSetting "CodeMeterData" (a path relative to the
// program's folder); a missing file is a runtime with no containers. The file is read anew by
// every `new Api()`. Format (every attribute but Mask and Serial may be left out):
//
// <CmData LanServer="true">                  local runtime runs as network licence server
//   <Server>127.0.0.1</Server>               a remote licence server (CmGetServers)
//   <Box Mask="3" Serial="3500001"           a container: mask, serial,
//        Usb="true"                          a CmDongle on USB,
//        Server="127.0.0.1"                  on that remote server (none: local),
//        FirmCodes="101425 6000287"          its firm items (firm codes, space-separated),
//        CmActId="1000">                     a CmAct licence with this CmAct id (none: dongle)
//     <Item FirmCode="101425" ProductCode="2001" Ref="1" ModuleRef="1"   ModuleRef defaults to Ref
//           FeatureMap="15" Quantity="2" Name="PEPS Milling"
//           Expiry="2030-12-31" MaintenanceEnd="2027-06-30">             dates yyyy-MM-dd (UTC)
//       <User Domain="LAB" Name="alice" Address="127.0.0.1"/>            a user holding the licence
//     </Item>
//   </Box>
// </CmData>
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace CodeMeter
{
    internal class CmData
    {
        internal class User { public string Domain, Name, Address; }
        internal class Item
        {
            public uint FirmCode, ProductCode, Ref, ModuleRef, FeatureMap, Quantity;
            public DateTime? Expiry, MaintenanceEnd;
            public string Name;
            public List<User> Users;
        }
        internal class Box
        {
            public ushort Mask;
            public uint Serial;
            public bool Usb;
            public string Server, CmActId;
            public List<uint> FirmCodes;
            public List<Item> Items;
            public override string ToString() => Mask + "-" + Serial;
        }

        public bool LanServer;
        public List<string> Servers = new List<string>();
        public List<Box> Boxes = new List<Box>();

        public static CmData Load()
        {
            var data = new CmData();
            string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings["CodeMeterData"] ?? "");
            if (!File.Exists(path))
                return data;
            XElement root = XDocument.Load(path).Root;
            data.LanServer = (bool?)root.Attribute("LanServer") ?? false;
            data.Servers = root.Elements("Server").Select(s => s.Value.Trim()).ToList();
            data.Boxes = root.Elements("Box").Select(b => new Box
            {
                Mask = (ushort)(uint)b.Attribute("Mask"),
                Serial = (uint)b.Attribute("Serial"),
                Usb = (bool?)b.Attribute("Usb") ?? false,
                Server = (string)b.Attribute("Server") ?? "localhost",
                CmActId = (string)b.Attribute("CmActId"),
                FirmCodes = ((string)b.Attribute("FirmCodes") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(uint.Parse).ToList(),
                Items = b.Elements("Item").Select(i => new Item
                {
                    FirmCode = (uint?)i.Attribute("FirmCode") ?? 0,
                    ProductCode = (uint?)i.Attribute("ProductCode") ?? 0,
                    Ref = (uint?)i.Attribute("Ref") ?? 0,
                    ModuleRef = (uint?)i.Attribute("ModuleRef") ?? (uint?)i.Attribute("Ref") ?? 0,
                    FeatureMap = (uint?)i.Attribute("FeatureMap") ?? 0,
                    Quantity = (uint?)i.Attribute("Quantity") ?? 1,
                    Name = (string)i.Attribute("Name") ?? "",
                    Expiry = Date(i.Attribute("Expiry")),
                    MaintenanceEnd = Date(i.Attribute("MaintenanceEnd")),
                    Users = i.Elements("User").Select(u => new User
                    {
                        Domain = (string)u.Attribute("Domain") ?? "",
                        Name = (string)u.Attribute("Name") ?? "",
                        Address = (string)u.Attribute("Address") ?? "127.0.0.1"
                    }).ToList()
                }).ToList()
            }).ToList();
            return data;
        }

        static DateTime? Date(XAttribute a) =>
            a == null ? (DateTime?)null : DateTime.ParseExact(a.Value, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal);
    }
}
