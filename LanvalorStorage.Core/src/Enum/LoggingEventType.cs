/*
 * Log severities from Debug 0 to Fatal 4, so numeric comparison ranks severity.
 */
namespace LanvalorStorage.Core.Enum
{
    public enum LoggingEventType
    {
        Debug=0,
        Information=1,
        Warning=2,
        Error=3,
        Fatal=4
    }
}
