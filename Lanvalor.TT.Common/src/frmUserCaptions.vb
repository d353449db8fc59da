' Shows and edits the user caption overrides stored in PM_UserCaptions for a chosen locale, with
' one grid per tab and one caption type per grid. A change of locale or tab first rebuilds
' cboCaptions, a sorted map from resource key to text, then points flexCurrent at the active grid
' and refills it from the database. Edits in the caption and DB grids either update the row by
' UserCaptionID or insert a new row. Delete marks a row with RecordStatus 201, which the load
' query filters out. On closing, captions are reloaded and a DMS sync procedure may run.
#Region " Imports "

Imports System.Data.SqlClient
Imports System.Globalization

#End Region
Public Class frmUserCaptions
    Inherits System.Windows.Forms.Form

#Region "Local storage"

	''' <summary>
	''' Resource key to caption text, filled in text order; ListDictionary keeps insertion order, so
	''' the ResourceID dropdown appears alphabetical.
	''' </summary>
	Private cboCaptions As Collections.Specialized.ListDictionary
    ''' <summary>
    ''' The grid of the selected tab, reassigned on each tab or locale change and read by the
    ''' delete, fill and edit code.
    ''' </summary>
    Dim flexCurrent As C1.Win.C1FlexGrid.C1FlexGrid = flexCaptions
#End Region

#Region "Form events"

	''' <summary>
	''' Errors are logged rather than thrown, so the form still closes; the hourglass is reset after
	''' the Try either way.
	''' </summary>
	Private Sub frmUserCaptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		Try
			SystemFunctions.Hourglass(True)
            'Reload user captions from database when leaving this form
            SystemGlobals.myCaptions.LoadUserCaptions()
            'Sync changes from Library to DMS
            If SystemGlobals.myModules.ModuleInstalled(eModule.DMS) Then
                ' The sync runs only when the connected database name does not start with "DMS".
                If Not SystemGlobals.PMdb.Database.StartsWith("DMS") Then
                    Dim cmdSyncCaptions As New SqlCommand("SP_SyncDMSUserCaptions", SystemGlobals.PMdb.cnn)
                    cmdSyncCaptions.ExecuteNonQuery()
                End If
            End If
        Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserCaptions_FormClosing", eErrorLevel.Medium, "", False)
		End Try

		SystemFunctions.Hourglass(False)

	End Sub

	Private Sub frmUserCaptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			Dim strSQL As String = "SELECT LCID, Description FROM APP_CountryLocales ORDER BY Description"
			' Preselects the locale of the current culture.
			SystemFunctions.FillComboSQL(Me.cboLocale, strSQL, True, SystemGlobals.gCurrentCulture.LCID)
			GridFunctions.FormatGrid(Me.flexCaptions, True, False, True)
			GridFunctions.FormatGrid(Me.flexDB, True, False, True)
			GridFunctions.FormatGrid(Me.flexForm, False, False, True)
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserCaptions_Load", eErrorLevel.Medium, "", False)
		End Try
	End Sub
	
#End Region

