' Resolves display text for one user by checking database-loaded custom and locale tables before
' falling back to the compiled resource manager. The constructor fills three DataTables once
' through SystemGlobals.myDb. After that, each lookup only filters those cached rows, so later
' database changes are not seen. Load and lookup errors go to the error log, and the method
' returns what it had found so far instead of throwing. The area/key lookup reads a separate
' strings table, which is left as Nothing when the system is offline.
Imports System.Linq
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Security.Permissions
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Threading
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class clsResources
	Private rm As Resources.ResourceManager
	Private dtCustomResources As DataTable
	Private dtLocaleResources As DataTable
	Private dtResourcesStrings As DataTable
	Private UserID As Integer

	Public Sub New(pUserID As Integer)
		Me.UserID = pUserID
		LoadResources()
	End Sub

	''' <summary>
	''' Reads the user from SystemGlobals.myUser, so that must be set before this constructor runs.
	''' </summary>
	Public Sub New()
		Me.UserID = SystemGlobals.myUser.UserID

		LoadResources()
	End Sub

	Private Sub LoadResources()
		Try
			rm = My.Resources.ResourceManager


			' With no database, all three tables stay Nothing, and lookups then rely only on the
			' resource manager or return empty.
			If Not SystemGlobals.myDb Is Nothing Then
				Dim culture As String = Nothing
				' Only user 0 sends the thread culture name, e.g. "en-US", as the locale code; any
				' other user sends Nothing.
				If Me.UserID = 0 Then
					culture = System.Threading.Thread.CurrentThread.CurrentCulture.ToString()
				End If
				Dim args = New With {.UserID = Me.UserID, .CountryLocaleCode = culture}
				dtCustomResources = SystemGlobals.myDb.ExecuteQuery("QRY_CustomResource_List", args, 0)
				dtLocaleResources = SystemGlobals.myDb.ExecuteQuery("QRY_ResourceLocale_List", args, 0)

                   ' Offline, the strings table is cleared, so the two-argument LookupResource
                   ' returns an empty string.
                   If Not SystemGlobals.IsOffline() Then
                       dtResourcesStrings = SystemGlobals.myDb.ExecuteQuery("QRY_ResourceStrings", args, 0)
                   Else
                       dtResourcesStrings = Nothing
                   End If
               End If
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResources LoadResources", eErrorLevel.Medium, "", False, 0)
		End Try
	End Sub

	Public Function LookupResource(pResName As String) As String
		Dim ResourceName = ""
		Try
			If String.IsNullOrEmpty(pResName) Then
				Return String.Empty
			End If

               'check the custom resources first
               ResourceName = LookupCustomResource(pResName)

               'if not found check the default resources
               If ResourceName = "" Then
                   ' Reached only when neither the custom nor the locale table matched; GetString
                   ' gives Nothing for unknown names before ConvString is applied.
                   ResourceName = SystemGlobals.ConvString(rm.GetString(pResName))
               End If
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResources LookupResource", eErrorLevel.Low, "", False, 0)
		End Try
		' After an exception, this returns whatever ResourceName held at that point: empty, or a
		' custom match.
		Return ResourceName
	End Function

	Public Function LookupResource(resourceAreaName As String, resourceKeyName As String) As String
		Dim ResourceName = ""
		Try
			'check to make sure all args are passed
			If String.IsNullOrEmpty(resourceAreaName) Or String.IsNullOrEmpty(resourceKeyName) Then
				Return String.Empty
			End If
			'check the resources

			If Not dtResourcesStrings Is Nothing AndAlso dtResourcesStrings.Rows.Count > 0 Then
				' Equals on the boxed cell compares exactly and case-sensitively, and the first
				' matching row wins when keys are duplicated.
				Dim iter = From dr In dtResourcesStrings Where dr("ResourceAreaName").Equals(resourceAreaName) AndAlso dr("ResourceKeyName").Equals(resourceKeyName) Select SystemGlobals.ConvString(dr("ResourceString"))
				' FirstOrDefault gives Nothing when no row matches, so unlike the one-argument
				' overload this one can return Nothing.
				ResourceName = iter.FirstOrDefault()
			End If

		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResources LookupResource(resourceAreaName, keyName)", eErrorLevel.Low, "", False, 0)
		End Try
		Return ResourceName
	End Function

	''' <summary>
	''' Reverse-style lookup that returns a string, not a flag: a custom row whose name equals pText
	''' gives its string, and otherwise a locale row whose string equals pText gives its name. An
	''' empty string means no match.
	''' </summary>
	Public Function DoesResourceExist(pText As String) As String
		Dim ResourceName As String = ""
		Try
			Dim strResourceName As String = ""
			If Not dtCustomResources Is Nothing AndAlso dtCustomResources.Rows.Count > 0 Then
				Dim iter = From dr In dtCustomResources Where dr("ResourceName").Equals(pText) Select SystemGlobals.ConvString(dr("ResourceString"))
				strResourceName = iter.FirstOrDefault()

				If strResourceName Is Nothing Then strResourceName = ""
			End If

			' The locale table is searched only when the custom table gave nothing.
			If strResourceName = "" And Not dtLocaleResources Is Nothing AndAlso dtLocaleResources.Rows.Count > 0 Then
				'check the locale resources
				Dim iter = From dr In dtLocaleResources Where dr("ResourceString").Equals(pText) Select SystemGlobals.ConvString(dr("ResourceName"))
				strResourceName = iter.FirstOrDefault()
				If strResourceName Is Nothing Then strResourceName = ""
			End If

			ResourceName = strResourceName
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResources LookupResource", eErrorLevel.Low, "", False, 0)
		End Try
		Return ResourceName
	End Function

	''' <summary>
	''' Custom rows take precedence over locale rows, and both are matched exactly on ResourceName.
	''' </summary>
	Private Function LookupCustomResource(pResName As String) As String
		Dim strResourceName As String = ""
		Try
			If String.IsNullOrEmpty(pResName) Then
				Return String.Empty
			End If

			If Not dtCustomResources Is Nothing AndAlso dtCustomResources.Rows.Count > 0 Then
				Dim iter = From dr In dtCustomResources Where dr("ResourceName").Equals(pResName) Select SystemGlobals.ConvString(dr("ResourceString"))
				strResourceName = iter.FirstOrDefault()

				If strResourceName Is Nothing Then strResourceName = ""
			End If

			If strResourceName = "" And Not dtLocaleResources Is Nothing AndAlso dtLocaleResources.Rows.Count > 0 Then
				'check the locale resources
				Dim iter = From dr In dtLocaleResources Where dr("ResourceName").Equals(pResName) Select SystemGlobals.ConvString(dr("ResourceString"))
				strResourceName = iter.FirstOrDefault()
				If strResourceName Is Nothing Then strResourceName = ""
			End If
		Catch ex As Exception
               SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResources LookupCustomResource", eErrorLevel.Low, "", False, 0)
               strResourceName = ""
           End Try
		Return strResourceName
	End Function

       ''' <summary>
       ''' Keys are listed from the "en" resource set, but GetItem fetches each value under the
       ''' current UI culture, so the values may be localized.
       ''' </summary>
       Public Shared Function GetMyResourcesDictionary() As Dictionary(Of String, Object)
           Dim resourcesDict As New Dictionary(Of String, Object)

           Dim rs As IDictionaryEnumerator = My.Resources.ResourceManager.GetResourceSet(New CultureInfo("en"), True, True).GetEnumerator()

           Dim resourcesKeys As List(Of String) = New List(Of String)

           Do While rs.MoveNext()
               resourcesKeys.Add(rs.Key.ToString())
           Loop

           For Each key As String In resourcesKeys
               resourcesDict.Add(key, GetItem(key))
           Next

           resourcesKeys = Nothing

           Return resourcesDict
       End Function

	''' <summary>
	''' Returns Nothing when no resource has this name.
	''' </summary>
	Public Shared Function GetItem(resourceName As String) As Object
		Return My.Resources.ResourceManager.GetObject(resourceName)
	End Function

End Class
