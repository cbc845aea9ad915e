// Stand-in for cmu32.exe, CodeMeter's command-line tool: keeps the server search list in a text
// file (appSetting "serverSearchList", one server a line) and answers
//   --show-serversearchlist   a heading line, then one server a line (lines end with CRLF)
//   --clear-serversearchlist  empties the list
//   --add-server NAME         appends NAME (quotes are removed by the argument parsing)
using System;
using System.Configuration;
using System.IO;
using System.Linq;

namespace Cmu32
{
    static class Program
    {
        static int Main(string[] args)
        {
            string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings["serverSearchList"]);
            string[] servers = File.Exists(file) ? File.ReadAllLines(file).Where(s => s.Trim() != "").ToArray() : new string[0];
            switch (args.Length > 0 ? args[0] : "")
            {
                case "--show-serversearchlist":
                    Console.Write("Server search list:\r\n" + string.Concat(servers.Select(s => s + "\r\n")));
                    return 0;
                case "--clear-serversearchlist":
                    File.WriteAllText(file, "");
                    return 0;
                case "--add-server" when args.Length > 1:
                    File.AppendAllText(file, string.Join(" ", args.Skip(1)) + Environment.NewLine);
                    return 0;
            }
            Console.Error.WriteLine("usage: cmu32 --show-serversearchlist | --clear-serversearchlist | --add-server NAME");
            return 1;
        }
    }
}
