Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace TTOffice

    ''' <summary>
    ''' Opens T&amp;T Office screens as a menu click does (frmMain.MenuAction: LoadFormPermissions for the menu ID, then
    ''' 013 Forms.Show loading the form from Lanvalor.TT.Office.exe, Asm "") and works their grids as a user does.
    ''' </summary>
    Public Module OfficeScreens

        Public Function Open(ByVal pMenuID As Integer, ByVal pAction As String) As Form
            TTCore.TTDatabase.SignInAdmin()
            UserGlobals.LoadFormPermissions(eApplication.PMOffice, pMenuID)
            Dim dta() As String = pAction.Split(";"c)
            SystemGlobals.Forms.Show(dta(1), CBool(dta(2)), dta(0), "")
            Ui.Pump()
            Dim f As Form = SystemGlobals.Forms.GetLoadedForm(dta(1))
            Assert.NotNull(f)
            Return f
        End Function

        Public Function Ctl(Of T As Control)(ByVal f As Control, ByVal name As String) As T
            Return CType(f.Controls.Find(name, True)(0), T)
        End Function

        ''' <summary>The index of the grid column showing a database column (its Name, or UserData where the screen sets no Name).</summary>
        Public Function Col(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pDBName As String) As Integer
            For c As Integer = 0 To grid.Cols.Count - 1
                If grid.Cols(c).Name = pDBName OrElse Convert.ToString(grid.Cols(c).UserData) = pDBName Then Return c
            Next
            Throw New InvalidOperationException("no column " & pDBName & " in " & grid.Name)
        End Function

        ''' <summary>GridInput.Type for a column found by Col.</summary>
        Public Sub TypeAt(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal pDBName As String, ByVal text As String)
            grid.Select(row, Col(grid, pDBName))
            Dim m As Func(Of String, Reflection.MethodInfo) = Function(n) GetType(C1.Win.C1FlexGrid.C1FlexGrid).GetMethod(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            m("OnKeyDown").Invoke(grid, {New KeyEventArgs(Keys.F2)})
            If grid.Editor Is Nothing Then Throw New InvalidOperationException("cell " & pDBName & " is not editable")
            grid.Editor.Text = text
            m("FinishEditing").Invoke(grid, {False})
        End Sub

        Public Function FindRow(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pDBName As String, ByVal value As Object) As Integer
            Dim c As Integer = Col(grid, pDBName)
            For r As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
                If Convert.ToString(grid(r, c)) = Convert.ToString(value) Then Return r
            Next
            Return -1
        End Function

        ''' <summary>Selects the row and deletes it (button or Delete key); run inside Ui.Run answering Yes.</summary>
        Public Sub DeleteRow(ByVal f As Form, ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, Optional ByVal pByKey As Boolean = False)
            ' As a click on the grid: screens with two grids delete from the one that last had focus.
            If Not grid.Focus() Then GetType(Control).GetMethod("OnGotFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {EventArgs.Empty})
            grid.Select(row, 1)
            If pByKey Then
                GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New KeyEventArgs(Keys.Delete)})
            Else
                Ctl(Of Button)(f, "btnDelete").PerformClick()
            End If
            Ui.Pump()
        End Sub

        ''' <summary>
        ''' The job of an admin grid: add a row by typing its name in the add row, rename it, delete it (soft: RecordStatus
        ''' 201, and the grid no longer lists it). The row is removed from the table after.
        ''' </summary>
        Public Sub AddEditDelete(ByVal pMenuID As Integer, ByVal pAction As String, ByVal pGrid As String, ByVal pTable As String, ByVal pIDCol As String, ByVal pNameCol As String, Optional ByVal pDeleteByKey As Boolean = False)
            AddEditDelete(pMenuID, pAction, pGrid, pTable, pIDCol, pNameCol, NewName("T"), pNameCol, NewName("R"), pDeleteByKey)
        End Sub

        ''' <summary>
        ''' The same with a typed add column and an edited column: pSetup readies the screen (a combo choice, the add
        ''' row's other mandatory cells) before pAddCol gets pAddText.
        ''' </summary>
        Public Sub AddEditDelete(ByVal pMenuID As Integer, ByVal pAction As String, ByVal pGrid As String, ByVal pTable As String, ByVal pIDCol As String,
                                 ByVal pAddCol As String, ByVal pAddText As String, ByVal pEditCol As String, ByVal pEditText As String,
                                 Optional ByVal pDeleteByKey As Boolean = False, Optional ByVal pSetup As Action(Of Form, C1.Win.C1FlexGrid.C1FlexGrid) = Nothing)
            Dim id As Integer = 0
            Dim lngLog As Long = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f As Form = Open(pMenuID, pAction)
                       Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, pGrid)
                       Dim intMax As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT IFNULL(MAX(" & pIDCol & "), 0) FROM " & pTable))
                       Try
                           If pSetup IsNot Nothing Then pSetup(f, grid)
                           TypeAt(grid, grid.Rows.Count - 1, pAddCol, pAddText)
                           id = CInt(TTCore.TTDatabase.Scalar("SELECT IFNULL(MAX(" & pIDCol & "), 0) FROM " & pTable))
                           Assert.True(id > intMax, pAddText & " not saved to " & pTable)

                           TypeAt(grid, FindRow(grid, pIDCol, id), pEditCol, pEditText)
                           Dim saved As Object = TTCore.TTDatabase.Scalar("SELECT " & pEditCol & " FROM " & pTable & " WHERE " & pIDCol & " = " & id)
                           If IsNumeric(pEditText) Then Assert.Equal(CDbl(pEditText), CDbl(saved)) Else Assert.Equal(pEditText, CStr(saved))

                           DeleteRow(f, grid, FindRow(grid, pIDCol, id), pDeleteByKey)

                           Assert.Equal(201, Status(pTable, pIDCol, id))
                           Assert.Equal(-1, FindRow(grid, pIDCol, id))
                           Assert.Empty(ui.Messages.Where(Function(m) Not m.Contains("?")))
                           Assert.DoesNotContain(pAction.Split(";"c)(1), ProcurementFixture.ErrorsSince(lngLog))
                       Finally
                           If id > intMax Then Remove(pTable, pIDCol, id)
                           CloseAll()
                       End Try
                   End Sub)
        End Sub

        Public Function Status(ByVal pTable As String, ByVal pIDCol As String, ByVal pID As Integer) As Integer
            Return CInt(TTCore.TTDatabase.Scalar("SELECT RecordStatus FROM " & pTable & " WHERE " & pIDCol & " = " & pID))
        End Function

        Public Sub Remove(ByVal pTable As String, ByVal pIDCol As String, ByVal pID As Integer)
            TTCore.TTDatabase.Scalar("DELETE FROM " & pTable & " WHERE " & pIDCol & " = " & pID)
        End Sub

        Public Sub CloseAll()
            SystemGlobals.Forms.CloseAll()
            Ui.Pump()
        End Sub

        Public Function NewName(ByVal pPrefix As String) As String
            Return pPrefix & Guid.NewGuid.ToString("N").Substring(0, 8)
        End Function
    End Module

End Namespace
