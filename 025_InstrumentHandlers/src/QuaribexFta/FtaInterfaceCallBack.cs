using FtaWcf.Contract;
using System.ServiceModel;

namespace InstrumentHandlers.QuaribexFta
{
    /// <summary>
    /// Reentrant lets the service call back while a call to it is still in progress, such as a
    /// reading pushed during DoFirmnessReading.
    /// </summary>
    [CallbackBehavior(ConcurrencyMode = ConcurrencyMode.Reentrant)]
    public class FtaInterfaceCallBack : FtaWcf.Contract.IFtaInterfaceCallBack
    {
        private IInstrumentHandler _instrumentHandler;

        public FtaInterfaceCallBack(IInstrumentHandler instrumentHandler)
        {
            _instrumentHandler = instrumentHandler;
        }

        /// <summary>
        /// Passes the float boxed as object to the handler's NewReadingAvailable event.
        /// </summary>
        public void OnFirmnessReading(float firmness)
        {
            _instrumentHandler.OnNewReadingAvailable(firmness);
        }
    }
}
