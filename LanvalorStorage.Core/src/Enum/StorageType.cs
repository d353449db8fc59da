namespace LanvalorStorage.Core.Enum
{
    /// <summary>
    /// Represents the cloud storage
    /// </summary>
    public enum StorageType
    {
        /// <summary>
        /// Numbered from 1; zero is not a defined value.
        /// </summary>
        Primary = 1,
        Backup = 2
    }
}
