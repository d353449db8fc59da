' Resolves display text in two layers: overrides from the PM_UserCaptions table win, and strings
' embedded as assembly resources are the fallback. LoadUserCaptions fills one DataTable that every
' lookup filters in memory, so it has to succeed over an open connection before any override takes
' effect; until then lookups fall through to the resources. CaptionType 3 rows carry per-form
' control settings, applied by LookupFormCaptions and checked by ValidateMandatoryFields, while
' types 2 and 1 serve ReadCaption and ReadDBCaption. Errors are logged and swallowed rather than
' raised to callers.
Imports System.Resources
Imports System.Reflection

Public Class clsCaptions

    Public rm As ResourceManager
    Public rmdb As ResourceManager
    ''' <summary>
    ''' Override rows from LoadUserCaptions; this stays Nothing until that succeeds, and every
    ''' lookup treats Nothing as having no overrides.
    ''' </summary>
    Public dtUserCaptions As DataTable

	''' <summary>
	''' With no name, the common Captions resource set of this assembly is used. A non-empty name
	''' needs its assembly, because ResourceManager rejects Nothing; that failure is logged and
	''' leaves both rm and rmdb unset.
	''' </summary>
	Sub New(Optional ByVal CaptionsName As String = "", Optional ByVal assm As [Assembly] = Nothing)
		Try

			If CaptionsName = "" Then
				rm = New ResourceManager("Lanvalor.TT.Common.Captions", Me.GetType.Assembly)
			Else
				rm = New ResourceManager(CaptionsName, assm)
			End If

			'used for language ID 1 (Database)
			rmdb = New ResourceManager("Lanvalor.TT.Common.DBCaptions", Me.GetType.Assembly)
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsCaptions.New", eErrorLevel.High, "", False)
		End Try
	End Sub

	''' <summary>
	''' Loads override rows for the current culture plus culture-neutral rows with a NULL LCID,
	''' skipping rows whose RecordStatus is 201 or higher. For LCID 2057, sorting descending puts
	''' the 2057 rows ahead of the NULL ones, because SQL Server sorts NULL lowest.
	''' LookupUserCaption takes the first match, so the culture-specific caption wins.
	''' </summary>
	Public Sub LoadUserCaptions()
		Try
			Dim strSQL As String
			Dim cmd As SqlClient.SqlCommand

            ' Without a usable connection, dtUserCaptions keeps whatever it held before.
            If PMdb.cnn Is Nothing Then Exit Sub

            If PMdb.OpenConnection(True) = False Then Exit Sub

            'Now use LCID which combines captions for the locale and the language.
            strSQL = "SELECT * FROM PM_UserCaptions WHERE (LCID = " & gCurrentCulture.LCID & " OR LCID IS NULL) AND (RecordStatus < 201) ORDER BY LCID DESC"

            cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
            dtUserCaptions = OpenDataTable(cmd)

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsCaptions.LoadUserCaptions", eErrorLevel.Medium, "", False)
		End Try

	End Sub

	'S113 v8.4 - look up a caption for a partiular type and resource id - only for text boxes etc, NOT information captions
	Public Function LookupUserCaption(ByVal pType As Integer, ByVal pResName As String) As String
		' Returns the UserCaption of the first row matching the type and resource name. For
		' example, type 2 and C_0012 filter on CaptionType = 2 AND ResourceID = 'C_0012'. The
		' result is empty when nothing is loaded, nothing matches or the filter fails, and callers
		' read empty as no override.
		Dim dr() As DataRow
		LookupUserCaption = ""

		Try

			If dtUserCaptions Is Nothing = False Then
				If dtUserCaptions.Rows.Count > 0 Then
					dr = dtUserCaptions.Select("CaptionType = " & pType & " AND ResourceID = '" & pResName & "'")
					If dr.Length > 0 Then
                        LookupUserCaption = ConvString(dr(0)("UserCaption"))
                    End If
                End If
			End If

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsCaptions.LookupUserCaption", eErrorLevel.Low, "", False)
			LookupUserCaption = ""
		End Try
	End Function

    ''' <summary>
    ''' Focuses the first empty TextBox or unselected FlatComboBox among this form's Mandatory type
    ''' 3 rows for the module and returns False. Other control types and controls that cannot be
    ''' located are not checked.
    ''' </summary>
    Public Function ValidateMandatoryFields(ByVal strModule As String, ByVal frm As System.Windows.Forms.Form) As Boolean

        Dim ctrl As Control = Nothing, splitctrl As SplitContainer, sb As RentaRio.FlatComboBox

        ' Because the result starts True, no rows, unresolved controls or an exception all let
        ' validation pass.
        ValidateMandatoryFields = True
        Dim dr As DataRow, strcontrolName As String
        Dim controlArray() As String, rows() As DataRow = Nothing, icount As Integer

        Try
            If dtUserCaptions Is Nothing = False Then
                If dtUserCaptions.Rows.Count > 0 Then
                    rows = dtUserCaptions.Select("CaptionType = 3 AND FormName = '" & frm.Name & "' AND ModuleName = '" & strModule & "' AND Mandatory=1 ")
                End If
            End If

            If rows Is Nothing Then Exit Function
            If rows.Length = 0 Then Exit Function
            For Each dr In rows
                ctrl = Nothing
                strcontrolName = ConvString(dr("ControlName"))
                controlArray = strcontrolName.Split(";")
                ' ControlName is a semicolon-separated path from the form down to the control. For
                ' splMain;Panel2;txtName, Panel2 selects the split container's second panel,
                ' icount advances to 2 in the same pass, and txtName is looked up inside that
                ' panel. A name that is not found yields Nothing, which ends the walk and skips
                ' the row.
                If controlArray.Length > 1 Then
                    ctrl = frm.Controls(controlArray(0))
                    'no support for more than 3 levels 
                    For icount = 1 To controlArray.Length - 1
                        If TypeOf ctrl Is SplitContainer Then
                            splitctrl = CType(ctrl, SplitContainer)
                            If controlArray(icount) = "Panel1" Then
                                ctrl = splitctrl.Panel1
                            ElseIf controlArray(icount) = "Panel2" Then
                                ctrl = splitctrl.Panel2
                            End If
                            'if the number of dimensions is greater, we need to go on
                            If controlArray.Length > icount + 1 Then icount = icount + 1
                        End If
                        If ctrl Is Nothing Then Exit For
                        ctrl = ctrl.Controls(controlArray(icount))
                    Next
                Else
                    ' A single name is searched only among the form's direct children, so a nested
                    ' control needs its full path.
                    ctrl = frm.Controls(controlArray(0))
                End If

                If ctrl Is Nothing = False Then
                    If TypeOf ctrl Is TextBox Then
                        If ctrl.Text = "" Then
                            ValidateMandatoryFields = False
                            ctrl.Focus()
                            Exit Function
                        End If

                    ElseIf TypeOf ctrl Is RentaRio.FlatComboBox Then
                        sb = CType(ctrl, RentaRio.FlatComboBox)
                        If sb.SelectedIndex < 0 Then
                            ValidateMandatoryFields = False
                            ctrl.Focus()
                            Exit Function
                        End If

                    End If

                End If
            Next

        Catch ex As Exception
            errorLog.WriteToErrLog(ex, "clsResources LookupFormCaptions", eErrorLevel.Low, "", False)
        End Try

    End Function


    ''' <summary>
    ''' Applies each type 3 row for this form and module to the control its path locates. The path
    ''' is walked as in ValidateMandatoryFields. Text is replaced only when UserCaption is not null,
    ''' while Visible and Enabled are always set from the row.
    ''' </summary>
    Public Sub LookupFormCaptions(ByVal strModule As String, ByVal frm As System.Windows.Forms.Form)

        Dim ctrl As Control = Nothing, splitctrl As SplitContainer
        Dim dr As DataRow, strcontrolName As String
        Dim controlArray() As String, rows() As DataRow = Nothing, icount As Integer

        Try

            If dtUserCaptions Is Nothing = False Then
                If dtUserCaptions.Rows.Count > 0 Then
                    rows = dtUserCaptions.Select("CaptionType = 3 AND FormName = '" & frm.Name & "' AND ModuleName = '" & strModule & "'")
                End If
            End If

            If rows Is Nothing Then Exit Sub
            If rows.Length = 0 Then Exit Sub

            For Each dr In rows
                ctrl = Nothing
                strcontrolName = ConvString(dr("ControlName"))
                controlArray = strcontrolName.Split(";")

                If controlArray.Length > 1 Then
                    ctrl = frm.Controls(controlArray(0))
                    'no support for more than 3 levels 
                    For icount = 1 To controlArray.Length - 1
                        If TypeOf ctrl Is SplitContainer Then
                            splitctrl = CType(ctrl, SplitContainer)
                            If controlArray(icount) = "Panel1" Then
                                ctrl = splitctrl.Panel1
                            ElseIf controlArray(icount) = "Panel2" Then
                                ctrl = splitctrl.Panel2
                            End If
                            'if the number of dimensions is greater, we need to go on
                            If controlArray.Length > icount + 1 Then icount = icount + 1
                        End If
                        If ctrl Is Nothing Then Exit For
                        ctrl = ctrl.Controls(controlArray(icount))
                    Next
                Else
                    ctrl = frm.Controls(controlArray(0))
                End If

                If ctrl Is Nothing = False Then
                    If IsNull(dr("UserCaption")) = False Then ctrl.Text = CStr(dr("UserCaption"))
                    ' CBool fails on a null flag, and the catch sits outside the loop, so any rows
                    ' after it are not applied.
                    ctrl.Visible = CBool(dr("ControlVisible"))
                    ctrl.Enabled = CBool(dr("ControlEnabled"))

                    If Not ctrl.Enabled Then System.Diagnostics.Debug.Print(ctrl.Name & " disabled")

                End If

            Next

        Catch ex As Exception
            errorLog.WriteToErrLog(ex, "clsResources LookupFormCaptions", eErrorLevel.Low, "", False)
        End Try

    End Sub

	''' <summary>
	''' Numeric names become keys padded to at least four digits, so 12 becomes C_0012 and 12345
	''' becomes C_12345. A type 2 override is tried first, then the resource set. A name found in
	''' neither is logged, and an empty string is returned.
	''' </summary>
	Public Function ReadCaption(ByVal ResName As String) As String
		ReadCaption = ""

		Try
			If IsNumeric(ResName) Then
                ResName = "C_" & Format(CInt(ResName), "0000")
			End If

			ReadCaption = LookupUserCaption(2, ResName)

            If ReadCaption = "" Then
                ' Concatenating with an empty string turns the Nothing that GetString returns for
                ' a missing key into an empty string.
                ReadCaption = ("" & rm.GetString(ResName))
                If ReadCaption = "" Then errorLog.WriteToErrLog(Nothing, "clsCaptions ReadCaption", eErrorLevel.Low, ResName & " not found!", False)
            End If

        Catch ex As Exception
			errorLog.WriteToErrLog(ex, "clsResources ReadCaption", eErrorLevel.Low, "", False)
		End Try
	End Function

	''' <summary>
	''' Tries a type 1 override, then the database resource set, without the numeric key conversion
	''' that ReadCaption does.
	''' </summary>
	Public Function ReadDBCaption(ByVal ResName As String) As String
		ReadDBCaption = ""

		Try
			'If the language ID is 1 (Database) then the text value comes from the database (MLString) and we look up DBCaptions
			ReadDBCaption = LookupUserCaption(1, ResName)
            If ReadDBCaption = "" Then ReadDBCaption = "" & rmdb.GetString(ResName)
		Catch ex As Exception
			errorLog.WriteToErrLog(ex, "clsResources ReadDBCaption", eErrorLevel.Low, "", False)
		Finally
			' This runs even after an exception, so an unresolved name comes back unchanged: with
			' no override or resource, Status returns Status.
			If ReadDBCaption = "" Then ReadDBCaption = ResName
		End Try
	End Function

End Class
