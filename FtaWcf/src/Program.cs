/*
 * Starts the server. Without /setup it initializes the device, opens a WCF host for FtaInterface
 * and runs a hidden form whose message loop keeps the process alive and drives polling; the host
 * closes when the form closes. With /setup it runs only the device's init, setup and quit
 * sequence. Any exception closes an opened host, is shown, then rethrown.
 */
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.ServiceModel.Description;
using System.Windows.Forms;
using FtaWcf.Contract;

namespace FtaWcf.Server
{
    public class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            ServiceHost host = null;

            try
            {
                Application.EnableVisualStyles();

                if (args.Contains("/setup") == false)
                {
                    FtaOperations.FTAInit();

                    // No base addresses or endpoints are added in code, so they come from the
                    // application configuration.
                    host = new ServiceHost(typeof(FtaInterface));
                    host.Open();

                    Application.Run(new frmDebug());
                    host.Close();
                }
                else
                {
                    MessageBox.Show("Started in set up mode", "Fta Wcf Server");

                    FtaOperations.FTAInit();
                    FtaOperations.FTASetup();
                    FtaOperations.FTAQuit();
                }

            }
            catch (Exception ex)
            {
                if (host != null)
                {
                    host.Close();
                }

                MessageBox.Show($"Message: '{ex.Message}'" +
                                $"\r\nStack Trace: {ex.StackTrace}", "FTA Wcf Server Error Occurred");
                throw;
            }
        }
    }
}
