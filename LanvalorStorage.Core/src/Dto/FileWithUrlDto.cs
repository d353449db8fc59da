/*
 * A FileDto that also carries an Azure URL for the file.
 */
namespace LanvalorStorage.Core.Dto
{
    public class FileWithUrlDto : FileDto
    {
        public string AzureUrl { get; set; }

        public FileWithUrlDto()
        {

        }

        /// <summary>
        /// Copies every FileDto field, then sets the URL. A null fileDto throws
        /// NullReferenceException.
        /// </summary>
        public FileWithUrlDto(FileDto fileDto, string azureUrl)
        {
            FileId = fileDto.FileId;
            FileName = fileDto.FileName;
            FileExtension = fileDto.FileExtension;
            Base64Data = fileDto.Base64Data;
            SizeBytes = fileDto.SizeBytes;
            AzureUrl = azureUrl;
        }
    }
}
