/*
 * Concrete storage account: a name, a primary or backup role, and the cloud API key.
 */
using LanvalorStorage.Core.Enum;
using LanvalorStorage.Core.Interface;

namespace LanvalorStorage.Core.Dto
{
   public class StorageAccountDto : IStorageAccount
    {
        public string Name { get; set; }

        public StorageType StorageType { get; set; }
        
        public string CloudAPIKey { get; set; }

        public StorageAccountDto()
        {

        }

        /// <summary>
        /// The primaryCloudAPIKey argument fills CloudAPIKey whatever storageType is passed, Backup
        /// included.
        /// </summary>
        public StorageAccountDto(string name, StorageType storageType, string primaryCloudAPIKey)
        {
            Name = name;
            StorageType = storageType;
            CloudAPIKey = primaryCloudAPIKey;
        }
    }
}
