''' <summary>
''' Holds one report's data and name plus a tree of child subreports; ToString appends, for example,
''' " (2 subreports)" when there are children.
''' </summary>
Public Class clsSubReport
	Public SubReportDataTable As DataTable
	Public SubReportName As String
	Public SubReports As New List(Of clsSubReport)
	Public Sub New(pSubReportDataTable As DataTable, pSubReportName As String)
		SubReportDataTable = pSubReportDataTable
		SubReportName = pSubReportName

	End Sub
	Public Overrides Function ToString() As String
		Return SubReportName & IIf(SubReports.Count > 0, $" ({SubReports.Count} subreports)", String.Empty)
	End Function
End Class
