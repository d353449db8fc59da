/*
 * Selects which operation's policy IConfigReaderService.GetRetryPolicy returns.
 */
namespace LanvalorStorage.Core.Enum
{
    public enum RetryPolicyConsumer
    {
        CloudUpload = 1,
        CloudDownload = 2,
        LocalUpload = 3,
    }
}
