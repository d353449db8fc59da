' Shows, for each customer and stock code, the forecast quantity and the available quantity in
' every week of a chosen range. Load fills the week and customer combos while a loading flag makes
' FillGrid exit at once. The Fill button runs FillGrid, which builds a three-row fixed header with
' two columns per week and stores the customer selection in TEMP_Selected under the user ID. It
' then runs QRY_CustomerAvailability and puts each result into the week whose start date covers
' its DateRequired. Owner drawing marks the right edge of each Available column.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports C1.Win.C1FlexGrid

Public Class frmCustomerAvailability
	''' <summary>
	''' Set during Load so that FillGrid does nothing while the combos are still being filled.
	''' </summary>
	Private blnIsLoading As Boolean = False
	Private WeekFrom As clsWeekNoCombo
	Private WeekTo As clsWeekNoCombo

#Region "Form Events"
	Private Sub frmCustomerAvailability_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			AppGlobals.InitialiseModule()
			blnIsLoading = True
			WeekFrom = New clsWeekNoCombo(cboWeekFrom)
			WeekTo = New clsWeekNoCombo(cboWeekTo)
			WeekFrom.Fill()
			WeekTo.Fill()
			WeekFrom.SelectCurrentWeek()
			' The To week defaults to two entries after the From week, which gives a three-week
			' range.
			cboWeekTo.SelectedIndex = cboWeekFrom.SelectedIndex + 2
			FormatGrid(flexForecast, True, False, True)
			flexForecast.AllowEditing = False
			flexForecast.DrawMode = DrawModeEnum.OwnerDraw
			FillCustomerCombo(cboCustomer, False, True)
			blnIsLoading = False
			cboCustomer.SelectedIndex = 0
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "frmCustomerAvailability_Load", eErrorLevel.low)
		End Try
	End Sub
#End Region

#Region "FillGrid"
	Private Sub FillGrid()
		Dim dtr As SqlDataReader = Nothing
		Dim intWeeks As Integer
		Dim str As String
		Dim datTemp As Date
		Dim intColStart As Integer
		Dim rowAttribute As C1.Win.C1FlexGrid.Row
		Dim rowHeader1 As C1.Win.C1FlexGrid.Row
		Dim rowHeader2 As C1.Win.C1FlexGrid.Row
		Dim intWeek As Integer
		Dim crQtyTop As CellRange
		Dim crAvailTop As CellRange
		Dim intCol As Integer
		Dim ex As SqlException
		Dim exGen As Exception

		If blnIsLoading Then Exit Sub
		If cboCustomer.SelectedIndex = -1 Then Exit Sub
		' A reversed range becomes a single week by moving To up to From.
		If cboWeekFrom.SelectedIndex > cboWeekTo.SelectedIndex Then cboWeekTo.SelectedIndex = cboWeekFrom.SelectedIndex
		flexForecast.Rows.Count = 0
		Try
			Dim cmd As SqlCommand
			Hourglass(True)
			' The index difference is used as the week count. For example, From index 10 and To
			' index 12 give 3 weeks and 3*2+4 = 10 columns.
			intWeeks = cboWeekTo.SelectedIndex - cboWeekFrom.SelectedIndex + 1
			With flexForecast
				.Redraw = False
				.Clear()
				.Rows.Count = 0
				' Column 0 holds the hidden CustomerID, 1 the name, 2 the hidden StockCodeID and 3
				' the stock code. Each week then takes a Forecast/Available pair starting at
				' 4+week*2, so week 2 starts at column 8.
				.Cols.Count = intWeeks * 2 + 4
				.Cols(0).Visible = False
				.Cols(2).Visible = False
				.AllowMerging = AllowMergingEnum.FixedOnly
				'Attribute Header
				rowHeader1 = .Rows.Add
				rowHeader1(3) = myCaptions.ReadCaption(eCaptions.Attribute)
				rowHeader1.AllowMerging = True
				rowHeader1.TextAlignFixed = TextAlignEnum.CenterCenter
				'Totals Header
				rowHeader2 = .Rows.Add
				rowHeader2(3) = myCaptions.ReadCaption(eCaptions.Totals)
				rowHeader2.AllowMerging = True
				rowHeader2.TextAlignFixed = TextAlignEnum.CenterCenter
				.Cols(3).TextAlignFixed = TextAlignEnum.RightCenter
				'Normal Header
				rowAttribute = .Rows.Add
				rowAttribute(1) = myCaptions.ReadDBCaption("CustomerName")
				rowAttribute(3) = myCaptions.ReadDBCaption("StockCode")
				For intWeek = 0 To intWeeks - 1
					datTemp = WeekFrom.StartDate.AddDays(intWeek * 7)
					intColStart = 4 + intWeek * 2
					' Row 0 shows the week number and row 1 the week start date. The fill loop
					' below reads row 1 back to match result dates.
					crQtyTop = .GetCellRange(0, intColStart, 0, intColStart + 1)
					crAvailTop = .GetCellRange(1, intColStart, 1, intColStart + 1)
					crQtyTop.Data = GetWeekNo(datTemp)
					crAvailTop.Data = datTemp
					rowAttribute(intColStart) = myCaptions.ReadCaption(eCaptions.Forecast)
					rowAttribute(intColStart + 1) = myCaptions.ReadCaption(eCaptions.Available)
					.Cols(intColStart).DataType = GetType(Decimal)
					.Cols(intColStart).Format = NumberFormat(0)
					.Cols(intColStart).TextAlignFixed = TextAlignEnum.CenterCenter
					.Cols(intColStart + 1).DataType = GetType(Decimal)
					.Cols(intColStart + 1).Format = NumberFormat(0)
					.Cols(intColStart + 1).TextAlignFixed = TextAlignEnum.CenterCenter
				Next
				.Cols.Frozen = 4
				.Rows.Fixed = 3
				'Fill initial data.
				str = "DELETE FROM TEMP_Selected WHERE (UserID = " & UserGlobals.gUserID & ")"
				cmd = New SqlCommand(str, PMdb.cnn)
				cmd.ExecuteNonQuery()
				' Index 0 inserts every customer from VW_Customer, and any other index inserts
				' only the chosen one. The subtotal step below uses the same test.
				If cboCustomer.SelectedIndex <= 0 Then
					str = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) SELECT CustomerID, CustomerName, " & gUserID & " AS UserID FROM VW_Customer"
				Else
					str = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) SELECT " & cboCustomer.ID & " AS SupplierID, @SelectedText AS SupplierName, " & gUserID & " AS UserID"
					' The parameter goes on the same command; the DELETE already ran without
					' parameters, so only the INSERT uses it.
					cmd.Parameters.AddWithValue("@SelectedText", cboCustomer.Text)
				End If
				cmd.CommandText = str
				cmd.ExecuteNonQuery()
				cmd = New SqlCommand
				With cmd
					.Connection = PMdb.cnn
					.CommandType = CommandType.StoredProcedure
					.CommandText = "QRY_CustomerAvailability"
					' The timeout is the ConnectionTimeout setting plus 60 seconds.
					.CommandTimeout = CInt(mySettings.OptionValue("ConnectionTimeout") + 60)
					.Parameters.Add(New SqlParameter("@UserID", gUserID))
					.Parameters.Add(New SqlParameter("@DateFrom", WeekFrom.StartDate))
					.Parameters.Add(New SqlParameter("@DateTo", WeekTo.EndDate))
				End With
				dtr = cmd.ExecuteReader
				If dtr.HasRows Then
					Do While dtr.Read
						rowAttribute = Nothing
						' Rows already added are searched for the same CustomerID and StockCodeID,
						' so all the weeks for one pair land on a single row.
						If .Rows.Count > .Rows.Fixed Then
							For intRow As Integer = .Rows.Fixed To .Rows.Count - 1
								If .GetData(intRow, 0) = dtr("CustomerID") And .GetData(intRow, 2) = dtr("StockCodeID") Then
									rowAttribute = .Rows(intRow)
									Exit For
								End If
							Next
						End If
						If rowAttribute Is Nothing Then
							rowAttribute = .Rows.Add
							rowAttribute(0) = dtr("CustomerID")
							rowAttribute(1) = dtr("CustomerName")
							rowAttribute(2) = dtr("StockCodeID")
							rowAttribute(3) = dtr("StockCode")
						End If
						datTemp = dtr("DateRequired")
						' The loop steps by 2 over the Forecast columns. A week matches when its
						' start is on or before DateRequired and start+6 is on or after it: a
						' start of 1 Mar with DateRequired 5 Mar matches. A date before a column's
						' start cannot match any later column, so the loop ends. Dates outside the
						' range are not written, and a second result for the same pair and week
						' overwrites the first.
						For intCol = .Cols.Frozen To .Cols.Count - 1 Step 2
							If .GetData(1, intCol) <= datTemp And _
								DateAdd(DateInterval.Day, 6, CDate(.GetData(1, intCol))) >= datTemp Then
								rowAttribute(intCol) = dtr("TotalQuantity")
								' A null TotalAvailable shows as zero, while TotalQuantity is
								' written as it comes.
								rowAttribute(intCol + 1) = NullToZero(dtr("TotalAvailable"))
							ElseIf datTemp < .GetData(1, intCol) Then
								Exit For
							End If
						Next
					Loop
				End If
				dtr.Close()
				'Add subtotals.
				.Tree.Style = TreeStyleFlags.Complete
				.Tree.Column = 1
				.AllowMerging = CType(12, AllowMergingEnum)
				For intColStart = 4 To .Cols.Count - 1
					If cboCustomer.SelectedIndex <= 0 Then .Subtotal(AggregateEnum.Sum, 0, -1, intColStart, myCaptions.ReadCaption(eCaptions.Total))
					.Subtotal(AggregateEnum.Sum, 1, 1, intColStart)
				Next
				.AutoSizeCols()
				.Col = 0
			End With
		Catch e1 As SqlException
			ex = e1
			ErrLog.WriteToErrLog(ex, "frmCustomerAvailability FillGrid SqlException", eErrorLevel.medium)
		Catch e1 As Exception
			exGen = e1
			ErrLog.WriteToErrLog(exGen, "frmCustomerAvailability FillGrid", eErrorLevel.low)
		Finally
			' Closes a reader left open by an exception, then restores drawing and the cursor
			' whether or not filling succeeded.
			If Not dtr Is Nothing Then
				If Not dtr.IsClosed Then dtr.Close()
			End If
			flexForecast.Redraw = True
			Hourglass(False)
		End Try
	End Sub
#End Region

#Region "Grid Events"
	Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
		Me.Close()
	End Sub

	Private Sub flexForecast_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles flexForecast.OwnerDrawCell
		If flexForecast.Rows.Count > 1 Then
			' Only columns whose row 2 caption is Available get the line.
			If flexForecast.GetData(2, e.Col) <> myCaptions.ReadCaption(eCaptions.Available) Then Exit Sub
		Else
			Exit Sub
		End If
		' The default cell is drawn first, then a 1-pixel line on its right edge separates week
		' pairs.
		e.DrawCell()
		With e.Graphics
			Dim r As Rectangle = e.Bounds
			r.X = r.Right - 1
			r.Width = 1
			.FillRectangle(Brushes.MidnightBlue, r)
		End With
	End Sub
#End Region

	''' <summary>
	''' The grid is refilled only when this button is pressed.
	''' </summary>
	Private Sub btnFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFill.Click
		FillGrid()
	End Sub
End Class
