namespace DorroVia.POSLink.SecureConfiguration
{
    /// <summary>
    /// Read access to the secure settings store, as the C# parts use it.
    /// </summary>
    public interface IAppSettings
    {
        bool IsValid { get; }
        string LastErrorMessage { get; }
        string GetValue(string section, string key);
        int GetInt32(string section, string key, int defaultValue = 0);
        bool GetBoolValue(string section, string key, bool defaultValue = false);
    }
}
