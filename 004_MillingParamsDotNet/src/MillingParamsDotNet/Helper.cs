using System;
using System.Runtime.InteropServices;

namespace MillingParamsDotNet
{
    public static class Helper
    {
        /// <summary>An engine string (a native ANSI C string) as a managed string.</summary>
        public static unsafe string toString(sbyte* s)
        {
            return Marshal.PtrToStringAnsi((IntPtr)s);
        }
    }
}
