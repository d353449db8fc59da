/*
 * Storage account shape: a name, a primary or backup type, and the cloud API key.
 */
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.Core.Interface
{
    public interface IStorageAccount
    {
        string Name { get; set; }
        StorageType StorageType { get; set; }
        string CloudAPIKey { get; set; }

    }
}
