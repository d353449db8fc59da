/*
 * A hidden form whose message loop polls the device whenever the UI thread goes idle. When the
 * firmness-reading flag is set, it reads the maximum firmness, passes it to the registered client
 * if there is one, and starts the next reading. Any polling failure shows a message and closes the
 * form, which ends Application.Run and shuts down the host.
 */
using System;
using System.Windows.Forms;

namespace FtaWcf.Server
{
    public partial class frmDebug : Form
    {
        public frmDebug()
        {
            InitializeComponent();
            // Idle fires each time the message queue empties, not continuously.
            Application.Idle += ApplicationOnIdle;
        }

        private void ApplicationOnIdle(object sender, EventArgs eventArgs)
        {
            try
            {
                int status = FtaOperations.FTABitStatus(FtaBitStatus.FirmnessReadingAvailable);

                if (status > 0)
                {
                    var result = FtaOperations.FTAReadMaxFirmness();

                    if (ClientHelper.CallBack != null)
                    {
                        // A closed or faulted client channel throws here, which closes the form
                        // and stops the server.
                        ClientHelper.CallBack.OnFirmnessReading(result);
                    }

                    FtaOperations.FTADoFirmnessReading();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"Message: {ex.Message}", "Error Occurred (frmDebug)");
                Close();
            }
        }

        private void frmDebug_Load(object sender, EventArgs e)
        {

        }

        private void btnProbeUp_Click(object sender, EventArgs e)
        {
            FtaOperations.FTABack();
        }
    }
}
