/*
 * Reads and writes keys of the engine parameter section held in dict, turning absent keys into
 * null or false and storing bools as the ints 1 and 0.
 */
using System;

namespace MillingParamsDotNet
{
    /// <summary>
    /// The key access of the parameter section: each call goes to the engine's section.
    /// </summary>
    public partial class ExpertParameter
    {
        public unsafe bool ExistsKey(string key)
        {
            bool tRes = PepsApi.ExpertParameterSectionMethods.ExistsKey(dict, key);
            // Keeps this wrapper reachable until the engine call on dict has returned, so the
            // garbage collector cannot reclaim it mid-call.
            GC.KeepAlive(this);
            return tRes;
        }

        public unsafe void SetString(string key, string value)
        {
            PepsApi.ExpertParameterSectionMethods.SetString(dict, key, value);
            GC.KeepAlive(this);
        }

        public unsafe void SetInt(string key, int value)
        {
            PepsApi.ExpertParameterSectionMethods.SetInt(dict, key, value);
            GC.KeepAlive(this);
        }

        public unsafe double? GetDouble(string key)
        {
            double? tRes = null;
            // Because ExistsKey is checked first, the engine is never asked for the double of a
            // missing key, and the caller gets null instead.
            if (ExistsKey(key))
            {
                tRes = PepsApi.ExpertParameterSectionMethods.GetDouble(dict, key);
            }
            GC.KeepAlive(this);
            return tRes;
        }

        public unsafe void SetDouble(string key, double? value)
        {
            if (value.HasValue)
            {
                PepsApi.ExpertParameterSectionMethods.SetDouble(dict, key, value.Value);
            }
            else
            {
                // A null value removes the key, so a later GetDouble returns null again.
                PepsApi.ExpertParameterSectionMethods.RemoveKey(dict, key);
            }
            GC.KeepAlive(this);
        }

        public unsafe bool GetBool(string key)
        {
            // Any nonzero int reads as true; an absent key reads as false without GetInt being
            // called.
            bool tRes = ExistsKey(key) && PepsApi.ExpertParameterSectionMethods.GetInt(dict, key) != 0;
            GC.KeepAlive(this);
            return tRes;
        }

        public unsafe void SetBool(string key, bool value)
        {
            PepsApi.ExpertParameterSectionMethods.SetInt(dict, key, value ? 1 : 0);
            GC.KeepAlive(this);
        }
    }
}
