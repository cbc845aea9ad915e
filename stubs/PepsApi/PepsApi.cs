// Stand-in for the CAD/CAM engine's native API PepsApi, which cannot be had here: a plain in-memory
// engine with only the members MillingParamsDotNet calls. Its objects are native memory blocks
// (Marshal.AllocHGlobal) whose state lives in a table keyed by address. Parameter sections (keys
// per operation type), standard-bin defaults, operation declarations and the tool list come from
// a data file named by the appSetting "PepsApiData" (default: PepsApiData.txt beside this assembly).
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;

namespace PepsApi
{
    public enum MillDrillOperationType { OTDRILL = 0, OT2DCONTOUR = 1, OT2DPOCKET = 2, OT2DHIGHSPEEDROUGH = 3 }

    public enum MachType { MILL = 0, TURNMILL = 1, MILLTURN = 2 }

    public enum SectionType { TOOL_SECTION = 0 }

    public struct ExpertParameterSection { }
    public struct MillDrillOperationDecl { }
    public struct GeolibWrapper { }
    public struct ToolList { }
    public struct ToolSection { }
    public struct OperationBase { }

    /// <summary>The engine's memory: objects, their state, and the free behind operator delete.</summary>
    public static unsafe class Memory
    {
        private static readonly Dictionary<IntPtr, object> states = new Dictionary<IntPtr, object>();

        internal static T* New<T>(object state) where T : unmanaged
        {
            IntPtr p = Marshal.AllocHGlobal(sizeof(T));
            states[p] = state;
            return (T*)p;
        }

        internal static S State<S>(void* p) { return (S)states[(IntPtr)p]; }

        /// <summary>The teardown of an object: its state is gone, its memory stays until Free.</summary>
        internal static void Destroy(void* p) { states.Remove((IntPtr)p); }

        public static void Free(void* p) { Marshal.FreeHGlobal((IntPtr)p); }

        internal static sbyte* NewString(string s) { return (sbyte*)Marshal.StringToHGlobalAnsi(s); }
    }

    /// <summary>The data file: "[name]" starts a block, "key=value" lines fill it, "#" comments.</summary>
    internal static class EngineData
    {
        internal static readonly List<KeyValuePair<string, Dictionary<string, string>>> Blocks = Load();

        private static List<KeyValuePair<string, Dictionary<string, string>>> Load()
        {
            string file = ConfigurationManager.AppSettings["PepsApiData"] ?? "PepsApiData.txt";
            file = Path.Combine(Path.GetDirectoryName(typeof(EngineData).Assembly.Location), file);
            var blocks = new List<KeyValuePair<string, Dictionary<string, string>>>();
            foreach (string raw in File.ReadAllLines(file))
            {
                string line = raw.Trim();
                if (line.StartsWith("["))
                    blocks.Add(new KeyValuePair<string, Dictionary<string, string>>(line.Trim('[', ']'), new Dictionary<string, string>()));
                else if (line.Length > 0 && !line.StartsWith("#"))
                    blocks[blocks.Count - 1].Value[line.Substring(0, line.IndexOf('=')).Trim()] = line.Substring(line.IndexOf('=') + 1).Trim();
            }
            return blocks;
        }

        internal static Dictionary<string, string> Block(string name)
        {
            foreach (var b in Blocks)
                if (b.Key == name) return b.Value;
            return new Dictionary<string, string>();
        }

