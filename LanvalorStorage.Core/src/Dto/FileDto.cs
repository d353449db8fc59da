/*
 * Flat file shape with the content as a Base64 string. CloudFileDto.ToFileDto fills it and
 * FileWithUrlDto extends it.
 */
using System;

namespace LanvalorStorage.Core.Dto
{
   public class FileDto
    {
        public Guid FileId { get; set; }
        public string FileName { get; set; }
        public string FileExtension { get; set; }
        public string Base64Data { get; set; }
        public int SizeBytes { get; set; }
    }
}
