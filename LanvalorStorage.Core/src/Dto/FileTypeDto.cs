/*
 * Pairs a numeric file type id with its extension. The parameterless constructor leaves the id at
 * 0 and the extension null.
 */
namespace LanvalorStorage.Core.Dto
{
    public class FileTypeDto
    {
        public FileTypeDto()
        {         
        }

        public FileTypeDto(int id, string extension)
        {
            FileTypeId = id;
            FileExtension = extension;
        }

        public int FileTypeId { get; set; }
        public string FileExtension { get; set; }
    }
}
