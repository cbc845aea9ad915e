using System;
using System.Windows.Forms;
using NLog;

namespace EvroVio
{
    static class Program
    {
        static Logger _logger = NLog.LogManager.GetCurrentClassLogger();

        /// <summary>
        /// Der Haupteinstiegspunkt für die Anwendung.
        /// </summary>
        [STAThread]
        static void Main()
        {
            // Any exception escaping the message loop is only logged at debug level, and Main then
            // returns without showing an error.
            try
            {
                // Visual styles and the text rendering default must be set before the first form
                // is created.
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                Application.Run(new Main_Form());
            }
            catch (Exception exception)
            {
                _logger.Debug("MainException: " + exception.Message + "\n" + exception.StackTrace);
            }
        }
    }
}
