<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResponseFailure
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResponseFailure))
        Me.picError = New System.Windows.Forms.PictureBox()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.txtGuidance = New System.Windows.Forms.TextBox()
        Me.btnGuidance = New System.Windows.Forms.Button()
        Me.btnProcedure = New System.Windows.Forms.Button()
        Me.btnContinue = New System.Windows.Forms.Button()
        Me.tlpWarning = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.picError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpWarning.SuspendLayout()
        Me.SuspendLayout()
        '
        'picError
        '
        Me.picError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picError.Image = CType(resources.GetObject("picError.Image"), System.Drawing.Image)
        Me.picError.Location = New System.Drawing.Point(3, 3)
        Me.picError.Name = "picError"
        Me.picError.Size = New System.Drawing.Size(114, 51)
        Me.picError.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picError.TabIndex = 0
        Me.picError.TabStop = False
        '
        'lblWarning
        '
        Me.lblWarning.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpWarning.SetColumnSpan(Me.lblWarning, 2)
        Me.lblWarning.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(123, 0)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(236, 54)
        Me.lblWarning.TabIndex = 1
        Me.lblWarning.Text = "CRITICAL Failure"
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtGuidance
        '
        Me.txtGuidance.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGuidance.BackColor = System.Drawing.SystemColors.Info
        Me.tlpWarning.SetColumnSpan(Me.txtGuidance, 3)
        Me.txtGuidance.Location = New System.Drawing.Point(3, 60)
        Me.txtGuidance.Multiline = True
        Me.txtGuidance.Name = "txtGuidance"
        Me.txtGuidance.ReadOnly = True
        Me.txtGuidance.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtGuidance.Size = New System.Drawing.Size(356, 71)
        Me.txtGuidance.TabIndex = 2
        '
        'btnGuidance
        '
        Me.btnGuidance.AutoSize = True
        Me.btnGuidance.Location = New System.Drawing.Point(3, 137)
        Me.btnGuidance.Name = "btnGuidance"
        Me.btnGuidance.Size = New System.Drawing.Size(109, 36)
        Me.btnGuidance.TabIndex = 3
        Me.btnGuidance.Text = "Guidance"
        Me.btnGuidance.UseVisualStyleBackColor = True
        '
        'btnProcedure
        '
        Me.btnProcedure.AutoSize = True
        Me.btnProcedure.Location = New System.Drawing.Point(123, 137)
        Me.btnProcedure.Name = "btnProcedure"
        Me.btnProcedure.Size = New System.Drawing.Size(109, 36)
        Me.btnProcedure.TabIndex = 4
        Me.btnProcedure.Text = "Procedure"
        Me.btnProcedure.UseVisualStyleBackColor = True
        '
        'btnContinue
        '
        Me.btnContinue.AutoSize = True
        Me.btnContinue.ForeColor = System.Drawing.Color.Green
        Me.btnContinue.Location = New System.Drawing.Point(243, 137)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(109, 36)
        Me.btnContinue.TabIndex = 5
        Me.btnContinue.Text = "Continue"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'tlpWarning
        '
        Me.tlpWarning.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpWarning.ColumnCount = 3
        Me.tlpWarning.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpWarning.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.tlpWarning.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.tlpWarning.Controls.Add(Me.picError, 0, 0)
        Me.tlpWarning.Controls.Add(Me.btnContinue, 2, 2)
        Me.tlpWarning.Controls.Add(Me.lblWarning, 1, 0)
        Me.tlpWarning.Controls.Add(Me.btnProcedure, 1, 2)
        Me.tlpWarning.Controls.Add(Me.txtGuidance, 0, 1)
        Me.tlpWarning.Controls.Add(Me.btnGuidance, 0, 2)
        Me.tlpWarning.Location = New System.Drawing.Point(2, 3)
        Me.tlpWarning.Name = "tlpWarning"
        Me.tlpWarning.RowCount = 3
        Me.tlpWarning.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpWarning.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpWarning.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpWarning.Size = New System.Drawing.Size(362, 176)
        Me.tlpWarning.TabIndex = 6
        '
        'frmResponseFailure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(366, 184)
        Me.Controls.Add(Me.tlpWarning)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmResponseFailure"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Response Failure"
        CType(Me.picError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpWarning.ResumeLayout(False)
        Me.tlpWarning.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picError As System.Windows.Forms.PictureBox
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents txtGuidance As System.Windows.Forms.TextBox
    Friend WithEvents btnGuidance As System.Windows.Forms.Button
    Friend WithEvents btnProcedure As System.Windows.Forms.Button
    Friend WithEvents btnContinue As System.Windows.Forms.Button
    Friend WithEvents tlpWarning As System.Windows.Forms.TableLayoutPanel
End Class
