/*
 * Looks up a client secret by application id and lists API keys, each paired with an integer.
 */
using System.Collections.Generic;

namespace LanvalorStorage.Core.Interface
{
    public interface IAPISecurityService
    {
        string GetClientSecret(int applicationId);
        List<KeyValuePair<string, int>> GetAPIKeys();
    }
}
