Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports RentaRio

Namespace DemandForecast

    ''' <summary>
    ''' Opens the Demand Forecast screens as T&amp;T Office does from their menu rows (LoadFormPermissions, then Lanvalor.TT.Common's Forms.Show
    ''' loading Lanvalor.TT.DemandForecast.dll from AppPath into an MDI parent) and reaches their controls and handlers
    ''' by name, the way a user's clicks reach them.
    ''' </summary>
    Public Module DemandScreens

        Public Const ModuleAssembly As String = "Lanvalor.TT.DemandForecast"
        Private mdi As Form

        Public Function ShowScreen(ByVal pForm As String) As Form
            TTCore.TTDatabase.SignInAdmin()
            If mdi Is Nothing OrElse mdi.IsDisposed Then
                mdi = New Form With {.IsMdiContainer = True, .Width = 1200, .Height = 800}
                mdi.Show()
                SystemGlobals.Forms.SetMDIForm(mdi)
            End If
            ' As frmMain's MenuAction: the screen's rights for its menu row, then Forms.Show of "Asm;Form;MdiChild".
            Dim intMenuID As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT MenuID FROM APP_Menu WHERE MenuAction = '" & ModuleAssembly & ";" & pForm & ";True'"))
            UserGlobals.LoadFormPermissions(eApplication.PMOffice, intMenuID)
            SystemGlobals.Forms.Show(pForm, True, ModuleAssembly)
            Dim frm As Form = SystemGlobals.Forms.GetLoadedForm(pForm)
            If frm Is Nothing Then Throw New InvalidOperationException(pForm & " did not open; see " & SystemGlobals.AppPath & "ErrorLog.log")
            Application.DoEvents()
            Return frm
        End Function

        Public Sub CloseScreen(ByVal frm As Form)
            SystemGlobals.Forms.Remove(frm)
            If Not frm.IsDisposed Then frm.Close()
            Application.DoEvents()
        End Sub

        Public Function Ctl(Of T As Control)(ByVal frm As Form, ByVal pName As String) As T
            Return CType(frm.Controls.Find(pName, True).Single(), T)
        End Function

        ''' <summary>
        ''' Runs the screen's handler pName (a Handles method) with the sender and event arguments its event passes.
        ''' </summary>
        Public Sub Raise(ByVal frm As Form, ByVal pName As String, ByVal sender As Object, ByVal e As EventArgs)
            Dim m As MethodInfo = frm.GetType.GetMethod(pName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            Try
                m.Invoke(frm, New Object() {sender, e})
            Catch ex As TargetInvocationException
                Throw ex.InnerException
            End Try
        End Sub

        ''' <summary>
        ''' Selects the combo item whose text is pText (raising SelectedIndexChanged as a user's choice does).
        ''' </summary>
        Public Sub Choose(ByVal cbo As FlatComboBox, ByVal pText As String)
            For i As Integer = 0 To cbo.Items.Count - 1
                If CType(cbo.Items(i), FlatComboBoxItem).Text = pText Then
                    cbo.SelectedIndex = i
                    Return
                End If
            Next
            Throw New ArgumentException(pText & " is not in " & cbo.Name)
        End Sub

        ''' <summary>
        ''' Runs pAction (a user's steps on a screen) answering each message box it shows with the first of pButtons
        ''' the box has (closing it when it has none), so that no modal box stops an unattended run; returns the
        ''' boxes' texts.
        ''' </summary>
        Public Function Answer(ByVal pAction As Action, ByVal ParamArray pButtons() As String) As List(Of String)
            Dim texts As New List(Of String)
            Dim tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                         If f.GetType.Name.Contains("MessageBox") Then
                                             ' Mono's message box draws its text itself and keeps it in msgbox_text.
                                             Dim fld As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                             texts.Add(If(fld Is Nothing, String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)), CStr(fld.GetValue(f))))
                                             Dim btns = f.Controls.OfType(Of Button).ToList
                                             Dim btn As Button = pButtons.Select(Function(b) btns.FirstOrDefault(Function(x) x.Text.Replace("&", "") = b)).FirstOrDefault(Function(x) x IsNot Nothing)
                                             If btn IsNot Nothing Then btn.PerformClick() Else f.Close()
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            Try
                pAction()
            Finally
                tmr.Stop()
                tmr.Dispose()
            End Try
            Return texts
        End Function

        Public Function Exec(ByVal pSQL As String) As Integer
            Return New SqlCommand(pSQL, SystemGlobals.PMdb.cnn).ExecuteNonQuery()
        End Function

        Public Function Table(ByVal pSQL As String) As DataTable
            Dim dt As New DataTable
            Using da As New SqlDataAdapter(New SqlCommand(pSQL, SystemGlobals.PMdb.cnn))
                da.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Inserts a row and returns its new ID (MAX of pIDField, as Lanvalor.TT.Common's clsColumnList does).
        ''' </summary>
        Public Function Insert(ByVal pTable As String, ByVal pIDField As String, ByVal pColumns As String, ByVal pValues As String) As Integer
            Exec("INSERT INTO " & pTable & " (" & pColumns & ") VALUES (" & pValues & ")")
            Return CInt(TTCore.TTDatabase.Scalar("SELECT MAX(" & pIDField & ") FROM " & pTable))
        End Function

        ''' <summary>
        ''' A text no other test run uses, for names of the rows a test makes.
        ''' </summary>
        Public Function Unique(ByVal pPrefix As String) As String
            Return pPrefix & " " & Guid.NewGuid.ToString("N").Substring(0, 8)
        End Function

        ''' <summary>
        ''' The Monday of the ISO week holding pDate.
        ''' </summary>
        Public Function Monday(ByVal pDate As Date) As Date
            Return pDate.Date.AddDays(-((CInt(pDate.DayOfWeek) + 6) Mod 7))
        End Function

    End Module

End Namespace
