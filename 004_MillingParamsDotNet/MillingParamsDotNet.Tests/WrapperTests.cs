/*
 * Checks the wrappers against fixed engine data: which keys each operation section holds, how keys
 * are set and removed, the geometry values and their text, an operation declaration, the tool
 * list, object descriptions, and an exception surviving binary serialisation. Some checks run
 * under de-DE, where the decimal separator is a comma, to show which output follows the culture.
 */
using System;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using ModuleLoading;
using Xunit;

namespace MillingParamsDotNet.Tests
{
    // Over the PepsApi stand-in's data (stubs/PepsApi/PepsApiData.txt).
    public class WrapperTests
    {
        /// <summary>
        /// Switches the thread's culture for one call and restores it in finally, even when the
        /// call throws, so no test leaks its culture into another.
        /// </summary>
        private static T InCulture<T>(string culture, Func<T> call)
        {
            CultureInfo old = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo(culture);
            try { return call(); }
            finally { Thread.CurrentThread.CurrentCulture = old; }
        }

        [Fact]
        public void HighSpeedRoughingSectionGetsTheStandardDefaultsOthersDoNot()
        {
            IExpertDialogData hs = new ExpertParameter(OperationType.OT2DHIGHSPEEDROUGH);
            Assert.Equal(-12.5, hs.GetDouble("w_depth"));
            Assert.Equal(1.5, hs.GetDouble("w_adaptive_roughing_link_threshold_factor"));
            Assert.Equal(2, hs.GetDouble("i_cur_mach_type"));
            // Defaults differ per operation type: this section lacks w_ramp_length_percent, and
            // the pocket section below lacks i_cur_mach_type.
            Assert.False(hs.ExistsKey("w_ramp_length_percent"));

            IExpertDialogData pocket = new ExpertParameter(OperationType.OT2DPOCKET);
            Assert.Equal(-8, pocket.GetDouble("w_depth"));
            Assert.False(pocket.ExistsKey("i_cur_mach_type"));
        }

        [Fact]
        public void ParameterKeysAreSetReadAndRemoved()
        {
            IExpertDialogData p = new ExpertParameter(OperationType.OT2DCONTOUR);
            Assert.True(p.GetBool("o_exit equal_entry"));
            // GetBool reads false both for a stored zero and for an absent key, so this check does
            // not tell them apart.
            Assert.False(p.GetBool("o_inout_position_checked"));
            Assert.Null(p.GetDouble("w_xs"));
            p.SetDouble("w_xs", 12.75);
            p.SetBool("o_special_corner", true);
            Assert.Equal(12.75, p.GetDouble("w_xs"));
            Assert.True(p.GetBool("o_special_corner"));
            // A null double removes the key rather than storing a value, so ExistsKey turns false.
            p.SetDouble("w_xs", null);
            Assert.False(p.ExistsKey("w_xs"));
        }

        [Fact]
        public void GeolibWrapperLoadsSetsAndWritesItsValuesWithADecimalPoint()
        {
            using (GeolibWrapper g = new GeolibWrapper())
            {
                Assert.Equal(0, g.Infeed);
                g.OpenStandardBin();
                Assert.Equal(4, g.NumberOfSlices4DepthStep);
                g.RampAngle = 4.5;
                g.CurMachType = MachType.TURNMILL;
                Assert.Equal(MachType.TURNMILL, g.CurMachType);
                // Under de-DE the text still uses decimal points, so ToString ignores the current
                // culture; values are separated by single spaces.
                Assert.Equal("2 -12.5 2.5 0.2 1 4.5 80 4.5 1 1.5 0", InCulture("de-DE", g.ToString));
                // The using block disposes g again, so a second Dispose must not throw.
                g.Dispose();
            }
        }

        [Fact]
        public void OperationDeclReadsItsDeclaration()
        {
            using (OperationDecl d = new OperationDecl(110, 7, 1))
            {
                Assert.Equal("2D high-speed roughing", d.Description);
                // The constructor takes VdmName first and Number second: (110, 7, 1) reads back as
                // Number 7, VdmName 110 and Mode 1.
                Assert.Equal(new[] { 7, 110, 1 }, new[] { d.Number, d.VdmName, d.Mode });
                Assert.Equal(OperationType.OT2DHIGHSPEEDROUGH, d.Type);
                d.Dispose();
            }
        }

        [Fact]
        public void ToolListHoldsTheEngineTools()
        {
            ToolList tools = new ToolList();
            Assert.Equal(3, tools.GetCount());
            Assert.Equal("Ball mill D6", tools.GetTool(1).ToString());
            // Index 3 is one past the last of three tools.
            Assert.Throws<ArgumentOutOfRangeException>(() => tools.GetTool(3));
        }

        [Fact]
        public void ObjectsDescribeThemselvesPresentOrAbsent()
        {
            Assert.Equal("G1 clamps", new PepsGroup { Name = "G1", Segno = 12, Comment = "clamps" }.GetDescription());
            // Without Segno a group reads as its name plus "does not exist"; an instance puts "; "
            // between its name and the same text.
            Assert.Equal("G2 does not exist", new PepsGroup { Name = "G2" }.GetDescription());
            Assert.Equal("I1; ", new PepsInstance { Name = "I1", Segno = 3 }.GetDescription());
            Assert.Equal("I2; does not exist", new PepsInstance { Name = "I2" }.GetDescription());

            PepsPoint point = new PepsPoint { X = 1.5, Y = -2, Z = 10.25 };
            // SetName runs under de-DE, yet Name keeps decimal points, while GetDescription
            // follows the culture and writes commas.
            InCulture("de-DE", () => { point.SetName(); return 0; });
            Assert.Equal("X1.5 Y-2 Z10.25", point.Name);
            Assert.Equal("X1,5 Y-2 Z10,25", InCulture("de-DE", point.GetDescription));
        }

        [Fact]
        public void HandlerExceptionPrintsAndSerialisesBothExceptions()
        {
            var e = new ModuleLoadExceptionHandlerException("load failed", new InvalidOperationException("primary"), new IOException("nested"));
            var stream = new MemoryStream();
            new BinaryFormatter().Serialize(stream, e);
            stream.Position = 0;
            var copy = (ModuleLoadExceptionHandlerException)new BinaryFormatter().Deserialize(stream);

            Assert.Equal("nested", copy.NestedException.Message);
            // The copy's text equals the original's, so both inner exceptions survive
            // serialisation; the sections are joined with \n.
            Assert.Equal(e.ToString(), copy.ToString());
            Assert.Contains("ModuleLoading.ModuleLoadExceptionHandlerException: load failed\n--- Start of primary exception ---\nSystem.InvalidOperationException: primary", e.ToString());
            Assert.Contains("--- Start of nested exception ---\nSystem.IO.IOException: nested\n--- End of nested exception ---", e.ToString());
        }
    }
}
