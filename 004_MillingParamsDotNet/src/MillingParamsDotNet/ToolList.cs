/*
 * Builds the tool list once in the constructor: it creates a native tool list, then wraps the tool
 * section of each native tool in a ToolVars, in native order. GetTool returns these stored
 * wrappers by index, whereas GetCount asks the native list for its size on each call.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using PepsApi;

namespace MillingParamsDotNet
{
    public class ToolList : IDisposable
    {
        private unsafe PepsApi.ToolList* list;
        private List<ToolVars> toolvars;

        public unsafe ToolList()
        {
            list = PepsApi.ToolListMethods.CreateToolList(0x6B16);
            toolvars = new List<ToolVars>();
            for (int i = 0; i < PepsApi.ToolListMethods.GetToolSize(list); i++)
            {
                // Each tool is read as an OperationBase, its TOOL_SECTION is fetched with -1 as
                // the last argument, and the result is cast back to ToolSection.
                PepsApi.ToolSection* section = (PepsApi.ToolSection*)OperationBaseMethods.GetSection((PepsApi.OperationBase*)PepsApi.ToolListMethods.GetToolAt(this.list, i), PepsApi.SectionType.TOOL_SECTION, -1);
                toolvars.Add(new ToolVars(section));
            }
            GC.KeepAlive(this);
        }

        private void Dispose_()
        {
        }

        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                Dispose_();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
            GC.KeepAlive(this);
        }

        public ToolVars GetTool(int nr)
        {
            // An index outside 0 to count-1 makes the List throw ArgumentOutOfRangeException.
            ToolVars tVar = toolvars[nr];
            GC.KeepAlive(this);
            return tVar;
        }

        public unsafe int GetCount()
        {
            int tRes = PepsApi.ToolListMethods.GetToolSize(this.list);
            GC.KeepAlive(this);
            return tRes;
        }
    }
}
