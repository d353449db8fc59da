/*
 * Wraps a Stream as file content with the Stream delivery format. It keeps only the reference and
 * does not read or dispose the stream.
 */
using LanvalorStorage.Core.Enum;
using LanvalorStorage.Core.Interface;
using System.IO;

namespace LanvalorStorage.Core.Dto
{
    public class FileStreamContentDto : IFileContent
    {
        public object Data { get; set; }
        public FileDeliveryFormat DeliveryFormat => FileDeliveryFormat.Stream;

        public FileStreamContentDto(Stream fileStream)
        {
            Data = fileStream;
        }
    }
}
