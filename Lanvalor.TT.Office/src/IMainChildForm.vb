''' <summary>
''' Contract requiring implementers to supply a list of Infragistics toolbar menu tools.
''' </summary>
Public Interface IMainChildForm

    Function GetMenuItems() As Generic.List(Of Infragistics.Win.UltraWinToolbars.MenuTool)

End Interface