        internal static double Number(string text) { return double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture); }
    }

    public static unsafe class ExpertParameterSectionMethods
    {
        /// <summary>A new section holding the keys (with their values) of the operation type's block.</summary>
        public static ExpertParameterSection* CreateExpertParameterSection(MillDrillOperationType type)
        {
            return Memory.New<ExpertParameterSection>(new Dictionary<string, string>(EngineData.Block("section " + type)));
        }

        public static void DFExpertParameterSection(ExpertParameterSection* s) { Memory.Destroy(s); }

        private static Dictionary<string, string> Keys(ExpertParameterSection* s) { return Memory.State<Dictionary<string, string>>(s); }

        public static bool ExistsKey(ExpertParameterSection* s, string key) { return Keys(s).ContainsKey(key); }
        public static void SetString(ExpertParameterSection* s, string key, string value) { Keys(s)[key] = value; }
        public static void RemoveKey(ExpertParameterSection* s, string key) { Keys(s).Remove(key); }
        /// <summary>Values are text; numbers are read and written with a decimal point.</summary>
        public static double GetDouble(ExpertParameterSection* s, string key) { return EngineData.Number(Keys(s)[key]); }
        public static void SetDouble(ExpertParameterSection* s, string key, double value) { Keys(s)[key] = value.ToString("R", CultureInfo.InvariantCulture); }
        public static int GetInt(ExpertParameterSection* s, string key) { return (int)EngineData.Number(Keys(s)[key]); }
        public static void SetInt(ExpertParameterSection* s, string key, int value) { Keys(s)[key] = value.ToString(CultureInfo.InvariantCulture); }
    }

    public static unsafe class MillDrillOperationDeclMethods
    {
        private class Decl
        {
            public int VdmName, Number, Mode;
            public MillDrillOperationType Type;
            public sbyte* Description;
        }

        /// <summary>A declaration of the operation the data file's block "operation VDMNAME" describes.</summary>
        public static MillDrillOperationDecl* CreateMillDrillOperationDecl(int vdmName, int number, int mode)
        {
            var block = EngineData.Block("operation " + vdmName);
            string text, type;
            block.TryGetValue("description", out text);
            block.TryGetValue("type", out type);
            return Memory.New<MillDrillOperationDecl>(new Decl
            {
                VdmName = vdmName, Number = number, Mode = mode, Description = Memory.NewString(text ?? ""),
                Type = type == null ? default(MillDrillOperationType) : (MillDrillOperationType)Enum.Parse(typeof(MillDrillOperationType), type)
            });
        }

        public static void DFMillDrillOperationDecl(MillDrillOperationDecl* d)
        {
            Memory.Free(Memory.State<Decl>(d).Description);
            Memory.Destroy(d);
        }

        public static sbyte* GetDescription(MillDrillOperationDecl* d) { return Memory.State<Decl>(d).Description; }
        public static int GetNumber(MillDrillOperationDecl* d) { return Memory.State<Decl>(d).Number; }
        public static int GetVdmName(MillDrillOperationDecl* d) { return Memory.State<Decl>(d).VdmName; }
        public static int GetMode(MillDrillOperationDecl* d) { return Memory.State<Decl>(d).Mode; }
        public static MillDrillOperationType GetMillDrillOperationType(MillDrillOperationDecl* d) { return Memory.State<Decl>(d).Type; }
    }

    /// <summary>The geometry library's roughing values; all 0 until OpenStandardBin loads the "standard" block.</summary>
    public static unsafe class GeolibWrapperMethods
    {
        public static GeolibWrapper* CreateGeolibWrapper() { return Memory.New<GeolibWrapper>(new Dictionary<string, double>()); }
        public static void DFGeolibWrapper(GeolibWrapper* g) { Memory.Destroy(g); }

        public static void OpenStandardBin(GeolibWrapper* g)
        {
            foreach (var v in EngineData.Block("standard"))
                Values(g)[v.Key] = EngineData.Number(v.Value);
        }

        private static Dictionary<string, double> Values(GeolibWrapper* g) { return Memory.State<Dictionary<string, double>>(g); }
        private static double Get(GeolibWrapper* g, string name) { double v; return Values(g).TryGetValue(name, out v) ? v : 0; }

        public static double GetRampAngle(GeolibWrapper* g) { return Get(g, "RampAngle"); }
        public static void SetRampAngle(GeolibWrapper* g, double v) { Values(g)["RampAngle"] = v; }
        public static double GetRampLengthPercent(GeolibWrapper* g) { return Get(g, "RampLengthPercent"); }
        public static void SetRampLengthPercent(GeolibWrapper* g, double v) { Values(g)["RampLengthPercent"] = v; }
        public static double GetAdaptiveRoughingLinkClearanceHeight(GeolibWrapper* g) { return Get(g, "AdaptiveRoughingLinkClearanceHeight"); }
        public static void SetAdaptiveRoughingLinkClearanceHeight(GeolibWrapper* g, double v) { Values(g)["AdaptiveRoughingLinkClearanceHeight"] = v; }
        public static double GetAdaptiveRoughingLinkLengthThresholdFactor(GeolibWrapper* g) { return Get(g, "AdaptiveRoughingLinkLengthThresholdFactor"); }
        public static void SetAdaptiveRoughingLinkLengthThresholdFactor(GeolibWrapper* g, double v) { Values(g)["AdaptiveRoughingLinkLengthThresholdFactor"] = v; }
        public static double GetDepthStep(GeolibWrapper* g) { return Get(g, "DepthStep"); }
        public static void SetDepthStep(GeolibWrapper* g, double v) { Values(g)["DepthStep"] = v; }
        public static int GetNumberOfSlices4DepthStep(GeolibWrapper* g) { return (int)Get(g, "NumberOfSlices4DepthStep"); }
        public static void SetNumberOfSlices4DepthStep(GeolibWrapper* g, int v) { Values(g)["NumberOfSlices4DepthStep"] = v; }
        public static double GetStartHeight(GeolibWrapper* g) { return Get(g, "StartHeight"); }
        public static void SetStartHeight(GeolibWrapper* g, double v) { Values(g)["StartHeight"] = v; }
        public static double GetEndHeight(GeolibWrapper* g) { return Get(g, "EndHeight"); }
        public static void SetEndHeight(GeolibWrapper* g, double v) { Values(g)["EndHeight"] = v; }
        public static double GetInfeed(GeolibWrapper* g) { return Get(g, "Infeed"); }
        public static void SetInfeed(GeolibWrapper* g, double v) { Values(g)["Infeed"] = v; }
        public static double GetMaxStepoverDistance(GeolibWrapper* g) { return Get(g, "MaxStepoverDistance"); }
        public static void SetMaxStepoverDistance(GeolibWrapper* g, double v) { Values(g)["MaxStepoverDistance"] = v; }
        public static double GetStockRemain(GeolibWrapper* g) { return Get(g, "StockRemain"); }
        public static void SetStockRemain(GeolibWrapper* g, double v) { Values(g)["StockRemain"] = v; }
        public static MachType GetCurMachType(GeolibWrapper* g) { return (MachType)(int)Get(g, "CurMachType"); }
        public static void SetCurMachType(GeolibWrapper* g, MachType v) { Values(g)["CurMachType"] = (int)v; }
    }

    /// <summary>The tools of the data file's "tool" blocks; each tool is an operation whose tool section holds the block's keys.</summary>
    public static unsafe class ToolListMethods
    {
        /// <summary>The stand-in has one tool list, whatever list id is asked for.</summary>
        public static ToolList* CreateToolList(int listId)
        {
            var tools = new List<IntPtr>();
            foreach (var b in EngineData.Blocks)
                if (b.Key == "tool")
                    tools.Add((IntPtr)Memory.New<OperationBase>(new Dictionary<SectionType, IntPtr>
                    {
                        { SectionType.TOOL_SECTION, (IntPtr)Memory.New<ToolSection>(new Dictionary<string, string>(b.Value)) }
                    }));
            return Memory.New<ToolList>(tools);
        }

        public static int GetToolSize(ToolList* l) { return Memory.State<List<IntPtr>>(l).Count; }
        public static OperationBase* GetToolAt(ToolList* l, int index) { return (OperationBase*)Memory.State<List<IntPtr>>(l)[index]; }
    }

    public static unsafe class OperationBaseMethods
    {
        /// <summary>The operation's section of the given type (index -1: its current one; a tool has one), or null.</summary>
        public static void* GetSection(OperationBase* op, SectionType type, int index)
        {
            IntPtr s;
            return Memory.State<Dictionary<SectionType, IntPtr>>(op).TryGetValue(type, out s) ? (void*)s : null;
        }
    }

    public static unsafe class ToolSectionMethods
    {
        /// <summary>The value of a key of the tool's section, or null.</summary>
        public static string GetString(ToolSection* s, string key)
        {
            string v;
            return Memory.State<Dictionary<string, string>>(s).TryGetValue(key, out v) ? v : null;
        }
    }
}
