Partial Class frmMain
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  Friend WithEvents sBar As System.Windows.Forms.StatusBar
  Friend WithEvents sBarPanel1 As System.Windows.Forms.StatusBarPanel
  Friend WithEvents sBarPanel2 As System.Windows.Forms.StatusBarPanel
  Friend WithEvents sBarPanel3 As System.Windows.Forms.StatusBarPanel
  Friend WithEvents picBackground As System.Windows.Forms.PictureBox
  Friend WithEvents imgToolbar As System.Windows.Forms.ImageList
  Friend WithEvents sBarPanelCulture As System.Windows.Forms.StatusBarPanel
  Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
  Friend WithEvents sBarPanel4 As System.Windows.Forms.StatusBarPanel

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
    Me.sBar = New System.Windows.Forms.StatusBar()
    Me.sBarPanel1 = New System.Windows.Forms.StatusBarPanel()
    Me.sBarPanel2 = New System.Windows.Forms.StatusBarPanel()
    Me.sBarPanel3 = New System.Windows.Forms.StatusBarPanel()
    Me.sBarPanelCulture = New System.Windows.Forms.StatusBarPanel()
    Me.sBarPanel4 = New System.Windows.Forms.StatusBarPanel()
    Me.picBackground = New System.Windows.Forms.PictureBox()
    Me.imgToolbar = New System.Windows.Forms.ImageList(Me.components)
    Me.tsMain = New System.Windows.Forms.ToolStrip()
    CType(Me.sBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.sBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.sBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.sBarPanelCulture, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.sBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.picBackground, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'sBar
    '
    Me.sBar.Location = New System.Drawing.Point(0, 400)
    Me.sBar.Name = "sBar"
    Me.sBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sBarPanel1, Me.sBarPanel2, Me.sBarPanel3, Me.sBarPanelCulture, Me.sBarPanel4})
    Me.sBar.ShowPanels = True
    Me.sBar.Size = New System.Drawing.Size(632, 22)
    Me.sBar.SizingGrip = False
    Me.sBar.TabIndex = 1
    '
    'sBarPanel1
    '
    Me.sBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
    Me.sBarPanel1.Name = "sBarPanel1"
    Me.sBarPanel1.Width = 10
    '
    'sBarPanel2
    '
    Me.sBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
    Me.sBarPanel2.Name = "sBarPanel2"
    Me.sBarPanel2.Width = 10
    '
    'sBarPanel3
    '
    Me.sBarPanel3.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
    Me.sBarPanel3.Name = "sBarPanel3"
    Me.sBarPanel3.Width = 10
    '
    'sBarPanelCulture
    '
    Me.sBarPanelCulture.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
    Me.sBarPanelCulture.Name = "sBarPanelCulture"
    Me.sBarPanelCulture.Width = 10
    '
    'sBarPanel4
    '
    Me.sBarPanel4.Alignment = System.Windows.Forms.HorizontalAlignment.Right
    Me.sBarPanel4.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
    Me.sBarPanel4.Name = "sBarPanel4"
    Me.sBarPanel4.Width = 592
    '
    'picBackground
    '
    Me.picBackground.Image = CType(resources.GetObject("picBackground.Image"), System.Drawing.Image)
    Me.picBackground.Location = New System.Drawing.Point(218, 100)
    Me.picBackground.Name = "picBackground"
    Me.picBackground.Size = New System.Drawing.Size(153, 115)
    Me.picBackground.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.picBackground.TabIndex = 17
    Me.picBackground.TabStop = False
    Me.picBackground.Visible = False
    '
    'imgToolbar
    '
    Me.imgToolbar.ImageStream = CType(resources.GetObject("imgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.imgToolbar.TransparentColor = System.Drawing.Color.Transparent
    Me.imgToolbar.Images.SetKeyName(0, "notepad_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(1, "zoom_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(2, "piechart_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(3, "Setup_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(4, "exit_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(5, "Schedule_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(6, "Help_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(7, "Cog_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(8, "DMS.ico")
    Me.imgToolbar.Images.SetKeyName(9, "Book_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(10, "cabinet_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(11, "calculator_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(12, "Magnify_32x32.ico")
    Me.imgToolbar.Images.SetKeyName(13, "Status_32x32.ico")
    '
    'tsMain
    '
    Me.tsMain.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.tsMain.ImageScalingSize = New System.Drawing.Size(32, 32)
    Me.tsMain.Location = New System.Drawing.Point(0, 0)
    Me.tsMain.Name = "tsMain"
    Me.tsMain.ShowItemToolTips = False
    Me.tsMain.Size = New System.Drawing.Size(632, 25)
    Me.tsMain.TabIndex = 19
    Me.tsMain.Text = "Lanvalor T&T Menu"
    '
    'frmMain
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
    Me.ClientSize = New System.Drawing.Size(632, 422)
    Me.Controls.Add(Me.tsMain)
    Me.Controls.Add(Me.picBackground)
    Me.Controls.Add(Me.sBar)
    Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.IsMdiContainer = True
    Me.Name = "frmMain"
    Me.Text = "Lanvalor T&T Office"
    CType(Me.sBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.sBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.sBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.sBarPanelCulture, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.sBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.picBackground, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
