// Stand-in for the License Central gateway, the licence portal's HTTP/JSON web service. It serves
// on 127.0.0.1 only, at the port of the appSetting "port" (or the first argument), and answers
// ticket information from the JSON file of the appSetting "ticketData", read anew for each
// request. That file maps each ticket number to its result:
//   { "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE": { "cmcontainertypes": [ { "id", "firmcode", "cmactid", "name" } ],
//       "tickets": [ { "ticket", "tempblocked", "licenses": [ { "id", "itemid", "name", "cmcontainer", "actionmask" } ] } ],
//       "cmcontainers": [ { "cmserial", "firmcode" } ] } }
// An unknown ticket gets a client error with its text. Being a licence server's stand-in, it
// refuses every licence transaction (licence information file, activation, deactivation,
// auto-update, update again, confirmation) with a client error saying so.
using System;
using System.Configuration;
using System.IO;
using System.Net;
using System.Text;
using Newtonsoft.Json.Linq;

namespace LicenseCentralGateway
{
    static class Program
    {
        static readonly string[] Transactions = { "licenseinformationfile", "activation", "deactivation", "autoupdate", "updateagain", "confirmation" };

        static void Main(string[] args)
        {
            string port = args.Length > 0 ? args[0] : ConfigurationManager.AppSettings["port"];
            string dataFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings["ticketData"]);
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("License Central gateway stand-in on http://127.0.0.1:" + port + "/, tickets from " + dataFile);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                try
                {
                    Answer(context, dataFile);
                }
                catch (Exception e)
                {
                    Reply(context, 500, 500, e.Message, null);
                }
            }
        }

        static void Answer(HttpListenerContext context, string dataFile)
        {
            string name = context.Request.Url.AbsolutePath.Trim('/');
            JObject request;
            using (StreamReader reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
            {
                request = JObject.Parse(reader.ReadToEnd());
            }
            Console.WriteLine(name + " " + request.ToString(Newtonsoft.Json.Formatting.None));
            if (name == "ticketinformation")
            {
                string ticket = (string)request["ticket"] ?? "";
                JToken result = JObject.Parse(File.ReadAllText(dataFile))[ticket];
                if (result == null)
                    Reply(context, 404, 404, "The ticket " + ticket + " is unknown.", null);
                else
                    Reply(context, 200, 0, "", result);
            }
            else if (Array.IndexOf(Transactions, name) >= 0)
            {
                Reply(context, 403, 403, "This License Central stand-in refuses every licence transaction (" + name + ").", null);
            }
            else
            {
                Reply(context, 404, 404, "Unknown request: " + name, null);
            }
        }

        static void Reply(HttpListenerContext context, int status, int returncode, string errortext, JToken result)
        {
            JObject answer = new JObject
            {
                ["returnmessage"] = new JObject { ["returncode"] = returncode, ["errortext"] = errortext, ["internalerrorcode"] = 0 }
            };
            if (result != null)
                answer["result"] = result;
            byte[] data = Encoding.UTF8.GetBytes(answer.ToString(Newtonsoft.Json.Formatting.None));
            context.Response.StatusCode = status;
            context.Response.ContentType = "application/json";
            context.Response.ContentLength64 = data.Length;
            context.Response.OutputStream.Write(data, 0, data.Length);
            context.Response.Close();
        }
    }
}
