' Produces the QAS specification PDF for one assessment and caches it, either in the database or
' as a file in a configured folder, by the UseFilestreamForQAS setting. SetupDataTables runs five
' queries keyed by AssessmentId and stores each under a name. InitialiseReport reads those names
' back as the main report and four sub reports, then relabels the flag fields from lookup text.
' GetSpecReport turns the GUID into the integer ID and regenerates the PDF when no usable cached
' copy exists or the copy predates the assessment's last update. It sets AssessmentId before
' exporting.
Imports System.IO
Imports System.Data.SqlClient
Imports Lanvalor.QC.Common.DataFunctions
Imports Lanvalor.QC.Common.LocalizationFunctions
Imports Lanvalor.QC.Common.SystemGlobals

Public Class clsQASSpecReport
	Inherits QCReport

	''' <summary>
	''' Read by SetupDataTables; GetSpecReport and CreateNewSpecificationReport set it before
	''' calling ExportToPDF.
	''' </summary>
	Public AssessmentId As Integer
	Public ReportLogoFile As String

	Protected Overrides Sub SetupDataTables()

		MyBase.SetupDataTables()

		Dim arg = New With {.AssessmentID = AssessmentId}

		' The names stored here must match the names InitialiseReport reads with GetReportData and
		' NewSubReport.
		SetReportData(myDb.ExecuteQuery("QAS_RPT_Specification_Assessment", arg), "QASSpecReport")

		SetReportData(myDb.ExecuteQuery("QAS_RPT_Specification_TargetSub", arg), "QASSpecReport_SubTarget")
		SetReportData(myDb.ExecuteQuery("QAS_RPT_Specification_HeaderSub", arg), "QASSpecReport_SubHeader")
		SetReportData(myDb.ExecuteQuery("QAS_RPT_Specification_QuestionSub", arg), "QASSpecReport_SubQuestions")
		SetReportData(myDb.ExecuteQuery("QAS_RPT_Specification_ConstraintSub", arg), "QASSpecReport_SubConstraints")

	End Sub

	Protected Overrides Sub InitialiseReport()

		Try

			Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
			Rpt.ReportDataTable = GetReportData("QASSpecReport")
			Rpt.ReportName = "QASSpecReport"

			Rpt.SubReports.Add(NewSubReport("QASSpecReport_SubTarget"))
			Rpt.SubReports.Add(NewSubReport("QASSpecReport_SubHeader"))
			Rpt.SubReports.Add(NewSubReport("QASSpecReport_SubQuestions"))
			Rpt.SubReports.Add(NewSubReport("QASSpecReport_SubConstraints"))
			Rpt.ReportLogoFile = ReportLogoFile
			Rpt.InitialiseReport()

			'Derive Labels Text from Lookup values in case originals were changed.....
			Dim la As New clsLookupAdmin(UserID)
			' Each lookup row relabels one flag field: Green goes to fldGreen, Amber to fldAmber,
			' and any other QAFlagID, including 0 from a null, to fldRed. Text is upper-cased, and
			' fields the layout lacks are skipped.
			Dim l = la.GetNamedLookupItems("QAS_Assessment")
			If l IsNot Nothing Then
				For Each row In l.AsEnumerable
					Dim QAFlagID As Integer = NullToZero(row("QAFlagID"))
					Dim txt As String = ConvString(row("LookupText")).ToUpper
					Dim fn = IIf(QAFlagID = eQAFlag.Green, "fldGreen", IIf(QAFlagID = eQAFlag.Amber, "fldAmber", "fldRed"))
					Dim fld = Rpt.ExistingField(fn)
					If fld IsNot Nothing Then fld.Text = txt
				Next row
			End If

		Catch ex As Exception

			' Errors are logged but not rethrown, so the caller continues with whatever report
			' state was built.
			ErrLog.WriteToErrLog(ex, "clsQASSpecReport InitialiseReport", eErrorLevel.High)

		End Try

	End Sub

	''' <summary>
	''' Returns Nothing, which is DateTime.MinValue, when the result is not a date or the query
	''' fails. No cached copy is then older than it, so cached copies are reused.
	''' </summary>
	Public Function GetAssessmentLastUpdate(assessmentGuid As Guid) As DateTime

		Try
			Dim result = myDb.ExecuteScalar("QRY_Assessment_GetLastUpdate", New With {.AssessmentGUID = assessmentGuid})

			If IsDate(result) Then
				'Using Date Updated from database as possibility of incorrect date being set if using tablet device
				Return CDate(result)
			Else
				Return Nothing
			End If

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsQASSpecReport.OfflineSpecLastUpdated", eErrorLevel.Medium)
			Return Nothing
		End Try

	End Function

	Public Function GetSpecReport(assessmentIdentifier As Int32) As MemoryStream
		' The integer ID is turned into a GUID, and the GUID overload turns it back into the
		' integer ID for the file name.
		Dim assessmentGuid As Guid = New clsAssessmentAdmin(0).GetAssessmentGUID(assessmentIdentifier)
		Return GetSpecReport(assessmentGuid)
	End Function

	Public Function GetSpecReport(assessmentGuid As Guid) As MemoryStream
		Try
			'Find the AssessmentId based on the assessmentGuid
			Dim intAssessmentId = GetIntAssessmentIdFromGuid(assessmentGuid)

			'Check if filestream isconfigured
			Dim cfg As New clsConfig
			' A setting of 1 selects database storage; any other value uses the folder.
			If cfg.GetSetting(clsConfig.eOptionID.UseFilestreamForQAS) = 1 Then
				Dim dt As DataTable = GetSpecificationDataTable(assessmentGuid)

				Dim blnCreateNewSpec As Boolean = VerifySpecificationFound(assessmentGuid, dt)

				Dim stream As New MemoryStream

				If blnCreateNewSpec Then
					CreateNewSpecificationReport(assessmentGuid, intAssessmentId, stream)
				Else
					stream = New MemoryStream(CType(dt.Rows(0)("SpecReportImage"), Byte()))
				End If

				' An empty stream, such as one left when export wrote nothing, gives Nothing
				' rather than an empty PDF.
				If stream.Length > 0 Then
					Return stream
				Else
					Return Nothing
				End If

			Else
				'Using old method of saving to Folder
				Dim strSpecLocation As String = cfg.GetSetting(clsConfig.eOptionID.SpecLocation).ToString
				' For assessment 42 this is "Assessment_42.pdf" in the configured folder, the same
				' name saved to the database below.
				Dim strFileLocation As String = Path.Combine(strSpecLocation, $"Assessment_{intAssessmentId}.pdf")
				Dim blnCreateSpec As Boolean = False

				' Called with False; it returns True when the file is missing or older than the
				' last update.
				blnCreateSpec = DeleteOutOfDateSpecificationFile(assessmentGuid, strFileLocation, blnCreateSpec)

				Dim stream As New MemoryStream

				If blnCreateSpec Then
					AssessmentId = intAssessmentId
					ExportToPDF(stream)
				Else
					'Read from file location
					stream = New MemoryStream(File.ReadAllBytes(strFileLocation))
				End If

				If stream.Length > 0 Then
					Return stream
				Else
					Return Nothing
				End If

			End If

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsQASSpecReport.GetSpecReport", eErrorLevel.Medium)
			Return Nothing
		End Try

	End Function

	Private Function DeleteOutOfDateSpecificationFile(assessmentGuid As Guid, strSpecLocation As String, blnCreateSpec As Boolean) As Boolean
		If File.Exists(strSpecLocation) Then
			Dim pdfFile As New FileInfo(strSpecLocation)
			Dim datUpdated = GetAssessmentLastUpdate(assessmentGuid)
			' File creation time is compared with the database update time. A failed delete is
			' ignored, and the PDF is still regenerated into the stream.
			If pdfFile.CreationTime < datUpdated Then
				blnCreateSpec = True
				Try
					pdfFile.Delete()
				Catch
				End Try
			End If

		Else
			blnCreateSpec = True
		End If

		Return blnCreateSpec
	End Function

	Private Sub CreateNewSpecificationReport(assessmentGuid As Guid, assessmentIdentifier As Integer, stream As MemoryStream)
		Me.AssessmentId = assessmentIdentifier

		' The PDF is saved only when the export reports success; ToArray copies all written bytes
		' whatever the stream position.
		If ExportToPDF(stream) Then
			myDb.ExecuteNonQuery("SAVE_QAS_Specification", New With {.AssessmentGUID = assessmentGuid, .SpecReportFileName = $"Assessment_{assessmentIdentifier}.pdf", .SpecReportImage = stream.ToArray})
		End If
	End Sub

	Private Function VerifySpecificationFound(assessmentGuid As Guid, specificationDataTable As DataTable) As Boolean
		Dim blnCreateSpec As Boolean = False
		If specificationDataTable.Rows.Count > 0 Then

			Dim row As DataRow = specificationDataTable.Rows(0)
			Dim DatUpdated = GetAssessmentLastUpdate(assessmentGuid)
			' Regeneration is needed when the stored copy is older than the last update or its
			' image is null or empty. A missing row also triggers it.
			If row("Updated") < DatUpdated Then
				blnCreateSpec = True
			ElseIf IsDBNull(row("SpecReportImage")) Then
				blnCreateSpec = True
			ElseIf CType(row("SpecReportImage"), Byte()).Length <= 0 Then
				blnCreateSpec = True
			End If

		Else
			'No specification report found so create a new one
			blnCreateSpec = True
		End If

		Return blnCreateSpec
	End Function

	Private Function GetSpecificationDataTable(assessmentGuid As Guid) As DataTable
		Return myDb.ExecuteQuery("QRY_QAS_Specification_GetImage", New With {.AssessmentGUID = assessmentGuid})
	End Function

	Private Function GetIntAssessmentIdFromGuid(assessmentGuid As Guid) As Integer
		' An unknown GUID gives 0 through NullToZero.
		Return NullToZero(myDb.ExecuteScalar("QRY_Assessment_GetAssessmentID", New With {.AssessmentGUID = assessmentGuid}))
	End Function
End Class
