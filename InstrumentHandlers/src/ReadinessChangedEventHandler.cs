/*
 * Signature for listeners told a handler's new readiness value.
 */
namespace InstrumentHandlers
{
    public delegate void ReadinessChangedEventHandler(object sender, bool isReady);
}
