/*
 * Drives a firmness instrument through a separate helper server process. The handler unpacks its
 * embedded resources into the temp folder, starts FtaWcf.Server.exe, and opens a duplex WCF
 * channel whose callback forwards each firmness reading as NewReadingAvailable. Initialisation
 * connects, waits, requests a first reading and sets IsReady from the outcome; setup only starts
 * the helper with /setup and opens no channel. The channel and the process live in fields, the
 * server's status word is kept in StatusCode and decoded through FtaResponse. Each start tears
 * down the previous helper, and Dispose cancels and aborts the channel before killing the process.
 */
using FtaWcf.Contract;
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.ServiceModel;
using System.Threading;

namespace InstrumentHandlers.QuaribexFta
{
    #region FtaResponse Provider Helper Classes

    /// <summary>
    /// Source of the raw status word that FtaResponse decodes; FtaFirmnessHandler supplies its own
    /// StatusCode.
    /// </summary>
    public interface IFtaResponseProvider
    {
        int StatusCode { get; set; }
    }

    /// <summary>
    /// Flags are read from the provider's status word each time a property is asked, so they follow
    /// later StatusCode changes without needing a new FtaResponse.
    /// </summary>
    public class FtaResponse
    {
        public IFtaResponseProvider FtaResponseProvider { get; set; }

        public bool NewFirmnessReadingAvailable => GetStateOfBit(1);
        public bool NewSizeReadingAvailable => GetStateOfBit(2);
        public bool InterfaceIsConnectedToSerialPort => GetStateOfBit(3);
        public bool NewBarcodeAvailable => GetStateOfBit(4);
        public bool IsAtTopPosition => GetStateOfBit(5);
        public bool IsAtBottomPosition => GetStateOfBit(6);

        public FtaResponse()
        {
        }

        public FtaResponse(IFtaResponseProvider ftaResponseProvider)
        {
            FtaResponseProvider = ftaResponseProvider;
        }

        /// <summary>
        /// Bit numbers count from 1, so bit n tests the mask 1 &lt;&lt; (n-1). With StatusCode 5
        /// (binary 101), bits 1 and 3 are set: NewFirmnessReadingAvailable and
        /// InterfaceIsConnectedToSerialPort are true, and NewSizeReadingAvailable is false.
        /// FtaResponseProvider must be set first, because the parameterless constructor leaves it
        /// null.
        /// </summary>
        private bool GetStateOfBit(int bitNumber)
        {
            return (FtaResponseProvider.StatusCode & 1 << (bitNumber - 1)) != 0;
        }
    }

    #endregion FtaResponse Provider Helper Classes

    [UserInstrumentIsUserInitialized]
    [UserInstrumentHasUserSetup]
    public class FtaFirmnessHandler : BaseInstrumentHandler, IFtaResponseProvider
    {
        /// <summary>
        /// The helper server process started by StartFtaService; it is null before the first start
        /// and after a running process has been shut down.
        /// </summary>
        private Process _ftaWcfServiceProcess;
        private FtaResponse _ftaResponse;
        /// <summary>
        /// The duplex channel to the helper; it is null whenever there is no usable connection,
        /// which the probe action and Dispose rely on.
        /// </summary>
        private IFtaInterface _ftaNewReadingService;

        /// <summary>
        /// The status word copied from the server after Register; _ftaResponse reads it through
        /// IFtaResponseProvider.
        /// </summary>
        public int StatusCode { get; set; }

        [UserInstrumentInitialize("Initialise FTA for Readings", "The QUARIBEX FTA needs to be initialised by the user before use.  If a QUARIBEX FTA is connected, use this action to initialise.")]
        public override void UserInitializeInstrument()
        {
            // Success means the channel is open and the server reports a serial connection; a
            // fixed 5.5 s pause comes before the first reading is requested.
            if (ConnectToFta())
            {
                Thread.Sleep(5500);
                _ftaNewReadingService.DoFirmnessReading();
                // Listeners hear true only after the first reading request has returned.
                IsReady = true;
            }
            else
            {
                // As in StartFtaService: the channel goes with the process, so Dispose does not call
                // Cancel on a server that is no longer there.
                _ftaNewReadingService = null;
                ShutDownWcfServiceProcess();
                IsReady = false;
            }
        }

        [UserInstrumentSetup("Set Up FTA", "Use this action to set up the FTA probe (e.g. to configure the connection port).")]
        public override void UserSetupInstrument()
        {
            // Any errors are reported through ErrorOccurred inside SetupFta; IsReady is left as it
            // is.
            SetupFta();
        }

