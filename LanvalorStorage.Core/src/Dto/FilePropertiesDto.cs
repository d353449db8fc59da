/*
 * Holds content headers, an MD5 hash as raw bytes, and a length typed long, unlike the int sizes
 * elsewhere.
 */
namespace LanvalorStorage.Core.Dto
{
    public class FilePropertiesDto
    {
        public string ContentDisposition { get; set; }

        public string ContentEncoding { get; set; }

        public string ContentLanguage { get; set; }
       
        public string ContentType { get; set; }

        public byte[] Md5 { get; set; }
    
        public long Length { get; set; }

    }
}
