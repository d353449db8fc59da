/*
 * Content wrapper whose Data holds whatever the caller assigns. It always reports AzureUrl as its
 * delivery format.
 */
using LanvalorStorage.Core.Enum;
using LanvalorStorage.Core.Interface;

namespace LanvalorStorage.Core.Dto
{
    public class AzureUrlFileContentDto : IFileContent
    {
        public object Data { get; set; }
        public FileDeliveryFormat DeliveryFormat => FileDeliveryFormat.AzureUrl;
    }
}
