/*
 * Holds a CodeMeter container's mask and serial number together with the server it was found on.
 * It is built either from the two numbers or from a "mask-serial" string. ToString writes that
 * same "mask-serial" form, so a parsed value round-trips.
 */
using CodeMeter;
using System;

namespace EvroVio.Data
{
    public class CmContainer
    {
        UInt16 _mask;
        UInt32 _serial;
        CmServer _server;

        public UInt32 Serial { get { return _serial; } }
        public UInt16 Mask { get { return _mask; } }
        public CmServer Server { get { return _server; } }

        public override string ToString()
        {
            return string.Format("{0}-{1}", _mask, _serial);
        }
        public CmContainer(string serialString, CmServer server)
        {
            // A null string throws at Split and lands in this outer catch, giving 0-0. The server
            // is still stored afterwards.
            try
            {
                var chunks = serialString.Split('-');
                // "3-1234567" yields mask 3 and serial 1234567. "3-1-2" has three chunks, and
                // "70000-5" overflows UInt16, so both give 0-0.
                if (2 == chunks.Length)
                {
                    try
                    {
                        this._mask = UInt16.Parse(chunks[0]);
                        this._serial = UInt32.Parse(chunks[1]);
                    }
                    catch (Exception)
                    {
                        this._mask = 0;
                        this._serial = 0;
                    }
                }
                else
                {
                    this._mask = 0;
                    this._serial = 0;
                }
            }
            catch
            {
                this._mask = 0;
                this._serial = 0;
            }

            this._server = server;
        }
        public CmContainer(UInt16 mask, UInt32 serial, CmServer server)
        {
            this._mask = mask;
            this._serial = serial;
            this._server = server;
        }
    }
}
