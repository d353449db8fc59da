/*
 * Immutable log record of severity, message and optional exception, passed to ILogger.Log. The
 * readonly fields are set only in the constructor.
 */
using System;
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.Core.Dto
{
    public class LogEntryDto
    {
        public readonly LoggingEventType Severity;
        public readonly string Message;
        public readonly Exception Exception;
        
        public LogEntryDto(LoggingEventType severity, string message, Exception exception = null)
        {
            Severity = severity;
            Message = message;
            Exception = exception;

        }
    }
}
