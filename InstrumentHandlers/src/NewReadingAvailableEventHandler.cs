/*
 * Signature for listeners receiving a reading, passed as an untyped object.
 */
namespace InstrumentHandlers
{
    public delegate void NewReadingAvailableEventHandler(object sender, object newReading);
}
