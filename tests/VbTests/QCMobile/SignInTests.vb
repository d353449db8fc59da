Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>QC Mobile's sign-in (frmLogin: the key exchange with the sync service the device names), on its database.</summary>
    Public Class SignInTests
        Inherits MobileTest

        Private Shared Function SyncLogSince(id As Integer) As List(Of String)
            Return Query("SELECT LogDescription FROM SYNC_Log WHERE SyncLogID > @p0 AND LogType = 'E'", id).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
        End Function

        ''' <summary>A sign-in on QC Mobile tries the key exchange with the device's sync service: what goes wrong is logged
        ''' with its cause, never as a null reference.</summary>
        <Fact>
        Public Sub SignIn_LogsNoNullReferenceToTheSyncLog()
            Dim before = CInt(Query("SELECT COALESCE(MAX(SyncLogID), 0) FROM SYNC_Log").Rows(0)(0))
            Query("UPDATE tblUser SET EULADateAccepted = NOW(3) WHERE UserName = @p0", QcSession.AdminUser)
            QcSession.Dialogs.Answer(Function(f)
                                         If TypeOf f IsNot frmLogin Then Return False
                                         DialogDriver.Ctl(Of TextBox)(f, "txtUsername").Text = QcSession.AdminUser
                                         DialogDriver.Ctl(Of TextBox)(f, "txtPassword").Text = QcSession.AdminPassword
                                         DialogDriver.Ctl(Of Button)(f, "btnLogin").PerformClick()
                                         If f.Visible Then f.DialogResult = DialogResult.Cancel
                                         Return True
                                     End Function)
            Dim loggedIn = QcSession.Run(Function() SystemGlobals.myUser.ShowLogin(False))
            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.True(loggedIn)
            Dim errors = SyncLogSince(before)
            Assert.DoesNotContain(errors, Function(e) e.Contains("Object reference not set") OrElse e.Contains("Object variable") OrElse e.Contains("NULL serviceUrl"))
        End Sub

    End Class

End Namespace
