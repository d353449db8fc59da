' Runs a search for the chosen source: it times BuildSQL, shows elapsed seconds and iRecords, then
' fills the grid only if GridSQL is not empty; with no source it warns and refocuses cboSource.
#Region " Imports "

Imports DataAnalyser.ClassGlobals

#End Region

Partial Public Class frmSearch
	Inherits System.Windows.Forms.Form


#Region " Private Methods "

#Region " RunFillGrid "

    Private Sub RunFillGrid()

        Dim iOK As Boolean

        iOK = iSource > 0

        If iOK Then

            StartTime = Now()

            BuildSQL()

            ' DateDiff counts whole seconds, so a build under one second shows 0s.
            lblTime.Text = myCaptions.ReadCaption(34, False) & ": " & DateDiff(DateInterval.Second, StartTime, Now) & "s"
            lblCount.Text = myCaptions.ReadCaption(35, False) & ": " & iRecords
            lblTime.Visible = True
            lblCount.Visible = True
            ToolStripSeparator3.Visible = True


            iOK = GridSQL <> ""

            If iOK Then
                bIsChart = False

                ' The button stays disabled and the hourglass stays on after FillGrid, because
                ' neither is reset here.
                tbtnGetData.Enabled = False

                Hourglass(True)

                FillGrid()
            End If

        Else

            MsgBox(myCaptions.ReadCaption(31, False), MsgBoxStyle.Exclamation, MyApp)
            cboSource.Focus()

        End If

    End Sub

#End Region

#End Region

End Class
