<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTextDialog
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
        Me.components = New System.ComponentModel.Container()
        Me.txt = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.spellChecker = New Infragistics.Win.UltraWinSpellChecker.UltraSpellChecker(Me.components)
        Me.tlpDialog = New System.Windows.Forms.TableLayoutPanel()
        Me.cboLookup = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblLookup = New System.Windows.Forms.Label()
        CType(Me.spellChecker, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpDialog.SuspendLayout()
        CType(Me.cboLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txt
        '
        Me.txt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpDialog.SetColumnSpan(Me.txt, 3)
        Me.txt.Location = New System.Drawing.Point(6, 48)
        Me.txt.Margin = New System.Windows.Forms.Padding(6)
        Me.txt.MaxLength = 255
        Me.txt.Multiline = True
        Me.txt.Name = "txt"
        Me.txt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt.Size = New System.Drawing.Size(581, 214)
        Me.spellChecker.SetSpellCheckerSettings(Me.txt, New Infragistics.Win.UltraWinSpellChecker.SpellCheckerSettings(True))
        Me.txt.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.ForeColor = System.Drawing.Color.Green
        Me.btnOK.Location = New System.Drawing.Point(288, 274)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(150, 58)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&Enter"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.Color.Maroon
        Me.btnCancel.Location = New System.Drawing.Point(450, 274)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(137, 58)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'spellChecker
        '
        Me.spellChecker.ContainingControl = Me
        '
        'tlpDialog
        '
        Me.tlpDialog.ColumnCount = 3
        Me.tlpDialog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpDialog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpDialog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpDialog.Controls.Add(Me.lblLookup, 0, 0)
        Me.tlpDialog.Controls.Add(Me.cboLookup, 1, 0)
        Me.tlpDialog.Controls.Add(Me.txt, 0, 1)
        Me.tlpDialog.Controls.Add(Me.btnOK, 1, 2)
        Me.tlpDialog.Controls.Add(Me.btnCancel, 2, 2)
        Me.tlpDialog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpDialog.Location = New System.Drawing.Point(0, 0)
        Me.tlpDialog.Name = "tlpDialog"
        Me.tlpDialog.RowCount = 3
        Me.tlpDialog.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDialog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpDialog.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDialog.Size = New System.Drawing.Size(593, 338)
        Me.tlpDialog.TabIndex = 3
        '
        'cboLookup
        '
        Me.cboLookup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpDialog.SetColumnSpan(Me.cboLookup, 2)
        Me.cboLookup.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cboLookup.Location = New System.Drawing.Point(151, 3)
        Me.cboLookup.Name = "cboLookup"
        Me.cboLookup.Size = New System.Drawing.Size(439, 36)
        Me.cboLookup.TabIndex = 9
        Me.cboLookup.Visible = False
        '
        'lblLookup
        '
        Me.lblLookup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLookup.AutoSize = True
        Me.lblLookup.Location = New System.Drawing.Point(3, 0)
        Me.lblLookup.Name = "lblLookup"
        Me.lblLookup.Size = New System.Drawing.Size(142, 42)
        Me.lblLookup.TabIndex = 11
        Me.lblLookup.Text = "Add text"
        Me.lblLookup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblLookup.Visible = False
        '
        'frmTextDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(593, 338)
        Me.Controls.Add(Me.tlpDialog)
        Me.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTextDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Text Editor"
        CType(Me.spellChecker, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpDialog.ResumeLayout(False)
        Me.tlpDialog.PerformLayout()
        CType(Me.cboLookup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents txt As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents spellChecker As Infragistics.Win.UltraWinSpellChecker.UltraSpellChecker
    Friend WithEvents tlpDialog As TableLayoutPanel
    Friend WithEvents cboLookup As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblLookup As System.Windows.Forms.Label
End Class
