using System;

namespace MillingParamsDotNet
{
    /// <summary>A tool of the engine's tool list, over the tool's section.</summary>
    public class ToolVars
    {
        private unsafe PepsApi.ToolSection* section;

        public unsafe ToolVars(PepsApi.ToolSection* section)
        {
            this.section = section;
        }

        /// <summary>The tool's name.</summary>
        public override unsafe string ToString()
        {
            string tRes = PepsApi.ToolSectionMethods.GetString(section, "name");
            GC.KeepAlive(this);
            return tRes;
        }
    }
}
