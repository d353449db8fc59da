' Shows suppliers in a tree grid where each cell edit is saved to the PM_Supplier table straight
' away, and a delete marks the record with a RecordStatus value. The Load handler works out the
' edit rights, fills the lookup dictionaries and then calls FillGrid, which binds those
' dictionaries to the grid columns as data maps. The order matters: the dictionaries must be
' filled before the columns are bound. FillGrid builds a parent/child tree from ParentSupplierID.
' AfterEdit writes only the edited column and then refreshes the supplier dictionary. KeyUp calls
' AfterEdit directly, so clearing a cell with the Delete key takes the same save path as a normal
' edit.
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports Lanvalor
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.GridFunctions

Public Class frmSupplierAdmin
	Inherits System.Windows.Forms.Form

#Region " Class Declarations "
	''' <summary>
	''' Each lookup maps a record ID to its display text and is attached to a grid column as its
	''' DataMap, so the grid stores IDs but shows text.
	''' </summary>
	Private cboCountry As ListDictionary = New ListDictionary
	Private cboCurrency As ListDictionary = New ListDictionary
	Private cboRegion As ListDictionary = New ListDictionary
	Private cboSupplier As ListDictionary = New ListDictionary
	Private cboTransfer As ListDictionary = New ListDictionary
	Private cboFarm As ListDictionary = New ListDictionary
	Private cboSupplierType As ListDictionary = New ListDictionary
	Private blnCanEdit As Boolean = True		'Flag to hold edit permissions on the current table
#End Region

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

#End Region

	Private Sub frmSupplierAdmin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			'----------------------------------------------------------------
			'Purpose: Initialise the form based on the user's access rights
			'----------------------------------------------------------------
			Dim Permission As New clsTablePermission(PMdb.cnn, "PM_Supplier")
			Dim sqlEx As SqlException
			Dim ex As Exception

			' The table permission comes first, and the screen flags are used only when the table
			' allows editing. For example, table edit True with blnScreenEdit False gives False;
			' table edit False leaves delete disabled whatever blnScreenDelete is.
			blnCanEdit = Permission.AllowEdit
			btnDelete.Enabled = blnCanEdit
			If blnCanEdit = True Then
				btnDelete.Enabled = blnScreenDelete
				blnCanEdit = blnScreenEdit
			End If
			FormatGrid(flexSuppliers, blnCanEdit, False, True)

			' These run before FillGrid because FillGrid assigns the dictionaries to columns; an
			' empty dictionary at that point gives a column with no text mapping.
			FillCountryCombo()
			FillRegionCombo()
			FillSupplierCombo()

			' A failure here is logged without stopping the load, and cboFarm stays empty, so
			' FillGrid hides the PMFarmID column.
			Try
				If myModules.ModuleInstalled(eModule.CommunityWorker) Then
					' The display text is the farmer name, followed by the farmer code in
					' parentheses when a code exists. The list is sorted by that same combined
					' text.
					cboFarm = PMdb.FillGridCombo("SELECT DISTINCT PMFarmerID, FarmerName + CASE WHEN FarmerCode IS NOT NULL THEN ' (' + FarmerCode + ')' ELSE '' END AS Farmer FROM VW_CW_FarmInfo ORDER BY FarmerName + CASE WHEN FarmerCode IS NOT NULL THEN ' (' + FarmerCode + ')' ELSE '' END", 0)
				End If
			Catch sqlEx
				ErrLog.WriteToErrLog(sqlEx, "frmSupplierAdmin_Load SqlException Farms", eErrorLevel.high, "", False)
			Catch ex
				ErrLog.WriteToErrLog(ex, "frmSupplierAdmin_Load Farms", eErrorLevel.medium, "", False)
			End Try

			FillGrid()

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "frmSupplierAdmin_Load", eErrorLevel.high, "", False)
		End Try

	End Sub

	Private Sub frmSupplierAdmin_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		'--------------------------------
		' Justification for the buttons.
		'--------------------------------
		On Error Resume Next

		' The button group sits 5 pixels from the right edge. For example, Width 800 with a
		' 100-wide group gives Left 695; with grpSuppliers.Left 10, the supplier group becomes 680
		' wide.
		grpButtons.Left = Me.Width - grpButtons.Width - 5
		grpSuppliers.Width = grpButtons.Left - grpSuppliers.Left - 5
		grpSuppliers.Height = Me.Height - grpSuppliers.Top - 5
	End Sub

	Private Sub frm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

		' Runs every time the form regains focus, so column widths follow any data changed while
		' the form was inactive.
		Me.flexSuppliers.AutoSizeCols()

	End Sub

