Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>View responses (frmViewResponses): the checks of a type with their flags and attachments, and deleting one
    ''' (clsResponse.DeleteResponse).</summary>
    <Collection("QC")>
    Public Class ResponseTests
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub ViewResponsesListsChecksAndDeletesOne()
            ' The six-hex-digit suffix makes the comment unique, so the lookup below finds only
            ' this check even when earlier runs left rows behind.
            Dim comment = "Intake " & Guid.NewGuid().ToString("N").Substring(0, 6)
            QcSession.Execute("INSERT INTO tblResponse (AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus, Comments, Recommended_QAFlagID, Actual_QAFlagID) VALUES (1, 3, 2, NOW(3), NOW(3), 1, @p0, 1, 3)", comment)
            Dim id = CInt(QcSession.Scalar("SELECT ResponseID FROM tblResponse WHERE Comments = @p0", comment))
            ' AttachmentSourceID 1 together with the check's id as SourceObjectID ties the
            ' attachment to this check. This is what should give its NumAttachments cell a
            ' background image.
            QcSession.Execute("INSERT INTO tblAttachment (AttachmentSourceID, SourceObjectID, AttachmentTitle, AttachmentFileName, Attachment) VALUES (1, @p0, 'Label', 'label.txt', 'x')", id)
            Dim confirm = SystemGlobals.myResources.LookupResource("MSG_ConfirmDelete")
            ' Returns True only for a standard message box that holds the confirm-delete text, and
            ' replies Yes to it; AndAlso short-circuits, so Reply is never called for any other
            ' dialog.
            QcSession.Dialogs.Answer(Function(d) d.GetType().Name = "MessageBoxForm" AndAlso DialogDriver.TextOf(d).Contains(confirm) AndAlso DialogDriver.Reply(d, DialogResult.Yes))
            Dim flags As String = Nothing
            QcSession.Run(Sub()
                              SystemGlobals.myUser.LoadScreenPermissions(106)          ' as its menu row opens it
                              Dim f As New frmViewResponses
                              f.Show()
                              ' View 3 matches the AssessmentTypeID 3 the check was inserted with.
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboView").Value = 3
                              Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridResponses")
                              Dim row = grid.Rows.Cast(Of UltraGridRow).First(Function(r) CInt(r.Cells("ResponseID").Value) = id)
                              ' The flags are read from the grid's bound DataTable, not from its
                              ' cells. The expected 'Green/Red' pairs Actual_QAFlag with flag 1
                              ' (stored as Recommended_QAFlagID) and Override_QAFlag with flag 3
                              ' (stored as Actual_QAFlagID).
                              Dim listed = DirectCast(grid.DataSource, DataTable).AsEnumerable().First(Function(r) CInt(r("ResponseID")) = id)
                              flags = CStr(listed("Actual_QAFlag")) & "/" & CStr(listed("Override_QAFlag"))
                              Assert.NotNull(row.Cells("NumAttachments").Appearance.ImageBackground)
                              grid.ActiveCell = row.Cells("ResponseID")
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnDelete").PerformClick()
                              ' The row must be gone from the grid straight after the delete, with
                              ' no reload.
                              Assert.DoesNotContain(grid.Rows.Cast(Of UltraGridRow), Function(r) CInt(r.Cells("ResponseID").Value) = id)
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal("Green/Red", flags)
            ' The row stays in tblResponse with Deleted set, so deleting marks the check rather
            ' than removing it.
            Assert.True(CBool(QcSession.Scalar("SELECT Deleted FROM tblResponse WHERE ResponseID = @p0", id)))
        End Sub

        <Fact>
        Public Sub MultiSummary_AReadingOfZeroIsTheMinimum()
            Dim readings As New DataTable
            For Each column In {"QuestionLevelID", "ScoreCalculationID", "Response_Numeric", "QAFlagID", "Score"}
                readings.Columns.Add(column, GetType(Double))
            Next
            readings.Rows.Add(1, 1, 0, DBNull.Value, 0)
            readings.Rows.Add(1, 1, 5, DBNull.Value, 0)
            ' With readings 0 and 5 and summary kind 2 the result must be 0. If the zero were
            ' skipped as empty, the minimum would come out as 5.
            Assert.Equal(0.0F, QcSession.Run(Function() New clsResponse(2).GetMultiSummaryFromSampleSummary(2, readings)))    ' 2: minimum
        End Sub
    End Class
End Namespace
