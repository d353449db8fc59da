/*
 * Wraps a byte array as file content that reports Bytes as its delivery format. The array is
 * stored by reference, not copied.
 */
using LanvalorStorage.Core.Enum;
using LanvalorStorage.Core.Interface;

namespace LanvalorStorage.Core.Dto
{
    public class FileByteContentDto : IFileContent
    {
        public object Data { get; set; }

        public FileDeliveryFormat DeliveryFormat => FileDeliveryFormat.Bytes;

        public FileByteContentDto(byte[] fileBtyes)
        {
            Data = fileBtyes;
        }
    }
}
