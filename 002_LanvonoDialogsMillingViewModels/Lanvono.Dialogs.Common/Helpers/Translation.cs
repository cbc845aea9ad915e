/*
 * Loads the translation file once, in the private constructor of the single static instance, into
 * a key-to-text table that GetTranslation reads; a missing file leaves the table empty, so every
 * lookup returns its default.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace Lanvono.Dialogs.Common.Helpers
{
    /// <summary>
    /// The dialogs' translation table: "KEY=text" lines of Translation.txt beside this assembly.
    /// </summary>
    public class Translation
    {
        private static readonly Translation instance = new Translation();
        private readonly Dictionary<string, string> texts = new Dictionary<string, string>();

        public static Translation Instance
        {
            get { return instance; }
        }

        private Translation()
        {
            string file = Path.Combine(Path.GetDirectoryName(typeof(Translation).Assembly.Location), "Translation.txt");
            if (File.Exists(file))
            {
                foreach (string line in File.ReadAllLines(file))
                {
                    int i = line.IndexOf('=');
                    // Skips lines with no '=', with '=' first (an empty key), and comment lines;
                    // splitting at the first '=' lets the text hold more, so "OK = Save = close"
                    // gives key "OK" and text "Save = close", and a repeated key keeps its last
                    // text.
                    if (i > 0 && !line.StartsWith("#"))
                    {
                        texts[line.Substring(0, i).Trim()] = line.Substring(i + 1).Trim();
                    }
                }
            }
        }

        /// <summary>The text of the key, or defaultText when the table lacks it.</summary>
        public string GetTranslation(string key, string defaultText)
        {
            string text;
            return texts.TryGetValue(key, out text) ? text : defaultText;
        }
    }
}