        [UserInstrumentAction("ProbeUp", "Move FTA Probe Upwards", "Use this action to raise the level of the FTA probe in order to insert a larger item.")]
        public void UserActionProbeUp()
        {
            // Without a channel the action does nothing and reports nothing.
            if (!(_ftaNewReadingService is null))
            {
                _ftaNewReadingService.ProbeUp();
            }
        }

        /// <summary>
        /// In setup mode this returns true once the process starts. Otherwise it returns true only
        /// when the server's status has bit 3 set: Status 4 gives true, Status 3 gives false. A
        /// false result from the status leaves the channel assigned, and UserInitializeInstrument
        /// clears it. Any exception is reported through ErrorOccurred and clears the channel.
        /// </summary>
        protected bool StartFtaWcf(bool inSetupMode = false)
        {
            try
            {
                if (!StartFtaService(inSetupMode))
                {
                    _ftaNewReadingService = null;
                    return false;
                }

                if (inSetupMode)
                {
                    return true;
                }

                // The callback object is bound to this handler, so readings pushed by the server
                // raise this handler's NewReadingAvailable; the endpoint name resolves to
                // "IFtaInterface_Endpoint" in configuration.
                var duplexChannelFactory = new DuplexChannelFactory<IFtaInterface>(new InstanceContext(new FtaInterfaceCallBack(this)),
                    $"{typeof(IFtaInterface).Name}_Endpoint");
                // Mono's net.tcp binding opens a TransactionScope on this thread in Open and never disposes it;
                // the caller's ambient transaction is put back so later connections on this thread do not enlist.
                var ambientTransaction = System.Transactions.Transaction.Current;
                duplexChannelFactory.Open();
                System.Transactions.Transaction.Current = ambientTransaction;
                // The server has only just been started and refuses connections until its host is open,
                // so connecting is tried again until the binding's open timeout.
                var openBy = DateTime.Now + duplexChannelFactory.Endpoint.Binding.OpenTimeout;
                while (true)
                {
                    try
                    {
                        // Each attempt builds a fresh channel and registers with the server.
                        _ftaNewReadingService = duplexChannelFactory.CreateChannel();
                        _ftaNewReadingService.Register();
                        break;
                    }
                    catch (Exception) when (DateTime.Now < openBy && !_ftaWcfServiceProcess.HasExited)
                    {
                        // Waits 200 ms between attempts. Once the deadline passes or the helper
                        // has exited, the filter lets the exception through to the outer catch,
                        // which reports it and returns false.
                        Thread.Sleep(200);
                    }
                }
                // The status is read once, after registering, and decoded through the _ftaResponse
                // that StartFtaService has just created.
                StatusCode = _ftaNewReadingService.Status;
                return _ftaResponse.InterfaceIsConnectedToSerialPort;
            }

            catch (Exception ex)
            {
                OnErrorOccurred(ex);
                _ftaNewReadingService = null;
                return false;
            }
        }

        /// <summary>
        /// Returns true as soon as the process starts, without waiting for the server to listen;
        /// the retry loop in StartFtaWcf covers that gap. Extraction or start failures are reported
        /// through ErrorOccurred and give false.
        /// </summary>
        protected bool StartFtaService(bool inSetupMode = false)
        {
            try
            {
                // An existing connection is dropped and its process killed first, so only one
                // helper runs per handler; setup starts a helper without a connection.
                if (!(_ftaNewReadingService is null) || !(_ftaWcfServiceProcess is null))
                {
                    _ftaNewReadingService = null;
                    ShutDownWcfServiceProcess();
                }

                // A fresh FtaResponse is made on each start, and it reads this handler's
                // StatusCode.
                _ftaResponse = new FtaResponse(this);
                var executingAssembly = Assembly.GetExecutingAssembly();
                // Extract all dependency assemblies from embedded resources...

                foreach (var manifestResourceName in executingAssembly.GetManifestResourceNames())
                {
                    // Every embedded resource is written to the temp folder, overwriting any
                    // earlier copy, with each "InstrumentHandlers." removed from its name. A
                    // resource named InstrumentHandlers.FtaWcf.Server.exe would land there as
                    // FtaWcf.Server.exe, the file started below.
                    using (var manifestResourceStream = executingAssembly.GetManifestResourceStream(manifestResourceName))
                    {
                        if (!(manifestResourceStream is null))
                        {
                            using (var memoryStream = new MemoryStream())
                            {
                                CopyStream(manifestResourceStream, memoryStream);

                                File.WriteAllBytes(
                                        new FileInfo(Path.Combine(Path.GetTempPath(), manifestResourceName.Replace("InstrumentHandlers.", ""))).FullName,
                                        memoryStream.ToArray());
                            }
                        }
                        else
                        {
                            // A resource name with no stream stops the whole extraction, and the
                            // outer catch turns this into ErrorOccurred and false.
                            throw new Exception($"'{manifestResourceName}' could not be sourced when copying dependencies to the TEMP folder.");
                        }
                    }
                }

                // Resources extracted, so run Wcf Service Host...
                _ftaWcfServiceProcess = new Process
                {
                    StartInfo =
                    {
                        FileName
                        = new FileInfo(Path.Combine(Path.GetTempPath(), "FtaWcf.Server.exe")).FullName,
                        Arguments = inSetupMode ? "/setup" : string.Empty // Setup mode as argument!
                    }
                };
                // If the executable is missing, Start throws, and that is handled like any other
                // failure below.
                _ftaWcfServiceProcess.Start();
                return true;
            }

            catch (Exception ex)
            {
                OnErrorOccurred(ex);
                _ftaNewReadingService = null;
                return false;
            }
        }

