<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportSelect))
        Me.cboReport = New RentaRio.FlatComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.btnContinue = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cboReport
        '
        Me.cboReport.BorderStyle = RentaRio.FlatComboBox.BorderType.Sunken
        Me.cboReport.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboReport.ColumnNum = CType(1, Short)
        Me.cboReport.ColumnWidth = "121"
        Me.cboReport.DisplayMember = "Text"
        Me.cboReport.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboReport.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboReport.DropDownForeColor = System.Drawing.Color.Black
        Me.cboReport.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.DropDownList
        Me.cboReport.DropDownWidth = 141
        Me.cboReport.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboReport.GridLineColor = System.Drawing.Color.LightGray
        Me.cboReport.GridLineHorizontal = False
        Me.cboReport.GridLineVertical = False
        Me.cboReport.LimitToList = True
        Me.cboReport.LoadingType = RentaRio.FlatComboBox.ComboDataSource.None
        Me.cboReport.Location = New System.Drawing.Point(15, 23)
        Me.cboReport.ManagingFastMouseMoving = True
        Me.cboReport.ManagingFastMouseMovingInterval = 30
        Me.cboReport.Name = "cboReport"
        Me.cboReport.Size = New System.Drawing.Size(241, 24)
        Me.cboReport.TabIndex = 1
        '
        'lblSelect
        '
        Me.lblSelect.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblSelect.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelect.Location = New System.Drawing.Point(12, 4)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(133, 14)
        Me.lblSelect.TabIndex = 0
        Me.lblSelect.Text = "Select report"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnContinue
        '
        Me.btnContinue.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinue.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnContinue.Location = New System.Drawing.Point(262, 4)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(127, 43)
        Me.btnContinue.TabIndex = 2
        Me.btnContinue.Text = "Continue"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'frmReportSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(393, 52)
        Me.Controls.Add(Me.btnContinue)
        Me.Controls.Add(Me.cboReport)
        Me.Controls.Add(Me.lblSelect)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Custom Report Selection"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboReport As RentaRio.FlatComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents btnContinue As System.Windows.Forms.Button
End Class
