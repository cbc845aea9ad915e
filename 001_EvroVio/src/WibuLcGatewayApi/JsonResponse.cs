namespace WibuLcGatewayApi
{
    /// <summary>
    /// Outcome of a gateway request as the gateway words it. returncode 403046422 means the ticket
    /// is not the one of the container.
    /// </summary>
    public class JsonReturnMessage
    {
        public long returncode;
        public string errortext = "";
        public long internalerrorcode;
    }

    /// <summary>
    /// Every gateway answer carries a return message; GatewayCall never hands back null for it.
    /// </summary>
    public abstract class JsonResponse
    {
        public JsonReturnMessage returnmessage = new JsonReturnMessage();
    }

    /// <summary>
    /// Answer to a licence transaction: result.content is the licence information file or the
    /// remote update for the container.
    /// </summary>
    public class JsonUpdate : JsonResponse
    {
        public JsonUpdateResult result = new JsonUpdateResult();
    }

    public class JsonUpdateResult
    {
        public string content = "";
    }

    /// <summary>
    /// Answer to a confirmation (receipt) of a licence update.
    /// </summary>
    public class JsonConfirmation : JsonResponse
    {
        public string result = "";
    }
}
