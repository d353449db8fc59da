/*
 * Retry strategies: exponential, linear or none. The value 0 names no member.
 */
namespace LanvalorStorage.Core.Enum
{
    public enum RetryType
    {
        Exponential = 1,
        Linear = 2,
        None = 3
    }
}
