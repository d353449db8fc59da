/*
 * Signature for listeners told of an exception raised by a handler.
 */
using System;

namespace InstrumentHandlers
{
    public delegate void ErrorOccurredEventHandler(object sender, Exception ex);
}
