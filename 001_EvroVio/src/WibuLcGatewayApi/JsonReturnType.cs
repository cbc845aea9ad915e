/*
 * Enumerates the result categories for gateway calls: Ok is 0 and the error kinds run from 1 to 6.
 */
using EvroVio.Data;
using CodeMeter;
using NLog;
using System.Security.Cryptography;

namespace WibuLcGatewayApi
{
    public enum JsonReturnType
    {
        Ok = 0,
        ClientError = 1,
        TemporarilyUnreachable = 2,
        ServerError = 3,
        ServerNotFound = 4,
        ServerFormatError = 5,
        UnknownError = 6
    };
}
