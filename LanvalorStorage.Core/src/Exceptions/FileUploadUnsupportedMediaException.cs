/*
 * Raised for uploads with an unsupported media type. It carries only a message, with no inner
 * exception.
 */
using System;

namespace LanvalorStorage.Core.Exceptions
{
    public class FileUploadUnsupportedMediaException : Exception
    {
        public FileUploadUnsupportedMediaException(string message) : base(message)
        {

        }
    }
}