#Region "Form methods"
	Private Sub FillCaptionCombo()

		Try
            ' If the LCID has no StringCode, the thread's current culture is used instead.
            Dim strLocale As String = SystemGlobals.PMdb.DLookup("StringCode", "APP_CountryLocales", "LCID = " & cboLocale.ID)
            Dim ciLocale As CultureInfo 
			If strLocale <> "" Then
                ciLocale = New CultureInfo(strLocale)
            Else
                ciLocale = System.Threading.Thread.CurrentThread.CurrentCulture
            End If

			Dim sortedTable As New DataTable
			sortedTable.Columns.Add("Key", GetType(String))
			sortedTable.Columns.Add("Value", GetType(String))

			Dim rs As Resources.ResourceSet = Nothing
			' tabForm has no resource manager, so it exits here and leaves cboCaptions as it was.
			Select Case tbcCaptions.SelectedTab.Name
				Case "tabCaptions"
					' With tryParents True, a missing culture falls back to its parent cultures.
					rs = SystemGlobals.myCaptions.rm.GetResourceSet(ciLocale, True, True)
				Case "tabDB"
					rs = SystemGlobals.myCaptions.rmdb.GetResourceSet(ciLocale, True, True)
				Case Else
					Exit Sub
			End Select

			If Not rs Is Nothing Then
				Dim oEnum As System.Collections.IEnumerator = rs.GetEnumerator()
				Dim oDict As Collections.IDictionaryEnumerator = rs.GetEnumerator()
				Dim dict As Collections.DictionaryEntry
				While oDict.MoveNext
					dict = oDict.Current()
					Dim row As DataRow
					row = sortedTable.NewRow
					row("Key") = dict.Key
					row("Value") = dict.Value
					sortedTable.Rows.Add(row)
				End While
			End If
            ' Sorts by caption text, not by key: keys B="Apple" and A="Zebra" give B first.
            Dim foundRows() As DataRow = sortedTable.Select(Nothing, "Value ASC")
            'Create a new ListDictionary to hold the sorted values for static use.
            cboCaptions = New Collections.Specialized.ListDictionary
            cboCaptions.Clear()
            Dim i As DataRow
            For Each i In foundRows
                cboCaptions.Add(i.Item("Key"), i.Item("Value"))
            Next
        Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserCaptions FillCaptionCombo", eErrorLevel.Low, "", False)
		End Try
    End Sub

    ''' <summary>
    ''' Handles both locale and tab changes. FillCaptionCombo must run before FillCaptionGrid,
    ''' because the grid takes cboCaptions as the ResourceID DataMap.
    ''' </summary>
    Private Sub cboLocale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocale.SelectedIndexChanged, tbcCaptions.SelectedIndexChanged
        FillCaptionCombo()
        Select Case tbcCaptions.SelectedTab.Name
            Case "tabCaptions"
                flexCurrent = flexCaptions
            Case "tabDB"
                flexCurrent = flexDB
            Case Else
                flexCurrent = flexForm
        End Select
        FillCaptionGrid()
	End Sub

	Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
		Me.Close()
	End Sub

	Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
		With flexCurrent
			' Row 0 is the header and the last row is the blank entry row. With 5 rows, only rows
			' 1 to 3 can be deleted.
			If .Row > 0 And .Row < .Rows.Count - 1 Then
				If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0006"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
					Dim cl As New clsColumnList("PM_UserCaptions")
					cl.AddFieldValue("RecordStatus", 201, False)
					' Builds the WHERE from column 0's field name (UserCaptionID) and that row's
					' value. 201 matches the "RecordStatus < 201" filter in FillCaptionGrid, so
					' the row disappears on reload.
					cl.ExecuteUpdate(SystemGlobals.PMdb.cnn, .Cols(0).UserData & " = " & .Item(.Row, 0), True)
					.Rows.Remove(.Row)
				End If
			End If
		End With
	End Sub
	
	Private Sub FillCaptionGrid()
		Dim cmdSQL As SqlCommand
		Dim strSQL As String
		Dim rowMain As C1.Win.C1FlexGrid.Row
		Dim sdrCaptions As SqlDataReader = Nothing
		Try
			'Force cursor to an hourglass
			SystemFunctions.Hourglass(True)
			
			Select Case tbcCaptions.SelectedTab.Name
				Case "tabForm"
					' The form tab lists control-level settings. The other tabs filter by
					' CaptionType, taken from the grid's Tag.
					strSQL = "SELECT UserCaptionID, ModuleName, FormName, ControlName, UserCaption, ControlVisible, ControlEnabled FROM PM_UserCaptions WHERE (CaptionType = 3 AND RecordStatus < 201) AND (LCID = @LCID OR LCID IS NULL) ORDER BY UserCaption"
				Case Else
                    strSQL = "SELECT UserCaptionID, ResourceID, UserCaption FROM PM_UserCaptions WHERE (CaptionType = @CaptionType  AND RecordStatus < 201) AND (LCID = @LCID OR LCID IS NULL) ORDER BY UserCaption"
			End Select

			cmdSQL = New SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
			cmdSQL.Parameters.AddWithValue("@LCID", cboLocale.ID)
			cmdSQL.Parameters.AddWithValue("@CaptionType", flexCurrent.Tag)
			sdrCaptions = cmdSQL.ExecuteReader()

			With flexCurrent
                .Redraw = False
                ' The grid is rebuilt from the reader's schema, one column per field.
                .Clear()
				.Rows.Count = 0
				.Cols.Count = sdrCaptions.FieldCount
                rowMain = .Rows.Add()

                Dim i As Integer
                For i = 0 To sdrCaptions.FieldCount - 1
                    rowMain(i) = SystemGlobals.myCaptions.ReadDBCaption(sdrCaptions.GetName(i))
                    ' UserData keeps the raw column name, used later as the field name in updates.
                    .Cols(i).UserData = sdrCaptions.GetName(i)
                    Select Case .Cols(i).UserData.ToString()
                        Case "UserCaptionID"
                            ' The ID stays at column 0, hidden, where the delete and edit code
                            ' read it.
                            .Cols(i).Visible = False
                        Case "ResourceID"
                            'Use the sorted combo as a dropdown list
                            .Cols(i).DataMap = cboCaptions
                    End Select
                Next
                .Rows.Fixed = 1

                If sdrCaptions.HasRows Then
                    While sdrCaptions.Read()
                        rowMain = .Rows.Add()
                        For i = 0 To sdrCaptions.FieldCount - 1
                            rowMain(i) = sdrCaptions.Item(i)
                        Next
                    End While
                End If
                'Add an empty row to the end of the grid
                If cboLocale.SelectedIndex <> -1 And .AllowEditing Then
                    rowMain = .Rows.Add()
                End If
                .AutoSizeCols()
            End With
        Catch exSQL As SqlException
			SystemGlobals.ErrLog.WriteToErrLog(exSQL, "frmUserCaptions FillCaptionGrid SqlException", eErrorLevel.Low, "", False)
        Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserCaptions FillCaptionGrid", eErrorLevel.Low, "", False)
		Finally
			' Closes the reader and restores redraw and cursor even after an error.
			If Not sdrCaptions Is Nothing Then
				If Not sdrCaptions.IsClosed Then sdrCaptions.Close()
            End If
            flexCurrent.Redraw = True
            SystemFunctions.Hourglass(False)
		End Try
    End Sub
