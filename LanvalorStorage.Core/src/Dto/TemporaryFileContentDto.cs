/*
 * Immutable holder of a file's temporary bytes and properties, keyed by file id.
 */
using System;

namespace LanvalorStorage.Core.Dto
{
    public class TemporaryFileContentDto
    {
        public readonly Guid FileId;
        public readonly byte[] Content;
        public readonly FilePropertiesDto Properties;
                
        public TemporaryFileContentDto(Guid fileId, byte[] content, FilePropertiesDto properties)
        {
            // A null or zero-length array is rejected, and both cases throw ArgumentNullException.
            if (content == null || content.Length == 0)
            {
                throw new ArgumentNullException(nameof(content));
            }

            FileId = fileId;
            Content = content;
            Properties = properties;
        }
    }
}
