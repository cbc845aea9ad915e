/*
 * Tests UsrData: the wrapping rotation of the last-updated index over the activated tickets, and
 * that data saved by writeUsrXML is read by the next Configuration.
 */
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
            // With three tickets, the index goes 0, 1, 2 and wraps to 0 on the third call; going
            // backwards from 0 wraps to 2.
            data.RotateLastUpdated();
            data.RotateLastUpdated();
            Assert.Equal(2, data.LastUpdated);
            data.RotateLastUpdated();
            Assert.Equal(0, data.LastUpdated);
            data.RotateBackwards();
            Assert.Equal(2, data.LastUpdated);
        }

        [Fact]
        public void UserDataWrittenByTheProgramIsReadAtTheNextStart()
        {
            Configuration config = new Configuration();
            // Saved so that the finally block writes the user's own data back, leaving the file on
            // disk as it was found.
            UsrData before = config.UsrData;
            try
            {
                config.UsrData = new UsrData { LastUsed = 1, LastUpdated = 1 };
                config.UsrData.ActivatedTickets.AddRange(new[] { "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE", "KKKKK-LLLLL-MMMMM-NNNNN-OOOOO" });
                config.writeUsrXML();
                UsrData read = new Configuration().UsrData;
                Assert.Equal(config.UsrData.ActivatedTickets, read.ActivatedTickets);
                Assert.Equal(1, read.LastUsed);
                Assert.Equal(1, read.LastUpdated);
            }
            finally
            {
                config.UsrData = before;
                config.writeUsrXML();
            }
        }
    }
}