#Region " Data Entry Grid "

	''' <summary>
	''' Fills the country, currency and transfer-method dictionaries in that order. If an error
	''' occurs, any lists not yet reached keep their previous contents.
	''' </summary>
	Private Sub FillCountryCombo()
		Try
			Dim cmd As SqlCommand
			Dim rdr As SqlDataReader
			Dim sqlEx As SqlException
			Dim ex As Exception

			'-------------------------------------------------------------------
			' This function will just read the list of Countries in from the
			' database.
			'-------------------------------------------------------------------

			Hourglass(True)

			'Build the Country collection.....
			SQL = "SELECT * FROM APP_Country ORDER BY Country"
			cmd = New SqlCommand(SQL, PMdb.cnn)
			rdr = cmd.ExecuteReader

			cboCountry.Clear()
			While rdr.Read()
				' ListDictionary.Add throws on a repeated key, so a duplicate ID ends the fill at
				' that point and the error is logged.
				cboCountry.Add(rdr("CountryID"), rdr("Country"))
			End While
			rdr.Close()

			'Build the Currency collection.....
			SQL = "SELECT * FROM APP_Currency ORDER BY CurrencyCode"
			cmd = New SqlCommand(SQL, PMdb.cnn)
			rdr = cmd.ExecuteReader

			cboCurrency.Clear()
			While rdr.Read()
				' The text shows the currency code followed by the currency name in parentheses.
				cboCurrency.Add(rdr("CurrencyID"), rdr("CurrencyCode") & " (" & rdr("Currency") & ")")
			End While
			rdr.Close()

			'Build the Transfer Method collection.....
			SQL = "SELECT * FROM APP_TransferMethod ORDER BY ListIndex"
			cmd = New SqlCommand(SQL, PMdb.cnn)
			rdr = cmd.ExecuteReader

			cboTransfer.Clear()
			While rdr.Read()
				' The display text comes from the caption resource named by ResourceID, and the
				' order follows ListIndex rather than the text.
				cboTransfer.Add(rdr("TransferMethodID"), myCaptions.ReadCaption(CStr(rdr("ResourceID"))))
			End While
			rdr.Close()

			Hourglass(False)

		Catch sqlEx As SqlException
			ErrLog.WriteToErrLog(sqlEx, "frmSupplierAdmin FillCountryCombo SqlException", eErrorLevel.medium, "", False)
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "frmSupplierAdmin FillCountryCombo", eErrorLevel.medium, "", False)
		End Try

	End Sub

	Private Sub FillRegionCombo()
		Try
			Dim cmd As SqlCommand
			Dim rdr As SqlDataReader
			Dim sqlEx As SqlException
			Dim ex As Exception

			'-------------------------------------------------------------------
			' This function will just read the list of Regions in from the
			' database.
			'-------------------------------------------------------------------

			Hourglass(True)

			'Build the Region collection.....
			SQL = "SELECT * FROM PM_Region WHERE (RecordStatus < 201) ORDER BY RegionName"
			cmd = New SqlCommand(SQL, PMdb.cnn)
			rdr = cmd.ExecuteReader

			cboRegion.Clear()
			' Key 0 carries the default caption so that an empty region has an entry to show.
			' AfterEdit turns 0 back into Nothing before saving.
			cboRegion.Add(0, myCaptions.ReadCaption(CStr(eCaptionList.Default)))
			While rdr.Read()
				cboRegion.Add(rdr("RegionID"), rdr("RegionName"))
			End While
			rdr.Close()

			Hourglass(False)

		Catch sqlEx As SqlException
			ErrLog.WriteToErrLog(sqlEx, "frmSupplierAdmin FillRegionCombo SqlException", eErrorLevel.medium, "", False)
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "frmSupplierAdmin FillRegionCombo", eErrorLevel.medium, "", False)
		End Try

	End Sub

	''' <summary>
	''' Also called after every save in AfterEdit. The same dictionary instances are cleared and
	''' refilled, so the columns already bound to them see the new lists.
	''' </summary>
	Private Sub FillSupplierCombo()
		Try
			Dim cmd As SqlCommand
			Dim rdr As SqlDataReader
			Dim sqlEx As SqlException
			Dim ex As Exception

			'--------------------------------------------------------------------------
			' This function will load the supplier combo collection.
			'--------------------------------------------------------------------------

			Hourglass(True)

			'Build the Supplier collection.....
			SQL = "SELECT * FROM PM_Supplier WHERE (RecordStatus < 201) ORDER BY SupplierName"
			cmd = New SqlCommand(SQL, PMdb.cnn)
			rdr = cmd.ExecuteReader

			cboSupplier.Clear()
			' The 0 entry stands for no parent. AfterEdit stores a 0 parent as Nothing.
			cboSupplier.Add(0, myCaptions.ReadCaption(CStr(eCaptionList.Default)))
			While rdr.Read()
				cboSupplier.Add(rdr("SupplierID"), rdr("SupplierName"))
			End While
			rdr.Close()

			'Build the Supplier Type collection.....
			SQL = "SELECT * FROM APP_SupplierType ORDER BY ListIndex"
			cmd = New SqlCommand(SQL, PMdb.cnn)
			rdr = cmd.ExecuteReader

			With cboSupplierType
				.Clear()
				While rdr.Read()
					.Add(rdr("SupplierTypeID"), myCaptions.ReadCaption(CStr(rdr("ResourceID"))))
				End While
			End With
			rdr.Close()

			Hourglass(False)

		Catch sqlEx As SqlException
			ErrLog.WriteToErrLog(sqlEx, "frmSupplierAdmin FillSupplierCombo SqlException", eErrorLevel.medium, "", False)
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "frmSupplierAdmin FillSupplierCombo", eErrorLevel.medium, "", False)
		End Try

	End Sub

	''' <summary>
	''' Rebuilds the whole grid, with the columns taken from the reader's schema. Row 0 holds the
	''' headings and each later row is a supplier node.
	''' </summary>
	Private Sub FillGrid()
		Dim rdr As SqlDataReader = Nothing
		Dim cmd As SqlCommand
		Dim i As Integer
		Dim r As C1.Win.C1FlexGrid.Row
		Dim x As Integer
		Dim nd As C1.Win.C1FlexGrid.Node
		Dim sqlEx As SqlException
		Dim ex As Exception

		'------------------------------------------------------
		'Purpose: This routine fills the grid
		'------------------------------------------------------
		Try
			Hourglass(True)

			'Build the SQL string.....
			SQL = "SELECT SupplierID, SupplierCode, SupplierName, ParentSupplierID, SupplierLevel, " & _
				"Address1, Address2, Address3, Address4, Postcode, RegionID, CountryID, " & _
				"EMail, Telephone, Fax, ERPCode, SupplierTypeID, CurrencyID, " & _
				"PMFarmID, TransferMethod, DefaultRequiredTime, Hide " & _
				"FROM PM_Supplier WHERE (RecordStatus < 201) ORDER BY SupplierName"
			' Code elsewhere uses column positions from this SELECT order: 0 is SupplierID, 1
			' SupplierCode, 2 SupplierName, 3 ParentSupplierID, and the last column is Hide.
			cmd = New SqlCommand(SQL, PMdb.cnn)
			rdr = cmd.ExecuteReader

			With flexSuppliers
				.Redraw = False
				.Clear()

				'Set the number of columns in the grid
				.Rows.Count = 0
				.Cols.Count = rdr.FieldCount
				r = .Rows.Add

				'Load the column headings from the database
				For i = 0 To rdr.FieldCount - 1
					' Name and UserData both keep the raw field name. AfterEdit, KeyUp and
					' ValidateEdit use it to map a column back to its database field.
					r.Item(i) = myCaptions.ReadDBCaption(rdr.GetName(i))
					.Cols(i).Name = rdr.GetName(i)
					.Cols(i).UserData = rdr.GetName(i)
					.Cols(i).DataType = rdr.GetFieldType(i)
					Select Case .Cols(i).UserData.ToString()
						Case "SupplierID", "SupplierLevel"	'** DO NOT SHOW THESE **
							.Cols(i).Visible = False
						Case "SupplierName"
							' SupplierName is at index 2, so the first three columns stay frozen
							' when the grid scrolls sideways.
							.Cols.Frozen = i + 1
						Case "ParentSupplierID"
							.Cols(i).DataMap = cboSupplier
						Case "RegionID"
							.Cols(i).DataMap = cboRegion
						Case "CountryID"
							.Cols(i).DataMap = cboCountry
						Case "CurrencyID"
							.Cols(i).DataMap = cboCurrency
						Case "PMFarmID"
							' The column is shown only when the farm query ran and returned rows.
							If cboFarm.Count = 0 Then
								.Cols(i).Visible = False
							Else
								.Cols(i).Visible = True
								.Cols(i).DataMap = cboFarm
							End If
						Case "TransferMethod"
							.Cols(i).DataMap = cboTransfer
						Case "DefaultRequiredTime"
							.Cols(i).EditMask = LocalizationFunctions.TimeMask
							.Cols(i).Format = LocalizationFunctions.TimeFormat
						Case "Hide"
							' The data type is overridden so that the stored value is handled as a
							' Boolean cell.
							.Cols(i).DataType = GetType(Boolean)
						Case "SupplierTypeID"
							.Cols(i).DataMap = cboSupplierType
					End Select
				Next

				'Set fixed dimensions to 1
				.Rows.Fixed = 1

				'Set the tree column and try out a different tree style......
				.Tree.Column = 1
				' The tree lines are drawn in column 1, SupplierCode.
				.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf

				'Load the grid
				If rdr.HasRows Then
					' Every supplier is first added as a level-0 node, copying the fields by
					' position.
					While rdr.Read()
						r = .Rows.Add
						r.IsNode = True

						For i = 0 To rdr.FieldCount - 1
							r.Item(i) = rdr.Item(i)
						Next
						r.Node.Level = 0
					End While

					'Get the parent nodes
					'--------------------
