/*
 * Describes a file's application, type and size in bytes, plus who uploaded it, from which IP, and
 * to which server and instance.
 */
using System;
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.Core.Dto
{
    public class FileMetaDataDto
    {
        public Guid FileId { get; set; }

        public Application Application { get; set; }

        public FileTypeDto FileType { get; set; }

        public int SizeBytes { get; set; }

        public string UploadedByUser { get; set; }

        public string UploadedByIP { get; set; }

        public string Server { get; set; }

        public string Instance { get; set; }
    }
}
