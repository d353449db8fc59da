' Fetches images and other objects by name from this assembly's Icons resource set, returning
' Nothing when the name is missing or loading fails.
Imports System.Resources
Imports System.Reflection

Public Class clsImages
    Private rm As ResourceManager

	Public Sub New()
		rm = New ResourceManager("Lanvalor.TT.Common.Icons", Me.GetType.Assembly)
	End Sub

	Public Function LoadResource(ByVal ResName As String) As Object
		LoadResource = Nothing
		Try
			LoadResource = rm.GetObject(ResName)
		Catch ex As Exception
			errorLog.WriteToErrLog(ex, "clsIcons LoadResource", eErrorLevel.Low, "", False)
		End Try
	End Function

End Class