GetParents:
					' Each pass looks for a level-0 row whose ParentSupplierID is numeric, finds
					' the row whose ID matches it, and moves the child under that row. It then
					' restarts from the top, because Move reorders the rows. A moved row has level
					' 1 or more and is skipped later. A row whose parent is not in the grid stays
					' at level 0. For example, ID 7 with parent 5 is moved under row 5 at level 1.
					For x = 1 To .Rows.Count - 1
						r = .Rows.Item(x)
						If IsNumeric(r.Item(3)) And r.Node.Level = 0 Then
							For i = 1 To .Rows.Count - 1
								If .Item(i, 0) = r.Item(3) Then
									nd = .Rows.Item(i).Node
									r.Node.Move(C1.Win.C1FlexGrid.NodeMoveEnum.ChildOf, nd)
									r.Node.Level = nd.Level + 1
									GoTo GetParents
								End If
							Next
						End If
					Next
				End If

				' A blank level-0 row is added at the bottom for new entries. The last column,
				' Hide, is set to 0 so it starts as false.
				If blnScreenAdd Then
					r = .Rows.Add
					r.IsNode = True
					r.Node.Level = 0
					r.Item(.Cols.Count - 1) = 0
				End If

				.AutoSizeCols()
			End With

		Catch sqlEx
			ErrLog.WriteToErrLog(sqlEx, "frmSupplierAdmin FillGrid SqlException", eErrorLevel.high, "", False)
		Catch ex
			ErrLog.WriteToErrLog(ex, "frmSupplierAdmin FillGrid", eErrorLevel.medium, "", False)
		Finally
			' Runs after an error as well, so the reader is closed and drawing is turned back on.
			If Not rdr Is Nothing Then
				If Not rdr.IsClosed Then rdr.Close()
			End If
			flexSuppliers.Redraw = True
			Hourglass(False)
		End Try

	End Sub

	Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
		'-------------------------------------------------------------------------
		' Justification for the Close button.
		'-------------------------------------------------------------------------

		Common.SystemGlobals.Forms.Remove(Me)

	End Sub

	''' <summary>
	''' Only the edited column is added to ColList, so the cells tidied above are saved only when
	''' that column is the one edited.
	''' </summary>
	Private Sub flexSuppliers_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSuppliers.AfterEdit
		'-------------------------------------------------------------------------
		'Purpose:	This procedure saves the edited cell to the database.
		'
		'The concept is to build a row's data into a column list
		'and then either update or insert based on the value of the key.
		'If we insert, then the key is set to the new value from
		'the database.
		'-------------------------------------------------------------------------
		Try
			With flexSuppliers
				Dim i As Integer
				Dim Cmd As SqlCommand
				Dim ColList As clsColumnList
				Dim sKey As String
				Dim intFarm As Integer
				Dim intRow As Integer
				Dim strPresent As String
				Dim r As C1.Win.C1FlexGrid.Row

				.AutoSizeCol(e.Col, 2)

				'Create a new table update object
				'--------------------------------
				ColList = New clsColumnList("PM_Supplier")

				' A parent of 0, which is the default entry, or a parent equal to the row's own ID
				' is cleared. A supplier is therefore never saved as its own parent.
				If NullToZero(.Item(e.Row, "ParentSupplierID"), 0) = 0 Then
					.Item(e.Row, "ParentSupplierID") = Nothing
				ElseIf NullToZero(.Item(e.Row, "ParentSupplierID"), 0) = NullToZero(.Item(e.Row, "SupplierID"), 0) Then
					.Item(e.Row, "ParentSupplierID") = Nothing
				End If
				If NullToZero(.Item(e.Row, "RegionID"), 0) = 0 Then .Item(e.Row, "RegionID") = Nothing

				'E-mail address may have multiple addresses: always separate them with commas.....
				If Not IsNull(.Item(e.Row, "EMail")) Then .Item(e.Row, "EMail") = Replace(CStr(.Item(e.Row, "EMail")), ";", ",")

				'Get the correct fieldname for the column
				'----------------------------------------
				sKey = .Cols(e.Col).UserData.ToString()
				' Telephone and Fax save an empty string instead of a null when cleared.
				Select Case sKey
					Case "DefaultRequiredTime"
						ColList.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col), True)
					Case "PMFarmID"
						'V5.1 - ENHANCEMENT - must not allow same farm to be assigned to more than one supplier
						intFarm = CInt(NullToZero(.Item(e.Row, e.Col), 0))
						intRow = CInt(NullToZero(.Item(e.Row, 0), 0))
						' Looks for any other supplier already holding this farm. For a new row
						' intRow is 0, so every existing supplier is checked. On a match, the user
						' sees that supplier's name and the cell is cleared, so the cleared value
						' is what gets saved.
						strPresent = PMdb.DLookup("SupplierName", "VW_Supplier", "PMFarmID=" & intFarm & " AND SupplierID <> " & intRow)
						If Not IsNull(strPresent) Then
							MessageBox.Show(myCaptions.ReadCaption("MSG_0087") & vbNewLine & strPresent, MyApp, _
								MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
							.Item(e.Row, e.Col) = DBNull.Value
						End If
						ColList.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col), False)
					Case "Telephone", "Fax"
						'V5.2 - let the user use any character(s) in the requested field
						ColList.AddFieldValue(CStr(.Cols(e.Col).UserData), NullToEmptyString(flexSuppliers.Item(e.Row, e.Col), ""), True)
					Case Else
						ColList.AddFieldValue(CStr(.Cols(e.Col).UserData), .Item(e.Row, e.Col), False)

				End Select

				' A positive key updates the existing record. Otherwise the row is inserted, but
				' only once a code or a name has been entered.
				If NullToZero(.Item(e.Row, 0), 0) > 0 Then
					'Existing Supplier....
					i = CInt(.Item(e.Row, 0))
					' When the parent column changes, the node is moved in the grid and
					' SupplierLevel is stored as the node level plus one. For example, a parent at
					' node level 0 puts the child at node level 1 and saves SupplierLevel 2. If
					' the parent is not found in the grid, nothing moves and no level is saved.
					If e.Col = 3 Then
						If IsNull(.Item(e.Row, 3)) Then
							.Rows(e.Row).Node.Level = 0
							ColList.AddFieldValue("SupplierLevel", 1, False)
						Else
							Dim x As Integer
							Dim nd As C1.Win.C1FlexGrid.Node
							For x = 1 To .Rows.Count - 1
								If .Item(x, 0) = .Item(e.Row, 3) Then
									nd = .Rows.Item(x).Node
									.Rows.Item(e.Row).Node.Move(C1.Win.C1FlexGrid.NodeMoveEnum.ChildOf, nd)
									.Rows.Item(e.Row).Node.Level = nd.Level + 1
									ColList.AddFieldValue("SupplierLevel", .Rows.Item(e.Row).Node.Level + 1, False)
									Exit For
								End If
							Next
						End If
					End If

					SQL = ColList.BuildUpdateCommand("SupplierID = " & i, True)
					Cmd = New SqlCommand(SQL, PMdb.cnn)
					Cmd.ExecuteNonQuery()

				ElseIf (Not IsNull(.Item(e.Row, 1)) Or Not IsNull(.Item(e.Row, 2))) Then
					'V2.6.0.3 - Not IsNull test added to prevent empty lines being added when navigating around the grid!
					'New record created
					'------------------
					ColList.AddFieldValue("SupplierLevel", 1, False)
					' The new ID is written into column 0, so later edits to this row update the
					' record instead of inserting again. Another blank row is then added for the
					' next entry.
					.Item(e.Row, 0) = ColList.ExecuteAppend(PMdb.cnn, "SupplierID")
					r = .Rows.Add()
					r.IsNode = True
					r.Node.Level = 0
					r.Item(.Cols.Count - 1) = 0
				End If

				' Reloads the lookup so that new or renamed suppliers appear in the parent
				' drop-down.
				FillSupplierCombo()
			End With

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "frmSupplierAdmin flexSuppliers_AfterEdit", eErrorLevel.serious, "", False)
		End Try

	End Sub

	Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
		'---------------------------------------------------------------------------
		' Justification for the Delete button.
		'---------------------------------------------------------------------------

		With flexSuppliers
			' Row 0 is the heading row, and rows without a saved ID have nothing to delete. The
			' confirmation defaults to No.
			If .Row > 0 AndAlso NullToZero(.Item(.Row, 0), 0) > 0 Then
				If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
					Dim ColList As New clsColumnList("PM_Supplier")
					' Every query in this form keeps only rows with RecordStatus below 201, so the
					' supplier disappears once FillGrid runs.
					ColList.AddFieldValue("RecordStatus", 201, False)
					ColList.ExecuteUpdate(PMdb.cnn, CStr("SupplierID = " & .Item(.Row, 0)), True)
					FillGrid()
				End If
			End If
		End With

	End Sub

	Private Sub flexSuppliers_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexSuppliers.KeyUp
		'---------------------------------------------------------------------------------------------------------------------
		' Pressing Delete on one of the lookup columns clears the value and saves the change.
		'---------------------------------------------------------------------------------------------------------------------

		If e.KeyCode = Keys.Delete And blnCanEdit Then
			With flexSuppliers
				Select Case .Cols(.Col).Name
					Case "ParentSupplierID", "PMFarmID", "CurrencyID", "CountryID"
						' Setting the value in code does not go through the cell editor, so the
						' save is started by calling AfterEdit directly. Only these four lookup
						' columns react to the Delete key.
						.SetData(.Row, .Col, Nothing, True)
						flexSuppliers_AfterEdit(sender, New C1.Win.C1FlexGrid.RowColEventArgs(.Row, .Col))
				End Select
			End With

		End If

	End Sub

	Private Sub flexSuppliers_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexSuppliers.ValidateEdit
		With flexSuppliers
			Select Case .Cols(e.Col).Name
				Case "SupplierCode", "SupplierName"
					' A value made only of spaces counts as blank. Cancelling keeps the blank
					' value from being committed, so AfterEdit never saves an empty code or name.
					If .Editor.Text.Trim = "" Then
						MessageBox.Show(myCaptions.ReadCaption("MSG_0100"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						e.Cancel = True
					End If
			End Select
		End With

	End Sub

#End Region

End Class
