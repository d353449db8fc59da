' Handles the multi-check part of the assessment form and a few related form tasks. Clicking a
' "Check" column header sets _currentCheckSuffix, which UpdateMultiCheckGrid then uses to
' recognise edits to that check's response, score and flag columns; other edits are sent to
' per-row handlers chosen by the row's DataSource. MultiCheckOverallConstraints turns the overall
' score into a QA flag using _assessmentConstraints. In the IncludeInSummary format, it takes the
' flag instead from the per-check rows of _dtMultiCheck, which are found by their Sys_Question
' value. The rest of the file opens the product profile report from the header lookups, sets up
' the comments tab and loads the localised captions.
#Region " Imports "

Imports System.Data.SqlClient
Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common.LocalizationFunctions
Imports Lanvalor.QC.Common.SQLFunctions
Imports Lanvalor.QC.Common.PDFFunctions
Imports System.Linq
Imports Lanvalor.QC.Common
Imports Infragistics.Win
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators
Imports DataType = Lanvalor.QC.Common.Enumerators.DataType

#End Region

Partial Public Class frmAssessment
	Inherits System.Windows.Forms.Form


	Private Sub gridMultiCheck_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridMultiCheck.MouseClick
		Try
			' Hit-tests the click point and walks up the UI element chain to a column header, so a
			' click anywhere else gives Nothing and is ignored.
			Dim header As UltraWinGrid.ColumnHeader = gridMultiCheck.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y)).GetContext(GetType(UltraWinGrid.ColumnHeader))

			If header IsNot Nothing Then
				If header.Caption.Contains("Check") Then
					' Takes the text from character index 6 onward as the check number; for
					' example, "Check 12" gives 12. Any other caption that contains "Check" but
					' has no number at that position throws, and the error is logged below.
					_currentCheckSuffix = CInt(header.Caption.Substring(6))
					' Moves the active cell to the first row of the clicked check's Response
					' column, so later edits land on that check.
					gridMultiCheck.ActiveCell = gridMultiCheck.Rows(0).Cells("Response_" & _currentCheckSuffix)
				End If
			End If

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "frmAssessment gridMultiCheck_MouseClick", eErrorLevel.medium, "", False, 0)
		End Try
	End Sub
	''' <summary>
	''' Returns Nothing when there is no usable selection. The top combo takes priority whenever it
	''' holds a value; otherwise the lower combo is used.
	''' </summary>
	Private Function UiGetSelectedAssessmentId() As Integer?
		If cboAssessmentTop.Value IsNot Nothing Then
			' A combo can keep a value while its selected index is -1, and that case is treated as
			' no selection.
			If cboAssessmentTop.SelectedIndex = -1 Then
				Return Nothing
			End If
			Return CInt(NullToZero(cboAssessmentTop.Value))
		Else
			If cboAssessment.SelectedIndex = -1 Then
				Return Nothing
			End If
			Return CInt(NullToZero(cboAssessment.Value))
		End If
	End Function
	''' <summary>
	''' Sets the overall Red/Amber/Green radio from the score and the assessment's constraint rows;
	''' it does nothing when no constraints are loaded.
	''' </summary>
	Private Sub MultiCheckOverallConstraints()

		Try
			If (_assessmentConstraints IsNot Nothing) Then

				' Non-numeric text makes CSng throw, and the exception is logged without changing
				' any radio.
				Dim score As Single = CSng(txtScore_Overall.Text)
				' Turns the entered score into a shortfall from 100; for example, 85 becomes 15,
				' and anything over 100 becomes 0.
				If score > 100 Then
					score = 0
				Else
					score = 100 - score
				End If

				' Green is the starting flag, so it stands when no constraint row matches.
				Dim flag As eQAFlag = eQAFlag.Green
				Dim rows() As DataRow = _assessmentConstraints.Select("AssessmentID = " & _response.AssessmentID)
				If rows.Length > 0 Then
					For Each r As DataRow In rows
						' Holds -1 while the row has no applicable rule, 0 when a bound fails and
						' 1 when the row matches. Only rows with AssessmentConstraintTypeID 1 can
						' match, and rows that stay at -1 are ignored.
						Dim validRuleFound As Integer = -1
						If Not IsNull(r("Constraint_Score_Min")) And NullToZero(r("AssessmentConstraintTypeID")) = 1 Then
							If score < CSng(r("Constraint_Score_Min")) Then
								validRuleFound = 0
							Else
								validRuleFound = 1
							End If
						End If

						' The max bound is checked only when the min bound did not fail, so a row
						' that fails on min can never be marked as matching. For example, with a
						' shortfall of 15, min 10 and max 20, the row matches.
						If validRuleFound <> 0 Then
							If Not IsNull(r("Constraint_Score_Max")) And NullToZero(r("AssessmentConstraintTypeID")) = 1 Then
								If score > r("Constraint_Score_Max") Then
									validRuleFound = 0
								Else
									validRuleFound = 1
								End If
							End If
						End If

						If validRuleFound = 1 Then
							' A numerically higher QAFlagID replaces the current flag, so the
							' result is the highest flag among matching rows. The loop stops early
							' at Red because nothing can replace it.
							If r("QAFlagID") > flag Then
								flag = CInt(r("QAFlagID"))
								If flag = eQAFlag.Red Then Exit For
							End If
						End If
					Next
				End If

				' ****************************************************
				Select Case _assessmentFormat

					' In this format the constraint result is overridden by the per-check flags
					' whenever any of the included checks carries a flag.
					Case eAssessmentFormat.MultiCheckIncludeInSummary

						' Multicheck - IncludeInSummary-driven
						'
						Dim lstRealSummaryChecks As New List(Of Integer)
						Dim rowIncludeInSummary() As DataRow = _dtMultiCheck.Select("Sys_Question = 'IncludeInSummary'")
						If rowIncludeInSummary.Length > 0 Then
							For t As Integer = 1 To _totalChildChecks
								' A check counts as included only when its IncludeInSummary
								' boolean is -1, the value VB stores for True.
								If NullToZero(rowIncludeInSummary(0)("Response_Boolean_" & t)) = -1 Then
									lstRealSummaryChecks.Add(t)
								End If
							Next
						End If
						Dim lst As New List(Of Integer)
						' Collects the Actual_QAFlagID response of each included check, skipping
						' null responses.
						Dim rowFlags() As DataRow = _dtMultiCheck.Select("Sys_Question = 'Actual_QAFlagID'")
						If rowFlags.Length > 0 Then
							For Each iCheckSuffix As Integer In lstRealSummaryChecks
								If Not IsNull(rowFlags(0)("Response_" & iCheckSuffix)) Then
									lst.Add(rowFlags(0)("Response_" & iCheckSuffix))
								End If
							Next
						End If
						' Only positive flag values count, and the highest one wins. If there are
						' none, the flag from the constraints is kept; for example, included flags
						' of 0, 2 and 3 give 3.
						If lst.Any(Function(i) i > 0) Then
							flag = lst.Where(Function(i) i > 0).OrderByDescending(Function(i) i).Select(Function(i) i).First()
						End If

				End Select
				' END Multicheck - IncludeInSummary-driven
				' ****************************************************


				Select Case flag
					' A flag value other than these three leaves the radios as they were.
					Case eQAFlag.Green
						radGreen_Overall.Checked = True
					Case eQAFlag.Amber
						radAmber_Overall.Checked = True
					Case eQAFlag.Red
						radRed_Overall.Checked = True
				End Select
			End If

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "frmAssessment txtScore_Overall_TextChanged", eErrorLevel.medium, "", False, 0)
		End Try

	End Sub
	''' <summary>
	''' Adds a report button to the combo only for rows whose data type is Lookup and whose lookup
	''' table is ProductProfile.
	''' </summary>
	Private Sub AddProductProfileButtonToRowWithCombo(row As UltraWinGrid.UltraGridRow, cbo As UltraWinEditors.UltraComboEditor)
		' With the non-short-circuit And, both conditions are always evaluated, so both cells must
		' exist on the row.
		If (row.Cells("DataTypeID").Value = DataType.Lookup And NullToZero(row.Cells("DataLookupID").Value) = CInt(eSysLookupTable.ProductProfile)) Then
			Dim ep As New UltraWinEditors.EditorButton
			ep.Appearance.Image = myImages.LoadImage("icon_reports_16")
			ep.Key = "ProductProfile"
			cbo.ButtonsRight.Add(ep)
		End If
	End Sub

	Private Sub ShowProductProfile()
		Try

			' Leaving edit mode first commits the value being typed, so the header lookups below
			' read the current selection.
			If gridHeader.ActiveCell.IsInEditMode Then
				gridHeader.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode)
			End If

			Dim productKV As KeyValuePair(Of Integer, String) = IdTextPairHeaderLookup(eSysLookupTable.ProductProfile)
			Dim filterByKV As KeyValuePair(Of Integer, String) = IdTextPairHeaderLookup(eSysLookupTable.Product)
			Dim filterBy2KV As KeyValuePair(Of Integer, String) = IdTextPairHeaderLookup(eSysLookupTable.eSupplier)
			' A key of 0 means no product profile is selected; the user is warned and no report is
			' built.
			If productKV.Key = 0 Then
				CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
				Exit Sub
			End If

			Dim pp As New clsProductProfileReport
			pp.UserID = myUser.UserID

			With pp
				' The report covers the last 28 days up to the current date and time; the same
				' bounds go into the filter and onto the report.
				Dim DateFrom As Date = CurrentDate.AddDays(-28)
				Dim DateTo As Date = CurrentDateTime
				Dim rf As New clsReportFilterContent With {
					.AssessmentTypeIDs = pp.AllowedAssessmentTypeIDs,
					.DateFrom = DateFrom,
					.DateTo = DateTo,
					.FilterSpec = pp.ReportFilterSpec
			}
				' The product and supplier filters are added only when those header lookups have a
				' selection, that is, a key above 0.
				If filterByKV.Key > 0 Then
					rf.Add(eReportFilterID.Product, filterByKV.Key, filterByKV.Value)
				End If
				If filterBy2KV.Key > 0 Then
					rf.Add(eReportFilterID.eSupplier, filterBy2KV.Key, filterBy2KV.Value)
				End If
				' Filter slots 1 and 2 are read after the optional filters are added, so they
				' reflect whichever filters were added.
				.ReportFilterID_FilterBy = rf.Detail(1).ReportFilterId
				.ReportFiltersText = rf.Detail(1).Texts
				.ReportFilterID2_FilterBy = rf.Detail(2).ReportFilterId
				.ReportFilters2Text = rf.Detail(2).Texts
				' Reports on rework/reject results, limited to 10 rejections, for the selected
				' product profile.
				.ReportOn = clsProductProfileReport.eReportOn.ReworkReject
				.ProductID = productKV.Key
				.ProductText = productKV.Value
				.NumberOfRejections = 10
				.ReportFilterContent = rf
				.DateFrom = DateFrom
				.DateTo = DateTo
			End With

			pp.ViewReport(Me)

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "frmAssessment ShowProductProfile", eErrorLevel.medium, "", False, 0)
		End Try
	End Sub
	''' <summary>
	''' Decides whether comments use their own tab. The separate-comments setting, or either
	''' multi-check format, turns it on; otherwise the tab is removed from the tab control.
	''' </summary>
	Private Sub ShowCommentsTab()

		If SystemGlobals.QMSSettings("SeparateCommentSection") = True _
				Or (_response.GetAssessmentFormat = eAssessmentFormat.MultiCheck) _
				Or (_response.GetAssessmentFormat = eAssessmentFormat.MultiCheckIncludeInSummary) _
			Then

			' Marks the separate comment section as active and hides the inline comment, score and
			' flag controls. Only the QA flag status labels and the Next button stay visible for
			' moving on to the comments tab.
			_includeCommentSection = True

			txtQuestionGuidance.Height = 90
			lblComments.Visible = False
			txtComments.Visible = False
			radQAGreen.Visible = False
			radQAAmber.Visible = False
			radQARed.Visible = False
			lblQAScore.Visible = False
			txtQAScore.Visible = False
			numQuantityAccepted.Visible = False
			lblQAFlag.Visible = True
			lblQAFlag_Status.Visible = True
			btnNext.Visible = True

		Else
			tbcAssessment.TabPages.Remove(tabComments)
		End If

	End Sub
	''' <summary>
	''' Changing either filter checkbox refills the previous checks grid at once, without the Get
	''' Data button.
	''' </summary>
	Private Sub PreviousCheckParameter_Changed(sender As Object, e As EventArgs) Handles chkFilterByAssessment.CheckedChanged, chkShowOutstandingOnly.CheckedChanged
		FillPreviousGrid()
	End Sub


	Private Sub btnShelfLifeNext_Click(sender As Object, e As EventArgs) Handles btnShelfLifeNext.Click
		' Jumps from the shelf-life tab straight to the comments tab.
		tbcAssessment.SelectedTab = tabComments
	End Sub


	''' <summary>
	''' Loads every toolbar, tab, label, button and radio caption from the localisation resources.
	''' The resource keys ending in F2, F3, F4, F7, F8 and F9 carry the caption text that names a
	''' function key.
	''' </summary>
	Private Sub SetCaptions()

		tbtnNew.Text = myResources.LookupResource("CAP_andNew")
		tbtnSave.Text = myResources.LookupResource("CAP_andSave")
		tbtnDelete.Text = myResources.LookupResource("CAP_andDelete")
		tbtnCopy.Text = myResources.LookupResource("CAP_Coandpy")
		tbtnFind.Text = myResources.LookupResource("CAP_andFind")
		tbtnComplete.Text = myResources.LookupResource("CAP_Candomplete")
		tbtnLogCorrectiveAction.Text = myResources.LookupResource("CAP_andLogCorrectiveAction")
		tbtnAttachment.Text = myResources.LookupResource("CAP_andAttachments")
		tbtnClose.Text = myResources.LookupResource("CAP_andClose")

		tabAssessment.Text = myResources.LookupResource("CAP_Assessment_F2")
		tabLabelCheck.Text = myResources.LookupResource("CAP_LabelCheck_F2")
		tabShelfLife.Text = myResources.LookupResource("CAP_ShelfLife_F2")
		tabMultiCheck.Text = myResources.LookupResource("CAP_MultiCheck_F2")
		tabComments.Text = myResources.LookupResource("CAP_Comments_F3")
		tabSpec.Text = myResources.LookupResource("CAP_Specification_F4")
		tabPrevious.Text = myResources.LookupResource("CAP_PreviousChecks_F7")

		btnGetAssessments.Text = myResources.LookupResource("CAP_GetAssessmentsF8")
		btnAssessmentGuidance.Text = myResources.LookupResource("CAP_ViewGuidance")
		btnAssessmentProcedure.Text = myResources.LookupResource("CAP_ViewProcedure")
		btnStartAssessment.Text = myResources.LookupResource("CAP_StartAssessmentF9")
		btnStartAssessmentTop.Text = myResources.LookupResource("CAP_StartAssessmentF9")
		lblAssessment.Text = myResources.LookupResource("CAP_SelectAssessment")

		btnNext.Text = myResources.LookupResource("CAP_Next")
		lblQAFlag_Status.Text = myResources.LookupResource("CAP_None")
		lblQAFlag.Text = myResources.LookupResource("CAP_QAFlag")
		lblQuantityRejected.Text = myResources.LookupResource("CAP_QuantityRejected")
		lblQuantityAccepted.Text = myResources.LookupResource("CAP_QuantityAccepted")

		btnQuestionGuidance.Text = myResources.LookupResource("CAP_Guidance")
		lblQAScore.Text = myResources.LookupResource("CAP_OverallScore")
		radQARed.Text = myResources.LookupResource("QA_Red")
		radQAAmber.Text = myResources.LookupResource("QA_Amber")
		radQAGreen.Text = myResources.LookupResource("QA_Green")
		lblComments.Text = myResources.LookupResource("CAP_Comments")

		btnLabelCheckGuidance.Text = myResources.LookupResource("CAP_Guidance")
		lblLabelCheckComments.Text = myResources.LookupResource("CAP_Comments")
		lblLabelCheckStatusCaption.Text = myResources.LookupResource("CAP_Status")
		lblLabelCheckStatus.Text = myResources.LookupResource("CAP_NA")

		lblShelfLifeDay.Text = myResources.LookupResource("CAP_CheckDay")
		btnShelfLifeGuidance.Text = myResources.LookupResource("CAP_Guidance")
		radShelfLifeRed.Text = myResources.LookupResource("CAP_andRed")
		radShelfLifeAmber.Text = myResources.LookupResource("CAP_andAmber")
		radShelfLifeGreen.Text = myResources.LookupResource("CAP_andGreen")
		lblShelfLifeComments.Text = myResources.LookupResource("CAP_Comments")
		btnShelfLifeNext.Text = myResources.LookupResource("CAP_Next")

		lblMultiChecks.Text = myResources.LookupResource("CAP_NumberodChecks")
		btnMultiCheckGuidance.Text = myResources.LookupResource("CAP_Guidance")
		lblQuestionSection.Text = myResources.LookupResource("CAP_QuestionSection")
		lblAction.Text = myResources.LookupResource("CAP_Action")

		lblQtyReplaced_Overall.Text = myResources.LookupResource("CAP_QuantityReplaced")
		lblQAFlag_Overall.Text = myResources.LookupResource("CAP_QAFlag")
		lblQtyRejected_Overall.Text = myResources.LookupResource("CAP_QuantityRejected")
		lblQtyAccepted_Overall.Text = myResources.LookupResource("CAP_QuantityAccepted")
		lblScore_Overall.Text = myResources.LookupResource("CAP_OverallScore")
		radRed_Overall.Text = myResources.LookupResource("QA_Red")
		radAmber_Overall.Text = myResources.LookupResource("QA_Amber")
		radGreen_Overall.Text = myResources.LookupResource("QA_Green")
		btnComplete_Overall.Text = myResources.LookupResource("CAP_CompleteCheck")
		lblComments_Overall.Text = myResources.LookupResource("CAP_Comments")

		lblDateTo.Text = myResources.LookupResource("CAP_DateTo")
		lblDateFrom.Text = myResources.LookupResource("CAP_DateFrom")
		chkShowOutstandingOnly.Text = myResources.LookupResource("CAP_ShowOutstanding")
		btnFillPreviousGrid.Text = myResources.LookupResource("CAP_GetData")
		chkFilterByAssessment.Text = myResources.LookupResource("CAP_FilterByAssessment")

	End Sub


	Private Sub gridLabelCheck_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles gridLabelCheck.DoubleClickCell

	End Sub


	Private Sub gridHeader_InitializeLayout(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles gridHeader.InitializeLayout

	End Sub


	''' <summary>
	''' Main Control Function for updating the Multicheck Grid.
	''' </summary>
	''' <param name="e"></param>
	''' <param name="gridUpdate"></param>
	''' <param name="decimalPlaces"></param>
	''' <returns>
	''' True when the value is not yet populated to the Server
	''' </returns>
	''' <remarks></remarks>
	Private Function UpdateMultiCheckGrid(e As Infragistics.Win.UltraWinGrid.CellEventArgs, gridUpdate As Infragistics.Win.UltraWinGrid.UltraGrid, decimalPlaces As Integer) As Boolean

		' Starts as False, so a Sys_Question that matches no case returns False.
		Dim update As Boolean

		Dim notSaveToServer As Boolean = False

		Select Case e.Cell.Column.Header.Caption

			' Summary columns and the current check's own Boolean, Text, Score and QAFlagID
			' columns return True directly, without running any row handler. This relies on
			' _currentCheckSuffix having been set by a header click.
			Case "Summary", "Summary_QAFlagID", "Response_Boolean_" & _currentCheckSuffix, "Response_Text_" & _currentCheckSuffix, "Summary_SourceID", "Score_" & _currentCheckSuffix, "QAFlagID_" & _currentCheckSuffix
				update = True

			Case Else

				' Any other column is classified by the row's Sys_Question, because each grid row
				' stands for one question across all checks.
				Dim fieldName As String = ConvString(e.Cell.Row.Cells("Sys_Question").Value)

				Select Case fieldName

					Case "Actual_Score"
						update = True

					Case Else

						' ****************************************************
						' this comment and MultiCheckColumnHeaderID handles Multicheck - IncludeInSummary-driven logic (all fields part of the summary).
						' Its purpose is to set the Assessment QAFlag to 0 (None) 
						' when the question is not the "Actual_QAFlagID" or "Actual_Score" (included in the summary).
						' This should then be resaved at the end of this Assessment procedure. 
						' 
						Dim rowIncludeInSummary() As DataRow = _dtMultiCheck.Select("Sys_Question = 'IncludeInSummary'")
						' Clears the recommended flag to Blank for edits that are not to the
						' current check's Score or QAFlagID columns and not on an Actual_QAFlagID
						' row. A null Sys_Question also skips the clear, because AndAlso stops
						' before the comparison.
						If ((e.Cell.Column.Header.Caption <> "Score_" & _currentCheckSuffix) And (e.Cell.Column.Header.Caption <> "QAFlagID_" & _currentCheckSuffix)) _
								And (Not IsNull(e.Cell.Row.Cells("Sys_Question").Value) _
								AndAlso e.Cell.Row.Cells("Sys_Question").Value <> "Actual_QAFlagID") _
								Then
							_response.RecommendedFlag = eQAFlag.Blank
						End If
						' END Multicheck - IncludeInSummary-driven logic
						' ****************************************************


						Dim dataLookupId As Integer = CInt(NullToZero(e.Cell.Row.Cells("DataLookupID").Value))
						' A non-zero Lookup_DataTypeID takes precedence; only when it is 0 or null
						' does the row's own DataTypeID apply.
						Dim dataTypeId As Integer = CInt(NullToZero(e.Cell.Row.Cells("Lookup_DataTypeID").Value))
						' Is this the first time, then re-import DataTypeId.
						If dataTypeId = 0 Then
							dataTypeId = CInt(NullToZero(e.Cell.Row.Cells("DataTypeID").Value))
						End If

						' RowAssessmentHeader (Supplier, Temperature, etc)
						If (e.Cell.Row.Cells("DataSource").Value.ToString = "QMS_AssessmentHeader") Then

							' Header-sourced rows, such as supplier or temperature, also get the
							' lookup ID and the IncludeInSummary rows. That array may be empty
							' when _dtMultiCheck has no IncludeInSummary row.
							MultiCheckHeaderAfterUpdate(e, gridUpdate, dataTypeId, rowIncludeInSummary, dataLookupId)


							' RowDefault (Comments, Analysis, etc)
						ElseIf (e.Cell.Row.Cells("DataSource").Value.ToString = "QMS_AssessmentQuestion") Then

							MultiCheckQuestionAfterUpdate(e, gridUpdate, rowIncludeInSummary, decimalPlaces)

							' RowOverall (Score, QAFlags, etc) 
						ElseIf (e.Cell.Row.Cells("DataSource").Value.ToString = "QMS_Response") Then

							' Overall rows such as score and QA flag need only the cell event.
							MultiCheckOverallAfterUpdate(e)

							' RowDefaultBoolean (True/False fields)
						ElseIf (e.Cell.Row.Cells("DataSource").Value.ToString = "AQCMulti") Then

							MultiCheckResponseBooleanAfterUpdate(e, gridUpdate, rowIncludeInSummary, decimalPlaces)

						Else
							' A DataSource that matches none of the four known values runs no
							' handler.
							notSaveToServer = True
						End If

						' Only the unknown DataSource case returns True from this branch; all four
						' handled sources return False.
						update = notSaveToServer

				End Select

		End Select

		Return update

	End Function


End Class
