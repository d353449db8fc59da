namespace LanvalorStorage.Core.Enum
{
    /// <summary>
    /// This is th DB state of the file, NOT the status of the operation in the current retry attempt
    /// </summary>
    public enum FileStatus
    {
        /// <summary>
        /// Values start at 1, so a default of zero is not a defined status.
        /// </summary>
        New = 1,
        Uploading = 2,
        Uploaded = 3,
        Deleted = 4,
        /// <summary>
        /// Stays in local storage so the upload can be resumed or inspected.
        /// </summary>
        FailedAfterRetries = 5, // A failed file to upload to the Cloud, but is still kept in the temp local file system and payload tables
        SoftDeleted=6, // A Cloud file has been deleted from cloud storage, but still kept in the temp local file system and payload tables
        /// <summary>
        /// Kept apart at 99 so new states can be added below it.
        /// </summary>
        Unknown = 99
    }
}
