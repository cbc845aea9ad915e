/*
 * Holds a shared constant: the host text that ComboboxItem compares with a server's IP address.
 */
namespace EvroVio.Data
{
    static class  Definitions
    {
        public const string Localhost = "localhost";
    }
}
