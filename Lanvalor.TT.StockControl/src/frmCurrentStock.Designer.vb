<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCurrentStock
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCurrentStock))
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.cboStockType = New RentaRio.FlatComboBox
        Me.cboLocation = New RentaRio.FlatComboBox
        Me.lblStockType = New System.Windows.Forms.Label
        Me.lblLocation = New System.Windows.Forms.Label
        Me.flexStock = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.toolStripProduction = New System.Windows.Forms.ToolStrip
        Me.tbtnFillGrid = New System.Windows.Forms.ToolStripButton
        Me.tbtnPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnExpandAll = New System.Windows.Forms.ToolStripButton
        Me.tbtnCollapseAll = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnClose = New System.Windows.Forms.ToolStripButton
        Me.grpDates.SuspendLayout()
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolStripProduction.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDates
        '
        Me.grpDates.Controls.Add(Me.cboLocation)
        Me.grpDates.Controls.Add(Me.lblLocation)
        Me.grpDates.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpDates, "grpDates")
        Me.grpDates.Name = "grpDates"
        Me.grpDates.TabStop = False
        '
        'cboStockType
        '
        Me.cboStockType.BorderStyle = RentaRio.FlatComboBox.BorderType.bNone
        Me.cboStockType.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboStockType.ColumnNum = 1
        Me.cboStockType.ColumnWidth = "121"
        Me.cboStockType.DisplayMember = "Text"
        Me.cboStockType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStockType.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboStockType.DropDownForeColor = System.Drawing.Color.Black
        Me.cboStockType.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.CustomDropDownList
        Me.cboStockType.DropDownWidth = 141
        Me.cboStockType.GridLineColor = System.Drawing.Color.LightGray
        Me.cboStockType.GridLineHorizontal = False
        Me.cboStockType.GridLineVertical = False
        Me.cboStockType.LimitToList = True
        Me.cboStockType.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboStockType, "cboStockType")
        Me.cboStockType.ManagingFastMouseMoving = True
        Me.cboStockType.ManagingFastMouseMovingInterval = 30
        Me.cboStockType.Name = "cboStockType"
        '
        'cboLocation
        '
        Me.cboLocation.BorderStyle = RentaRio.FlatComboBox.BorderType.bNone
        Me.cboLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboLocation.ColumnNum = 1
        Me.cboLocation.ColumnWidth = "121"
        Me.cboLocation.DisplayMember = "Text"
        Me.cboLocation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLocation.DropDownBackColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cboLocation.DropDownForeColor = System.Drawing.Color.Black
        Me.cboLocation.DropDownStyle = RentaRio.FlatComboBox.CustomDropDownStyle.CustomDropDownList
        Me.cboLocation.DropDownWidth = 141
        Me.cboLocation.GridLineColor = System.Drawing.Color.LightGray
        Me.cboLocation.GridLineHorizontal = False
        Me.cboLocation.GridLineVertical = False
        Me.cboLocation.LimitToList = True
        Me.cboLocation.LoadingType = RentaRio.FlatComboBox.ComboDataSource.Manual
        resources.ApplyResources(Me.cboLocation, "cboLocation")
        Me.cboLocation.ManagingFastMouseMoving = True
        Me.cboLocation.ManagingFastMouseMovingInterval = 30
        Me.cboLocation.Name = "cboLocation"
        '
        'lblStockType
        '
        resources.ApplyResources(Me.lblStockType, "lblStockType")
        Me.lblStockType.Name = "lblStockType"
        '
        'lblLocation
        '
        resources.ApplyResources(Me.lblLocation, "lblLocation")
        Me.lblLocation.Name = "lblLocation"
        '
        'flexStock
        '
        resources.ApplyResources(Me.flexStock, "flexStock")
        Me.flexStock.Name = "flexStock"
        Me.flexStock.Rows.Count = 0
        Me.flexStock.Rows.DefaultSize = 18
        Me.flexStock.Rows.Fixed = 0
        Me.flexStock.StyleInfo = resources.GetString("flexStock.StyleInfo")
        '
        'toolStripProduction
        '
        resources.ApplyResources(Me.toolStripProduction, "toolStripProduction")
        Me.toolStripProduction.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolStripProduction.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnFillGrid, Me.tbtnPrint, Me.ToolStripSeparator1, Me.tbtnExpandAll, Me.tbtnCollapseAll, Me.toolStripSeparator, Me.tbtnClose})
        Me.toolStripProduction.Name = "toolStripProduction"
        '
        'tbtnFillGrid
        '
        Me.tbtnFillGrid.ForeColor = System.Drawing.Color.DarkMagenta
        resources.ApplyResources(Me.tbtnFillGrid, "tbtnFillGrid")
        Me.tbtnFillGrid.Name = "tbtnFillGrid"
        '
        'tbtnPrint
        '
        resources.ApplyResources(Me.tbtnPrint, "tbtnPrint")
        Me.tbtnPrint.Name = "tbtnPrint"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'tbtnExpandAll
        '
        Me.tbtnExpandAll.ForeColor = System.Drawing.Color.DarkGreen
        resources.ApplyResources(Me.tbtnExpandAll, "tbtnExpandAll")
        Me.tbtnExpandAll.Name = "tbtnExpandAll"
        '
        'tbtnCollapseAll
        '
        Me.tbtnCollapseAll.ForeColor = System.Drawing.Color.Firebrick
        resources.ApplyResources(Me.tbtnCollapseAll, "tbtnCollapseAll")
        Me.tbtnCollapseAll.Name = "tbtnCollapseAll"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        resources.ApplyResources(Me.toolStripSeparator, "toolStripSeparator")
        '
        'tbtnClose
        '
        Me.tbtnClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbtnClose.ForeColor = System.Drawing.Color.Maroon
        resources.ApplyResources(Me.tbtnClose, "tbtnClose")
        Me.tbtnClose.Name = "tbtnClose"
        '
        'frmCurrentStock
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cboStockType)
        Me.Controls.Add(Me.toolStripProduction)
        Me.Controls.Add(Me.lblStockType)
        Me.Controls.Add(Me.flexStock)
        Me.Controls.Add(Me.grpDates)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCurrentStock"
        Me.ShowInTaskbar = False
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        CType(Me.flexStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolStripProduction.ResumeLayout(False)
        Me.toolStripProduction.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents cboStockType As RentaRio.FlatComboBox
    Friend WithEvents cboLocation As RentaRio.FlatComboBox
    Friend WithEvents lblStockType As System.Windows.Forms.Label
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents flexStock As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents toolStripProduction As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnFillGrid As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnExpandAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnCollapseAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnClose As System.Windows.Forms.ToolStripButton
End Class
