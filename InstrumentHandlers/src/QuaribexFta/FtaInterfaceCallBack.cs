using FtaWcf.Contract;
using System.ServiceModel;
using System.Threading;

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
        // Captured where the channel is opened (StartFtaWcf, on the dialog's thread): each reading is posted to it, as .NET
        // Framework does for a callback with UseSynchronizationContext (the default); Mono calls back on a pool thread.
        private readonly SynchronizationContext _synchronizationContext = SynchronizationContext.Current;

        public FtaInterfaceCallBack(IInstrumentHandler instrumentHandler)
        {
            _instrumentHandler = instrumentHandler;
        }

        /// <summary>
        /// Passes the float boxed as object to the handler's NewReadingAvailable event.
        /// </summary>
        public void OnFirmnessReading(float firmness)
        {
            _synchronizationContext.Post(_ => _instrumentHandler.OnNewReadingAvailable(firmness), null);
        }
    }
}
