/*
 * Turns a numeric instrument id into a new handler: only 2 (QuaribexFtaPressure) yields an
 * FtaFirmnessHandler, while 1 and any unknown number yield null, so callers must check the result.
 */
using InstrumentHandlers.QuaribexFta;

namespace InstrumentHandlers
{
    public static class InstrumentHandlerResolver
    {
        public static IInstrumentHandler ResolveHandler(int instrumentId)
        {
            var instrument = (Instrument)instrumentId;
            switch (instrument)
            {

                case Instrument.FtaImport:
                    return null;
                case Instrument.QuaribexFtaPressure:
                    return new FtaFirmnessHandler();

                default:
                    return null;
            }
        }
    }
}
