namespace WibuLcGatewayApi
{
    /// <summary>
    /// Answer to a ticket information request. The arrays stay null when the gateway sends none.
    /// </summary>
    public class JsonTicketInformation : JsonResponse
    {
        public JsonTicketResult result = new JsonTicketResult();
    }

    public class JsonTicketResult
    {
        public JsonCmContainerType[] cmcontainertypes;
        public JsonTicket[] tickets;
        public JsonCmContainer[] cmcontainers;
    }

    public class JsonTicket
    {
        public string ticket = "";
        public bool tempblocked;
        public JsonLicense[] licenses;
    }

    /// <summary>
    /// A container that licences of the ticket are activated in, as "mask-serial".
    /// </summary>
    public class JsonCmContainer
    {
        public string cmserial = "";
        public uint firmcode;
    }
}
