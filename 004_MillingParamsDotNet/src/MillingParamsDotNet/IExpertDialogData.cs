namespace MillingParamsDotNet
{
    /// <summary>
    /// The parameter set an expert dialog reads and writes: the keys of an engine parameter section.
    /// The milling dialogs' view models use it under the name Parameter.
    /// </summary>
    public interface IExpertDialogData
    {
        bool ExistsKey(string key);
        void SetString(string key, string value);
        void SetInt(string key, int value);
        /// <summary>null when the key is missing.</summary>
        double? GetDouble(string key);
        /// <summary>null removes the key.</summary>
        void SetDouble(string key, double? value);
        bool GetBool(string key);
        void SetBool(string key, bool value);
    }
}
