using System.IO;
using System.Xml.Serialization;
using EvroVio.Data;
using Xunit;

namespace EvroVio.Tests
{
    public class UsrDataTests
    {
        [Fact]
        public void LastUpdatedRotatesForwardAndBackWithWrap()
        {
            UsrData data = new UsrData();
            data.ActivatedTickets.AddRange(new[] { "A", "B", "C" });
            data.RotateLastUpdated();
            data.RotateLastUpdated();
            Assert.Equal(2, data.LastUpdated);
            data.RotateLastUpdated();
            Assert.Equal(0, data.LastUpdated);
            data.RotateBackwards();
            Assert.Equal(2, data.LastUpdated);
        }

        [Fact]
        public void UserDataXmlKeepsTicketsAndIndices()
        {
            UsrData data = new UsrData { LastUsed = 1, LastUpdated = 1 };
            data.ActivatedTickets.AddRange(new[] { "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE", "KKKKK-LLLLL-MMMMM-NNNNN-OOOOO" });
            XmlSerializer serializer = new XmlSerializer(typeof(UsrData));
            StringWriter xml = new StringWriter();
            serializer.Serialize(xml, data);
            Assert.Contains("<string>KKKKK-LLLLL-MMMMM-NNNNN-OOOOO</string>", xml.ToString());
            UsrData read = (UsrData)serializer.Deserialize(new StringReader(xml.ToString()));
            Assert.Equal(data.ActivatedTickets, read.ActivatedTickets);
            Assert.Equal(1, read.LastUpdated);
        }
    }
}