#End Region

#Region "Grid events"
	''' <summary>
	''' A positive ID in column 0 means the row exists, so only the edited column is written, by its
	''' UserData name. Otherwise a value in column 1 (ResourceID) triggers an insert of every filled
	''' column.
	''' </summary>
	Private Sub GridAfterEdit(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
		Try
            With flex
                'autosize the column that the user has just finished editing
                .AutoSizeCol(e.Col, 2)

                Dim clUserCaptions As New clsColumnList("PM_UserCaptions")
                ' Say a user types UserCaption first in the blank row: column 1 is empty, so
                ' nothing is saved. Choosing the ResourceID afterwards inserts both, because the
                ' loop below picks up column 2.
                If SystemFunctions.NullToZero(.Item(e.Row, 0), 0) > 0 Then
                    clUserCaptions.AddFieldValue(.Cols(e.Col).UserData, .Item(e.Row, e.Col), False)
                    clUserCaptions.ExecuteUpdate(SystemGlobals.PMdb.cnn, "UserCaptionID = " & .Item(e.Row, 0), True)
                ElseIf Not SystemFunctions.IsNull(.Item(e.Row, 1)) Then
                    ' With no locale ID above zero, LCID is left out of the insert.
                    If Me.cboLocale.ID > 0 Then
                        clUserCaptions.AddFieldValue("LCID", Me.cboLocale.ID, False)
                    End If
                    clUserCaptions.AddFieldValue("CaptionType", flexCurrent.Tag, False)
                    'Hold on, hold on just one gol-darned minute!
                    'Which resource key are we going to update?
                    clUserCaptions.AddFieldValue("ResourceID", .Item(e.Row, 1), False)
                    ' Column 1 was already added as ResourceID above, so only later columns that
                    ' hold a value are added.
                    Dim c As Integer
                    For c = 2 To .Cols.Count - 1
                        If Not SystemFunctions.IsNull(.Item(e.Row, c)) Then
                            clUserCaptions.AddFieldValue(.Cols(c).UserData, .Item(e.Row, c), False)
                        End If
                    Next
                    ' The new ID is written back into column 0, so later edits to this row update
                    ' instead of inserting again. Then a fresh blank row is added.
                    .Item(e.Row, 0) = clUserCaptions.ExecuteAppend(SystemGlobals.PMdb.cnn, "UserCaptionID")
                    .Rows.Add()
                End If
            End With
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "frmUserCaptions flex_AfterEdit", eErrorLevel.High, "", False)
		End Try
	End Sub
    ''' <summary>
    ''' Only flexCaptions and flexDB are wired here, so edits in flexForm don't pass through
    ''' GridAfterEdit.
    ''' </summary>
    Private Sub flex_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexCaptions.AfterEdit, flexDB.AfterEdit
        GridAfterEdit(sender, e)

    End Sub
#End Region

End Class
