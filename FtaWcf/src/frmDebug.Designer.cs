namespace FtaWcf.Server
{
    partial class frmDebug
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.txtLog = new System.Windows.Forms.TextBox();
            this.btnProbeUp = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // txtLog
            // 
            this.txtLog.Location = new System.Drawing.Point(12, 12);
            this.txtLog.Multiline = true;
            this.txtLog.Name = "txtLog";
            this.txtLog.Size = new System.Drawing.Size(514, 383);
            this.txtLog.TabIndex = 0;
            // 
            // btnProbeUp
            // 
            this.btnProbeUp.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnProbeUp.Location = new System.Drawing.Point(161, 401);
            this.btnProbeUp.Name = "btnProbeUp";
            this.btnProbeUp.Size = new System.Drawing.Size(195, 85);
            this.btnProbeUp.TabIndex = 1;
            this.btnProbeUp.Text = "Probe Up";
            this.btnProbeUp.UseVisualStyleBackColor = true;
            this.btnProbeUp.Click += new System.EventHandler(this.btnProbeUp_Click);
            // 
            // frmDebug
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(538, 492);
            this.ControlBox = false;
            this.Controls.Add(this.btnProbeUp);
            this.Controls.Add(this.txtLog);
            this.Name = "frmDebug";
            this.Opacity = 0D;
            this.ShowInTaskbar = false;
            this.Text = "FTA Debug Form";
            this.Load += new System.EventHandler(this.frmDebug_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.TextBox txtLog;
        private System.Windows.Forms.Button btnProbeUp;
    }
}
