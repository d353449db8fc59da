/*
 * Numeric instrument identifiers, as passed to InstrumentHandlerResolver.ResolveHandler.
 */
namespace InstrumentHandlers
{
    public enum Instrument
    {
        FtaImport = 1,
        QuaribexFtaPressure = 2
    }
}
