/*
 * Writes the files Main_Form reads when it starts and then builds the form in the test binaries
 * folder. Those files are the CodeMeter data (copied from the stubs folder or taken from the given
 * text), the two cmu32 files and a server search list. The folder also becomes the current
 * directory. Get and Click then reach the form's private fields and handlers by reflection, and
 * Dispose closes any splash screen before disposing the form.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace EvroVio.Tests
{
    /// <summary>
    /// The main window as Program.Main creates it, over the stand-ins: the CodeMeter data file named
    /// by App.config, and cmu32.exe where the program looks for it under Mono.
    /// </summary>
    public sealed class EvroVioWindow : IDisposable
    {
        /// <summary>
        /// The trailing slash is trimmed and then added back, so Bin ends in exactly one slash and
        /// the paths below can be joined by plain concatenation.
        /// </summary>
        static readonly string Bin = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/') + "/";
        static readonly string Stubs = Path.Combine(Bin, "../../../../../stubs/");
        public readonly Main_Form Form;

        public EvroVioWindow(string cmData = null, bool cmu32 = true, params string[] servers)
        {
            if (cmData == null)
                File.Copy(Stubs + "CodeMeter/CodeMeterData.xml", Bin + "CodeMeterData.xml", true);
            else
                File.WriteAllText(Bin + "CodeMeterData.xml", cmData);
            Environment.CurrentDirectory = Bin;
            Directory.CreateDirectory(Bin + "Codemeter/Runtime/bin");
            foreach (string file in new[] { "cmu32.exe", "cmu32.exe.config" })
            {
                File.Copy(Stubs + "cmu32/bin/Debug/net48/" + file, Bin + "Codemeter/Runtime/bin/" + file, true);
                // The forward-slash copy is made in every case. The backslash name is a separate
                // file wherever backslash is not a path separator, so only that file follows the
                // cmu32 flag.
                if (cmu32)
                    File.Copy(Stubs + "cmu32/bin/Debug/net48/" + file, Bin + @"Codemeter\Runtime\bin\" + file, true);
                else
                    File.Delete(Bin + @"Codemeter\Runtime\bin\" + file);
            }
            File.WriteAllLines(Bin + "ServerSearchList.txt", servers);
            Form = new Main_Form();
        }

        public T Get<T>(string field) => (T)typeof(Main_Form).GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(Form);

        public void Click(string handler) =>
            typeof(Main_Form).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Form, new object[] { null, EventArgs.Empty });

        public void Dispose()
        {
            Get<Form>("_splashScreen")?.Close();
            Form.Dispose();
        }
    }
}
