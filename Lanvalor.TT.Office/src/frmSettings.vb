' Builds and saves a settings dialog for up to two serial-port scales and a kiosk flag. On load,
' it fills the two scale-type lists and two port lists, then selects entries from the values
' stored in mySettings, with defaults when values are missing or unreadable. Picking no first
' scale disables and clears the second. Accept writes every control back to mySettings, saves
' immediately and closes the form.
Imports Lanvalor.TT.Common

Public Class frmSettings

    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The last constructor argument is the item's Index, as the port loops below show. Entries
        ' are not in Index order: the third item carries 3 and the fourth carries 2, so a stored
        ' value is an Index rather than a list position.
        With cboScaleType
            .Items.Add(New RentaRio.FlatComboBoxItem("(None)", "", "", "", 0))
            .Items.Add(New RentaRio.FlatComboBoxItem("Avery", "", "", "", 1))
            .Items.Add(New RentaRio.FlatComboBoxItem("Avery Weigh-Tronix", "", "", "", 3))
            .Items.Add(New RentaRio.FlatComboBoxItem("Jadever", "", "", "", 2))
            .Items.Add(New RentaRio.FlatComboBoxItem("CAS CI-2001A/B", "", "", "", 4))
            .Items.Add(New RentaRio.FlatComboBoxItem("Delmer CAS C1-2001 A", "", "", "", 5))
            .Items.Add(New RentaRio.FlatComboBoxItem("Endel", "", "", "", 6))
            .Items.Add(New RentaRio.FlatComboBoxItem("Avery Weigh-Tronix E1010", "", "", "", 7))
            .Items.Add(New RentaRio.FlatComboBoxItem("Delmer Z2", "", "", "", 8))
            ' A stored scale type is used only when a port is also stored. Because Or evaluates
            ' both sides, both settings are read either way.
            If mySettings("ScalesCOMPort") = "" Or mySettings("ScalesType") Is Nothing Then
                SystemFunctions.SelectComboItem(cboScaleType, 0, True)
            Else
                ' A non-numeric stored type makes Integer.Parse throw, and the catch falls back to
                ' 0, the "(None)" entry.
                Try
                    SystemFunctions.SelectComboItem(cboScaleType, Integer.Parse(mySettings("ScalesType")), True)
                Catch ex As Exception
                    SystemFunctions.SelectComboItem(cboScaleType, 0, True)
                End Try
            End If
        End With
        ' Repeats the first scale's setup for the second scale, keyed on the "2" settings.
        With cboScaleType2
            .Items.Add(New RentaRio.FlatComboBoxItem("(None)", "", "", "", 0))
            .Items.Add(New RentaRio.FlatComboBoxItem("Avery", "", "", "", 1))
            .Items.Add(New RentaRio.FlatComboBoxItem("Avery Weigh-Tronix", "", "", "", 3))
            .Items.Add(New RentaRio.FlatComboBoxItem("Jadever", "", "", "", 2))
            .Items.Add(New RentaRio.FlatComboBoxItem("CAS CI-2001A/B", "", "", "", 4))
            .Items.Add(New RentaRio.FlatComboBoxItem("Delmer CAS C1-2001 A", "", "", "", 5))
            .Items.Add(New RentaRio.FlatComboBoxItem("Endel", "", "", "", 6))
            .Items.Add(New RentaRio.FlatComboBoxItem("Avery Weigh-Tronix E1010", "", "", "", 7))
            .Items.Add(New RentaRio.FlatComboBoxItem("Delmer Z2", "", "", "", 8))
            If mySettings("ScalesCOMPort2") = "" Or mySettings("ScalesType2") Is Nothing Then
                SystemFunctions.SelectComboItem(cboScaleType2, 0, True)
            Else
                Try
                    SystemFunctions.SelectComboItem(cboScaleType2, Integer.Parse(mySettings("ScalesType2")), True)
                Catch ex As Exception
                    SystemFunctions.SelectComboItem(cboScaleType2, 0, True)
                End Try
            End If
        End With
        ' Each item's Index is its loop counter, so it always equals its position in the list. The
        ' default-port search below relies on this when it assigns obj.Index to SelectedIndex.
        For i As Integer = 0 To My.Computer.Ports.SerialPortNames.Count - 1
            Dim S As String = My.Computer.Ports.SerialPortNames(i)
            cboCOMPort.Items.Add(New RentaRio.FlatComboBoxItem(S, "", "", "", i))
        Next
        For i As Integer = 0 To My.Computer.Ports.SerialPortNames.Count - 1
            Dim S As String = My.Computer.Ports.SerialPortNames(i)
            cboCOMPort2.Items.Add(New RentaRio.FlatComboBoxItem(S, "", "", "", i))
        Next
        ' With no stored port, the first scale defaults to COM1, compared case-insensitively, or
        ' else to the first listed port. When the machine reports no ports, nothing is selected
        ' and the saved port text will be empty.
        If mySettings("ScalesCOMPort") = "" Or mySettings("ScalesCOMPort") Is Nothing Then
            If cboCOMPort.Items.Count > 0 Then
                Dim portFound As Boolean = False
                For Each obj As RentaRio.FlatComboBoxItem In cboCOMPort.Items
                    If obj.Col1.ToUpper() = "COM1" Then
                        cboCOMPort.SelectedIndex = obj.Index
                        portFound = True
                        Exit For
                    End If
                Next
                If Not portFound Then cboCOMPort.SelectedIndex = 0
            End If
        Else
            Try
                ' If assigning the stored name throws, the catch applies the same
                ' COM1-or-first-port default as above.
                cboCOMPort.Text = mySettings("ScalesCOMPort")
            Catch ex As Exception
                If cboCOMPort.Items.Count > 0 Then
                    Dim portFound As Boolean = False
                    For Each obj As RentaRio.FlatComboBoxItem In cboCOMPort.Items
                        If obj.Col1.ToUpper() = "COM1" Then
                            cboCOMPort.SelectedIndex = obj.Index
                            portFound = True
                            Exit For
                        End If
                    Next
                    If Not portFound Then cboCOMPort.SelectedIndex = 0
                End If
            End Try
        End If

        ' The second scale mirrors the first but defaults to COM2. If neither COM2 nor a stored
        ' port exists, both scales can end up on the same first port.
        If mySettings("ScalesCOMPort2") = "" Or mySettings("ScalesCOMPort2") Is Nothing Then
            If cboCOMPort2.Items.Count > 0 Then
                Dim portFound As Boolean = False
                For Each obj As RentaRio.FlatComboBoxItem In cboCOMPort2.Items
                    If obj.Col1.ToUpper() = "COM2" Then
                        cboCOMPort2.SelectedIndex = obj.Index
                        portFound = True
                        Exit For
                    End If
                Next
                If Not portFound Then cboCOMPort2.SelectedIndex = 0
            End If
        Else
            Try
                cboCOMPort2.Text = mySettings("ScalesCOMPort2")
            Catch ex As Exception
                If cboCOMPort2.Items.Count > 0 Then
                    Dim portFound As Boolean = False
                    For Each obj As RentaRio.FlatComboBoxItem In cboCOMPort2.Items
                        If obj.Col1.ToUpper() = "COM2" Then
                            cboCOMPort2.SelectedIndex = obj.Index
                            portFound = True
                            Exit For
                        End If
                    Next
                    If Not portFound Then cboCOMPort2.SelectedIndex = 0
                End If
            End Try
        End If

        ' A missing kiosk flag is written back as True, so kiosk mode is on by default. That value
        ' reaches storage only if Accept is pressed.
        If mySettings("IsKiosk") = Nothing Then mySettings("IsKiosk") = True
        chkKiosk.Checked = CBool(mySettings("IsKiosk"))
        ' Disables the second scale when the first is "(None)" after loading, whether or not the
        ' change handler ran while the lists were filled.
        If cboScaleType.SelectedIndex = 0 Then
            cboScaleType2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' All five settings are assigned before SaveNow. If any step throws, the error is logged, the
    ''' form stays open, and values already assigned remain in mySettings unsaved.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            mySettings("ScalesCOMPort") = cboCOMPort.Text
            mySettings("ScalesType") = cboScaleType.ID()
            mySettings("ScalesCOMPort2") = cboCOMPort2.Text
            mySettings("ScalesType2") = cboScaleType2.ID()
            mySettings("IsKiosk") = chkKiosk.Checked
            mySettings.SaveNow()
            Me.Close()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSettings btnAccept_Click")
        End Try
    End Sub

    Private Sub cbo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScaleType.GotFocus, _
            cboCOMPort.GotFocus
        ' sender is typed Object, so BackColor is bound late at run time. Only the first
        ' scale-type and port lists get this highlight.
        sender.BackColor = Color.Yellow
    End Sub

    Private Sub cbo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            cboScaleType.LostFocus, cboCOMPort.LostFocus
        sender.BackColor = SystemColors.Window
    End Sub

    Private Sub TableLayoutPanel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel1.Paint

    End Sub

    ''' <summary>
    ''' A second scale is configurable only alongside a first one. Choosing "(None)" resets the
    ''' second list to index 0 and disables it, so Accept then stores the second list's "(None)"
    ''' entry.
    ''' </summary>
    Private Sub cboScaleType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScaleType.SelectedIndexChanged
        If cboScaleType.SelectedIndex = 0 Then
            If cboScaleType2.SelectedIndex <> 0 Then
                If cboScaleType2.Items.Count > 0 Then
                    cboScaleType2.SelectedIndex = 0
                End If
            End If
            cboScaleType2.Enabled = False
        Else
            cboScaleType2.Enabled = True
        End If
    End Sub

    Private Sub cboScaleType2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScaleType2.SelectedIndexChanged

    End Sub
End Class
