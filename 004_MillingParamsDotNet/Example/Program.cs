/*
 * Exercises each wrapper in turn and prints what it returns: the parameter sections of two
 * operation types, the geometry settings before and after two setters, two operation declarations,
 * the tool list, and the descriptions of groups and instances with and without Segno and of a
 * point.
 */
using System;
using MillingParamsDotNet;

namespace MillingParamsDotNet.Example
{
    /// <summary>Plays the engine's caller: runs the wrappers over the PepsApi stand-in's data.</summary>
    internal static class Program
    {
        private static readonly string[] Keys = { "w_start_height", "w_depth", "w_infeed", "w_allowance", "i_cur_mach_type",
            "w_max_stepover_distance", "w_ramp_length_percent", "w_ramp_angle",
            "w_adaptive_roughing_link_clearance_height", "w_adaptive_roughing_link_threshold_factor" };

        private static void Main()
        {
            foreach (OperationType type in new[] { OperationType.OT2DHIGHSPEEDROUGH, OperationType.OT2DPOCKET })
            {
                ExpertParameter parameter = new ExpertParameter(type);
                Console.WriteLine("1. ExpertParameter(" + type + "):");
                foreach (string key in Keys)
                {
                    // GetDouble yields null for a key the section lacks, which prints as "(no
                    // key)" instead of an empty value.
                    Console.WriteLine("     " + key + " = " + (parameter.GetDouble(key)?.ToString() ?? "(no key)"));
                }
            }

            using (GeolibWrapper geolib = new GeolibWrapper())
            {
                // Loads the standard values first; before this call Infeed reads zero, as the
                // tests check.
                geolib.OpenStandardBin();
                Console.WriteLine("2. GeolibWrapper standard: " + geolib);
                geolib.RampAngle = 4.5;
                geolib.CurMachType = MachType.MILL;
                Console.WriteLine("   after RampAngle = 4.5, CurMachType = MILL: " + geolib);
            }

            foreach (int vdmName in new[] { 101, 110 })
            {
                // Each declaration is disposed at the end of its using block before the next one
                // is built.
                using (OperationDecl decl = new OperationDecl(vdmName, 7, 1))
                {
                    Console.WriteLine("3. OperationDecl(" + vdmName + ", 7, 1): '" + decl.Description + "' number " + decl.Number
                        + " vdm " + decl.VdmName + " mode " + decl.Mode + " type " + decl.Type);
                }
            }

            ToolList tools = new ToolList();
            Console.WriteLine("4. ToolList: " + tools.GetCount() + " tools");
            // Valid indexes run from 0 to the count minus one; GetTool throws
            // ArgumentOutOfRangeException beyond that, as the tests check.
            for (int i = 0; i < tools.GetCount(); i++)
            {
                Console.WriteLine("     " + i + ": " + tools.GetTool(i));
            }

            PepsGroup group = new PepsGroup { Name = "G1", Segno = 12, Comment = "clamps" };
            PepsGroup noGroup = new PepsGroup { Name = "G2" };
            PepsInstance instance = new PepsInstance { Name = "I1", Segno = 3 };
            PepsInstance noInstance = new PepsInstance { Name = "I2" };
            PepsPoint point = new PepsPoint { X = 1.5, Y = -2, Z = 10.25 };
            // SetName builds Name from X, Y and Z in a culture-independent form, here "X1.5 Y-2
            // Z10.25".
            point.SetName();
            Console.WriteLine("5. " + group.GetDescription() + " | " + noGroup.GetDescription() + " | " + instance.GetDescription()
                + " | " + noInstance.GetDescription() + " | " + point.GetDescription() + " | name " + point.Name);
        }
    }
}
