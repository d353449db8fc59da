namespace LanvalorStorage.Core.Enum
{
    /// <summary>
    /// Determines the format returned from the DownloadFile method.
    /// </summary>
    public enum FileDeliveryFormat
    {
        Stream = 0,
        Bytes = 1,
        AzureUrl = 2
    }
}
