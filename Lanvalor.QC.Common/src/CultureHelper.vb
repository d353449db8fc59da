' Resolves a CultureInfo from an optional culture name, using either the caller's culture or a
' fixed en-GB default when no name is given.
Imports System.Globalization

Public Class CultureHelper

    Private Shared _defaultCulture As String = "en-GB"

    Public Shared Function GetCultureInfo(currentCulture As CultureInfo, overrideCulture As String) As CultureInfo
        If String.IsNullOrWhiteSpace(overrideCulture) Then
            Return currentCulture
        End If

        ' CultureInfo.GetCultureInfo throws for a name it does not recognise.
        Return CultureInfo.GetCultureInfo(overrideCulture)
    End Function

    Public Shared Function GetCultureInfoUsingDefaultIfNoOverride(overrideCulture As String) As CultureInfo
        If String.IsNullOrWhiteSpace(overrideCulture) Then
            Return CultureInfo.GetCultureInfo(_defaultCulture)
        End If

        Return CultureInfo.GetCultureInfo(overrideCulture)
    End Function
End Class
