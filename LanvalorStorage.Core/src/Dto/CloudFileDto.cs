/*
 * Carries one stored file's identity, URLs, metadata, properties, content and retry record.
 * ToFileDto flattens it into the FileDto shape, where the content travels as a Base64 string.
 */
using System;
using LanvalorStorage.Core.Enum;
using LanvalorStorage.Core.Interface;

namespace LanvalorStorage.Core.Dto
{
    public class CloudFileDto
    {

        public Guid FileId { get; set; }

        public Guid CloudStorageId { get; set; }

        public string FileName { get; set; }

        public string PrimaryURL { get; set; }

        public string BackupURL { get; set; }

        public Application Application { get; set; }

        public FileMetaDataDto MetaData { get; set; }

        public FilePropertiesDto Properties { get; set; }
        
        public IFileContent FileContent { get; set; }

        /// <summary>
        /// This is the DB state of the file, NOT the status of the operation in the current retry attempt
        /// </summary>
        public FileStatus Status { get; set; } = FileStatus.New;
        
        public FileUploadRetryDto FileUploadRetryDto { get; set; }

        public string SharedAccessSignature { get; set; }

        /// <summary>
        /// Returns null for null input. Otherwise it copies the id and name, and a missing MetaData
        /// or FileType gives a null extension and a size of 0.
        /// </summary>
        public static FileDto ToFileDto(CloudFileDto cloudFileDto)
        {
            if (cloudFileDto == null)
            {
                return null;
            }

            // Base64Data casts FileContent.Data to a byte array, as FileByteContentDto stores it.
            // A Stream or URL object in Data makes the cast throw InvalidCastException, and a null
            // FileContent gives an empty string.
            return new FileDto
            {
                FileId = cloudFileDto.FileId,
                Base64Data = cloudFileDto.FileContent == null ? string.Empty : Convert.ToBase64String((byte[])cloudFileDto.FileContent.Data),
                FileExtension = cloudFileDto.MetaData?.FileType?.FileExtension,
                FileName = cloudFileDto.FileName,
                SizeBytes = cloudFileDto.MetaData?.SizeBytes ?? 0
            };
        }
    }
}
