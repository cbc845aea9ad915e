/*
 * Wraps a container for a combobox, showing the hostname as well when the server is not
 * "localhost".
 */
using EvroVio.Data;

namespace EvroVio.common
{
    public class ComboboxItem
    {
        private CmContainer _cmContainer;

        public CmContainer CmContainer => _cmContainer;
        public ComboboxItem(CmContainer cmContainer)
        {
            _cmContainer = cmContainer;
        }

        public override string ToString()
        {
            // Compares the server's IP address text with the shared "localhost" constant. For a
            // remote server the text becomes the container followed by its hostname in
            // parentheses.
            if (_cmContainer.Server.IpAddress != Definitions.Localhost)
            {
                return string.Format("{0}  ( {1} )", _cmContainer, _cmContainer.Server.Hostname);
            }
            return string.Format("{0}", _cmContainer);
        }
    }
}
