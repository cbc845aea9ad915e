using System;
using System.Diagnostics;

namespace Lanvono.Peps.PepsSettings
{
    /// <summary>
    /// What the dialogs share: the logger.
    /// </summary>
    public class PepsGlobals
    {
        public static PepsGlobals Instance { get; } = new PepsGlobals();

        public Logger Logger { get; } = new Logger();
    }

    /// <summary>
    /// Writes the dialogs' errors to the trace listeners.
    /// </summary>
    public class Logger
    {
        public void WriteError(string message, Exception ex)
        {
            Trace.TraceError("{0}: {1}", message, ex);
        }
    }
}