        /// <summary>
        /// True only when StartFtaWcf succeeded in normal mode and left a channel; on false, any
        /// channel still set and the running process are left for the caller to clear.
        /// </summary>
        protected bool ConnectToFta()
        {
            try
            {
                if (StartFtaWcf() && !(_ftaNewReadingService is null))
                {
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                OnErrorOccurred(ex);
                return false;
            }
        }

        protected void SetupFta()
        {
            try
            {
                // The result is ignored: success only means the helper started with /setup, and
                // any failure has already been reported.
                StartFtaService(true);
            }
            catch (Exception ex)
            {
                OnErrorOccurred(ex);
            }
        }

        /// <summary>
        /// Copies in 16 KB blocks from the start of input until Read returns 0; a 40 KB stream is
        /// read as 16, 16 and 8 KB, then 0. Rewinding happens only when the position is past 0.
        /// </summary>
        protected void CopyStream(Stream input, Stream output)
        {
            var buffer = new byte[16 * 1024];
            if (input.Position > 0)
            {
                input.Position = 0;
            }
            var bytesRead = input.Read(buffer, 0, buffer.Length);
            while (bytesRead > 0)
            {
                output.Write(buffer, 0, bytesRead);
                bytesRead = input.Read(buffer, 0, buffer.Length);
            }
        }

        /// <summary>
        /// Asks the process to close its main window and then kills it. The field is cleared only
        /// in this branch, so a process that had already exited stays referenced until the next
        /// start replaces it.
        /// </summary>
        protected void ShutDownWcfServiceProcess()
        {
            if (!(_ftaWcfServiceProcess is null))
            {
                if (!_ftaWcfServiceProcess.HasExited)
                {
                    _ftaWcfServiceProcess.CloseMainWindow();
                    // CloseMainWindow may already have ended it, and Kill of an ended process throws.
                    try { _ftaWcfServiceProcess.Kill(); } catch (Exception) when (_ftaWcfServiceProcess.HasExited) { }
                    _ftaWcfServiceProcess.Close();
                    _ftaWcfServiceProcess.Dispose();
                    _ftaWcfServiceProcess = null;
                }
            }
        }

        /// <summary>
        /// Cancel is sent only while the channel is neither Closed nor Faulted; the helper process
        /// is shut down in every case.
        /// </summary>
        public override void Dispose()
        {
            if (_ftaNewReadingService is object)
            {
                // Channels created by a WCF channel factory also implement ICommunicationObject,
                // which exposes State and Abort.
                var communicationObject = (ICommunicationObject)_ftaNewReadingService;

                if (communicationObject.State != CommunicationState.Closed && communicationObject.State != CommunicationState.Faulted)
                {
                    if (!(_ftaNewReadingService is null))
                    {
                        _ftaNewReadingService.Cancel();
                        _ftaNewReadingService = null;
                    }

                    // Abort, not Close: Mono's duplex client channel never completes Close (it waits for its
                    // receive loop to signal, which it does not) and throws a TimeoutException; the server
                    // process is killed next in any case.
                    communicationObject.Abort();
                }
            }
            ShutDownWcfServiceProcess();
        }
    }
}
