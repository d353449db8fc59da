/*
 * Supplies the API version segment placed in every storage API request path.
 */
using System.Configuration;

namespace LanvalorStorage.ClientLibrary
{
    public class ConfigReader
    {
        public object ConfigurationManager { get; private set; }

        public string GetAPIVersion()
        {
            return "v1";
        }
    }
}
