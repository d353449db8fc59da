Imports System.IO
Imports Lanvalor.QC.Common
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>
    ''' The QAS spec of an assessment (011 clsQASSpecReport, layout QASSpecReport, QAS_RPT_Specification_*), as the outside
    ''' program calls it with specs kept in the database (option UseFilestreamForQAS = 1): GetSpecReport builds the PDF and
    ''' keeps it (QAS_Specification); clsActiveAlert.WriteSpecsToTable keeps one for each active assessment, which
    ''' GetSpecReport then hands back as kept. The assessment is the seeded avocado arrival check, known by a spec GUID.
    ''' </summary>
    Public Class QASSpecReportTests
        Inherits MobileTest

        <Fact>
        Public Sub GetSpecReport_BuildsTheAssessmentsSpecAndKeepsIt()
            Dim specGuid = Guid.NewGuid
            Try
                Arrange(specGuid)
                Dim pdf = QcSession.Run(Function() New clsQASSpecReport().GetSpecReport(1))
                Assert.NotNull(pdf)
                Dim spec = PdfText(pdf.ToArray)
                Assert.Contains("QAS Specification Report", spec)
                Assert.Contains("Avocado arrival check v1 Intake Check", spec)
                Assert.Contains("7 Fruit count per box Whole number 18 to 24", spec)
                Assert.Contains("Firmness (kgf) Sample 3 to 4 Amber", spec)
                ' its flag headings are the named lookup's items
                Assert.Contains("ACCEPT HOLD REJECT", spec)
                Dim kept = Query("SELECT SpecReportFileName, SpecReportImage FROM QAS_Specification WHERE AssessmentGUID = @p0", specGuid.ToString)
                Assert.Equal("Assessment_1.pdf", kept.Rows(0)("SpecReportFileName"))
                Assert.Equal(pdf.ToArray, DirectCast(kept.Rows(0)("SpecReportImage"), Byte()))
            Finally
                CleanUp(specGuid)
            End Try
        End Sub

        ''' <summary>The spec kept by WriteSpecsToTable is handed back as it is while the assessment has not changed since.</summary>
        <Fact>
        Public Sub WriteSpecsToTable_KeepsTheSpec_GetSpecReportHandsItBack()
            Dim specGuid = Guid.NewGuid
            Dim question = Query("SELECT QuestionText FROM tblAssessmentQuestion WHERE AssessmentID = 1 AND QuestionOrder = 7").Rows(0)(0).ToString
            Try
                Arrange(specGuid)
                Assert.True(QcSession.Run(Function() New clsActiveAlert().WriteSpecsToTable()))
                Dim kept = DirectCast(Query("SELECT SpecReportImage FROM QAS_Specification WHERE AssessmentGUID = @p0", specGuid.ToString).Rows(0)(0), Byte())
                Assert.Contains("7 Fruit count per box Whole number 18 to 24", PdfText(kept))
                ' a changed question shows only in a rebuilt spec
                Query("UPDATE tblAssessmentQuestion SET QuestionText = 'Changed question' WHERE AssessmentID = 1 AND QuestionOrder = 7")
                Dim pdf = QcSession.Run(Function() New clsQASSpecReport().GetSpecReport(specGuid))
                Assert.Equal(kept, pdf.ToArray)
            Finally
                Query("UPDATE tblAssessmentQuestion SET QuestionText = @p0 WHERE AssessmentID = 1 AND QuestionOrder = 7", question)
                CleanUp(specGuid)
            End Try
        End Sub

        ''' <summary>The QAS check types (011 clsAssessmentTypeCollection, from QAS_QRY_AssessmentType_Combo, made here): one
        ''' not signed off yet (SignOff null) is listed, and one missing from the user's own list of types is left out.</summary>
        <Fact>
        Public Sub QASTypes_OneNotSignedOffIsListed_OneNotTheUsersIsLeftOut()
            Query("IF OBJECT_ID('QAS_QRY_AssessmentType_Combo') IS NOT NULL DROP PROCEDURE QAS_QRY_AssessmentType_Combo")
            Query("CREATE PROCEDURE QAS_QRY_AssessmentType_Combo(UserID INT) SELECT 1 AS AssessmentTypeID, NULL AS SignOff UNION ALL SELECT 9998, NULL")
            Try
                QcSession.Run(Sub() Call New clsCache(Of Object)("assessmentTypeList").Clear())
                Dim userId = QcSession.Run(Function() SystemGlobals.myUser.UserID)
                Assert.Equal({1}, QcSession.Run(Function() clsAssessmentTypeCollection.AllQASAssessmentTypes(userId).Select(Function(t) t.ID).ToArray()))
                Assert.True(QcSession.Run(Function() clsAssessmentTypeCollection.IsQAS(userId, 1)))
            Finally
                Query("IF OBJECT_ID('QAS_QRY_AssessmentType_Combo') IS NOT NULL DROP PROCEDURE QAS_QRY_AssessmentType_Combo")
                QcSession.Run(Sub() Call New clsCache(Of Object)("assessmentTypeList").Clear())
            End Try
        End Sub

        ''' <summary>The types an assessment is linked to (clsAssessmentTypeCollection, from QRY_AssessmentTypeMulti_AdminList, made
        ''' here): a linked type missing from the user's own list of types is left out, and the others can be added and removed.</summary>
        <Fact>
        Public Sub AssessmentTypes_OneNotTheUsersIsLeftOut_OthersAreAddedAndRemoved()
            Query("IF OBJECT_ID('QRY_AssessmentTypeMulti_AdminList') IS NOT NULL DROP PROCEDURE QRY_AssessmentTypeMulti_AdminList")
            Query("CREATE PROCEDURE QRY_AssessmentTypeMulti_AdminList(AssessmentID INT) SELECT 1 AS AssessmentTypeMultiID, AssessmentID, 2 AS AssessmentTypeID UNION ALL SELECT 2, AssessmentID, 9998")
            Try
                QcSession.Run(Sub() Call New clsCache(Of Object)("assessmentTypeList").Clear())
                Dim userId = QcSession.Run(Function() SystemGlobals.myUser.UserID)
                Dim types = QcSession.Run(Function()
                                              Dim linked As New clsAssessmentTypeCollection(userId, 1)
                                              linked.Add(3)
                                              Assert.True(linked.Remove(2))
                                              Return linked.AssessmentTypes.Select(Function(t) t.ID).ToArray()
                                          End Function)
                Assert.Equal({3}, types)
            Finally
                Query("IF OBJECT_ID('QRY_AssessmentTypeMulti_AdminList') IS NOT NULL DROP PROCEDURE QRY_AssessmentTypeMulti_AdminList")
                QcSession.Run(Sub() Call New clsCache(Of Object)("assessmentTypeList").Clear())
            End Try
        End Sub

        ''' <summary>The types to report on (from QRY_AssessmentType_ReportCombo, made here: every type for the administrator,
        ''' user 1, the intake check alone for others) are each user's own: a second user asking next is not handed the first's.</summary>
        <Fact>
        Public Sub ReportTypes_ASecondUserGetsTheirOwn()
            Query("IF OBJECT_ID('QRY_AssessmentType_ReportCombo') IS NOT NULL DROP PROCEDURE QRY_AssessmentType_ReportCombo")
            Query("CREATE PROCEDURE QRY_AssessmentType_ReportCombo(UserID INT) SELECT t.AssessmentTypeID, t.AssessmentTypeName AS AssessmentType FROM tblAssessmentType t WHERE t.Deleted = 0 AND (UserID = 1 OR t.AssessmentTypeID = 1) ORDER BY t.AssessmentTypeID")
            Try
                QcSession.Run(Sub() Call New clsCache(Of Object)("assessmentTypeList").Clear())
                Assert.Contains(3, QcSession.Run(Function() clsAssessmentTypeCollection.ReportAssessmentTypes(1).Select(Function(t) t.ID).ToArray()))
                Assert.Equal({"2:1"}, QcSession.Run(Function() clsAssessmentTypeCollection.ReportAssessmentTypes(2).Select(Function(t) t.UserID & ":" & t.ID).ToArray()))
            Finally
                Query("IF OBJECT_ID('QRY_AssessmentType_ReportCombo') IS NOT NULL DROP PROCEDURE QRY_AssessmentType_ReportCombo")
                QcSession.Run(Sub() Call New clsCache(Of Object)("assessmentTypeList").Clear())
            End Try
        End Sub

        ''' <summary>Specs kept in the database; the assessment known by the GUID, last changed a day ago.</summary>
        Private Shared Sub Arrange(specGuid As Guid)
            SetOption(1)
            Query("INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, Status, LastUpdate, Updated) VALUES (@p0, 1, 1, @p1, @p1)", specGuid.ToString, Date.Now.AddDays(-1))
        End Sub

        Private Shared Sub CleanUp(specGuid As Guid)
            Query("DELETE FROM QAS_Specification WHERE AssessmentGUID = @p0", specGuid.ToString)
            Query("DELETE FROM SYNC_OfflineSpec WHERE AssessmentGUID = @p0", specGuid.ToString)
            SetOption(Nothing)
        End Sub

        Private Shared Sub SetOption(value As Object)
            Query("UPDATE tblConfig SET OptionValue = @p0 WHERE OptionID = 112", value)
            QcSession.Run(Sub() Call New clsCache(Of Object)("Config").Clear())   ' clsConfig keeps options in this cache
        End Sub

        ''' <summary>The text a PDF shows, in the order it is drawn, single-spaced (as SpecReportTests reads it).</summary>
        Private Shared Function PdfText(pdf As Byte()) As String
            Dim parts As New List(Of String)
            Using doc = PdfSharp.Pdf.IO.PdfReader.Open(New MemoryStream(pdf), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                For Each page As PdfSharp.Pdf.PdfPage In doc.Pages
                    For Each op In PdfSharp.Pdf.Content.ContentReader.ReadContent(page).OfType(Of PdfSharp.Pdf.Content.Objects.COperator)()
                        If op.OpCode.Name = "Tj" Then parts.Add(DirectCast(op.Operands(0), PdfSharp.Pdf.Content.Objects.CString).Value)
                    Next
                Next
            End Using
            Return Text.RegularExpressions.Regex.Replace(String.Join(" ", parts), "\s+", " ")
        End Function

    End Class

End Namespace
