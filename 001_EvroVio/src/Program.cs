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
                // Mono runs no timer while the form handed to Run is held invisible, so the splash
                // would never close: the loop runs without a main form and ends when it closes.
                Main_Form mainForm = new Main_Form();
                mainForm.FormClosed += (sender, e) => Application.ExitThread();
                Application.Run();
            }
            catch (Exception exception)
            {
                _logger.Debug("MainException: " + exception.Message + "\n" + exception.StackTrace);
            }
        }
    }
}
