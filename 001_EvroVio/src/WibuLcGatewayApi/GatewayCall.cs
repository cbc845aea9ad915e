/*
 * Client of the licence gateway. Each public call names an endpoint and builds an anonymous
 * request object, which Post serializes to JSON together with Comment. Post posts it to the
 * gateway URL joined with that name, reads the answer body and maps the outcome to a
 * JsonReturnType. The returned answer object is never null: Post creates a fresh one first and
 * replaces it only with a successfully parsed answer. Failure paths put a text into the answer's
 * return message.
 */
using System;
using System.IO;
using System.Net;
using System.Text;
using Newtonsoft.Json;
using NLog;

namespace WibuLcGatewayApi
{
    /// <summary>
    /// HTTP client of the License Central gateway. Each call posts its request as a JSON object to
    /// gatewayUrl/name and reads the JSON answer into the class it hands back, which is never null
    /// and always has a return message.
    /// </summary>
    public class GatewayCall
    {
        static Logger _logger = LogManager.GetCurrentClassLogger();

        /// <summary>
        /// May end with a slash or not; Post trims it before appending the endpoint name.
        /// </summary>
        private readonly string _gatewayUrl;

        public GatewayCall(string gatewayUrl)
        {
            _gatewayUrl = gatewayUrl;
        }

        /// <summary>
        /// Sent with every request.
        /// </summary>
        public string Comment { get; set; } = "";

        public JsonReturnType GetTicketInformation(string ticket, out JsonTicketInformation ticketInformation)
        {
            return Post("ticketinformation", new { ticket, comment = Comment }, out ticketInformation);
        }

        public JsonReturnType GetLicenseInformationFile(uint firmcode, string cmactid, out JsonUpdate update)
        {
            return Post("licenseinformationfile", new { firmcode, cmactid, comment = Comment }, out update);
        }

        public JsonReturnType DoActivation(string ticket, uint firmcode, string context, string licenseIds, string cmactid, string serial, out JsonUpdate update)
        {
            // The JSON names are those of the anonymous object: licenseIds is sent as "licenseids"
            // and serial, a "mask-serial" text such as 3-3500001, as "cmserial".
            return Post("activation", new { ticket, firmcode, context, licenseids = licenseIds, cmactid, cmserial = serial, comment = Comment }, out update);
        }

        public JsonReturnType DoDeactivation(string ticket, uint firmcode, string context, string licenseIds, string cmactid, string serial, out JsonUpdate update)
        {
            return Post("deactivation", new { ticket, firmcode, context, licenseids = licenseIds, cmactid, cmserial = serial, comment = Comment }, out update);
        }

        public JsonReturnType DoAutoUpdate(uint firmcode, string serial, string context, string cmactid, out JsonUpdate update)
        {
            return Post("autoupdate", new { firmcode, cmserial = serial, context, cmactid, comment = Comment }, out update);
        }

        public JsonReturnType DoLicenseUpdateAgain(string ticket, string serial, out JsonUpdate update)
        {
            return Post("updateagain", new { ticket, cmserial = serial, comment = Comment }, out update);
        }

        public JsonReturnType ConfirmLicenseUpdate(string receipt, string ticket, string serial, out JsonConfirmation confirmation)
        {
            return Post("confirmation", new { receipt, ticket, cmserial = serial, comment = Comment }, out confirmation);
        }

        /// <summary>
        /// An answer with an error text is a ClientError, HTTP 5xx a ServerError, an answer that is
        /// no JSON of T a ServerFormatError; no server at the address is ServerNotFound and a
        /// timeout TemporarilyUnreachable.
        /// </summary>
        private JsonReturnType Post<T>(string name, object request, out T answer) where T : JsonResponse, new()
        {
            // Created before anything can fail, so every return path leaves the caller an answer.
            answer = new T();
            HttpStatusCode status;
            string body;
            try
            {
                HttpWebRequest web = (HttpWebRequest)WebRequest.Create(_gatewayUrl.TrimEnd('/') + "/" + name);
                web.Method = "POST";
                web.ContentType = "application/json";
                byte[] data = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(request));
                using (Stream stream = web.GetRequestStream())
                {
                    stream.Write(data, 0, data.Length);
                }
                using (HttpWebResponse response = (HttpWebResponse)web.GetResponse())
                {
                    status = response.StatusCode;
                    body = ReadBody(response);
                }
            }
            catch (WebException e) when (e.Response is HttpWebResponse)
            {
                using (HttpWebResponse response = (HttpWebResponse)e.Response)
                {
                    status = response.StatusCode;
                    body = ReadBody(response);
                }
            }
            catch (WebException e)
            {
                _logger.Debug(string.Format("   Gateway {0}: {1} ({2})", name, e.Message, e.Status));
                answer.returnmessage.errortext = e.Message;
                switch (e.Status)
                {
                    case WebExceptionStatus.ConnectFailure:
                    case WebExceptionStatus.NameResolutionFailure:
                        return JsonReturnType.ServerNotFound;
                    case WebExceptionStatus.Timeout:
                        return JsonReturnType.TemporarilyUnreachable;
                    default:
                        return JsonReturnType.UnknownError;
                }
            }
            catch (Exception e)
            {
                _logger.Debug(string.Format("   Gateway {0}: {1}", name, e.Message));
                answer.returnmessage.errortext = e.Message;
                return JsonReturnType.UnknownError;
            }

            _logger.Debug(string.Format("   Gateway {0}: HTTP {1}", name, (int)status));
            // A 5xx body is kept as raw error text and not parsed as JSON.
            if ((int)status >= 500)
            {
                answer.returnmessage.errortext = body;
                return JsonReturnType.ServerError;
            }
            T read;
            try
            {
                // Json.NET returns null for an empty body, which is caught as a format error
                // below.
                read = JsonConvert.DeserializeObject<T>(body);
            }
            catch (JsonException e)
            {
                answer.returnmessage.errortext = e.Message;
                return JsonReturnType.ServerFormatError;
            }
            // The answer stays the fresh object from the start, with no error text.
            if (read == null)
            {
                return JsonReturnType.ServerFormatError;
            }
            answer = read;
            // A JSON answer without a return message gets an empty one, so callers can read the
            // error text without a null check.
            if (answer.returnmessage == null)
            {
                answer.returnmessage = new JsonReturnMessage();
            }
            // The error text is checked before the status, so any answer carrying one is a
            // ClientError, even with status 200.
            if (!string.IsNullOrEmpty(answer.returnmessage.errortext))
            {
                return JsonReturnType.ClientError;
            }
            // Without an error text, a status of 300 to 499 gives UnknownError.
            return ((int)status < 300) ? JsonReturnType.Ok : JsonReturnType.UnknownError;
        }

        private static string ReadBody(HttpWebResponse response)
        {
            // The body is always read as UTF-8, whatever charset the response declares.
            using (StreamReader reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
            {
                return reader.ReadToEnd();
            }
        }
    }
}
