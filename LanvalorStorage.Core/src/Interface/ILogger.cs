/*
 * Accepts one LogEntryDto per call, and the implementation decides where it is written.
 */
using LanvalorStorage.Core.Dto;

namespace LanvalorStorage.Core.Interface
{
    public interface ILogger
    {
        void Log(LogEntryDto entry);
    }
}
