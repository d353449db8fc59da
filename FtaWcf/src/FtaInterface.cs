/*
 * Implements the WCF service contract by forwarding each operation directly to the native device
 * calls in FtaOperations. Register stores the caller's callback channel in ClientHelper so that
 * the form's idle polling can push firmness readings back to that client. Every operation except
 * DoFirmnessReading catches any exception, shows its message and stack trace in a message box on
 * the server, then rethrows so that WCF still reports the failure to the caller.
 */
using System;
using System.ServiceModel;
using System.Windows.Forms;
using FtaWcf.Contract;

#pragma warning disable 1591

namespace FtaWcf.Server
{
    [ServiceBehavior]
    public class FtaInterface : IFtaInterface
    {
        #region Implementation of IFtaInterface

        #region Interface Management

        [OperationBehavior]
        public void Register()
        {
            // OperationContext.Current is only set while a service call runs, and a callback
            // channel exists only on a duplex binding; a client that registers later replaces the
            // earlier one.
            ClientHelper.CallBack = OperationContext.Current.GetCallbackChannel<IFtaInterfaceCallBack>();
        }

        #endregion

        [OperationBehavior]
        public void Initialize()
        {
            try
            {
                FtaOperations.FTAInit();
            }
            catch (Exception ex)
            {
                ExceptionMessage(ex);
                // A bare throw keeps the original stack trace, and it runs only after the message
                // box is dismissed, so the client's call waits on the server's operator.
                throw;
            }
        }

        public int Status
        {
            [OperationBehavior]
            get
            {
                try
                {
                    return FtaOperations.FTAStatus();
                }
                catch (Exception ex)
                {
                    ExceptionMessage(ex);
                    throw;
                }
            }
        }

        [OperationBehavior]
        public void DoFirmnessReading()
        {
            // Exceptions from this call go to the client without a server-side message box.
            FtaOperations.FTADoFirmnessReading();
        }

        [OperationBehavior]
        public void ProbeUp()
        {
            try
            {
                FtaOperations.FTABack();
            }
            catch (Exception ex)
            {
                ExceptionMessage(ex);
                throw;
            }
        }

        [OperationBehavior]
        public void Cancel()
        {
            try
            {
                FtaOperations.FTACancel();
            }
            catch (Exception ex)
            {
                ExceptionMessage(ex);
                throw;
            }
        }

        [OperationBehavior]
        public void Quit()
        {
            try
            {
                FtaOperations.FTAQuit();
            }
            catch (Exception ex)
            {
                ExceptionMessage(ex);
                throw;
            }
        }

        [OperationBehavior]
        public void SetUp()
        {
            try
            {
                FtaOperations.FTASetup();
            }
            catch (Exception ex)
            {
                ExceptionMessage(ex);
                throw;
            }
        }

        #endregion

        private void ExceptionMessage(Exception ex)
        {
            MessageBox.Show($"Message: {ex.Message}" +
                            $"\r\nStackTrace: {ex.StackTrace}", "FTA Wcf Server - FtaInterface Error");
        }

    }
}
