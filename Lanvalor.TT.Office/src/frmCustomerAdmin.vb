' Maintains customers in a tree grid and writes each cell edit straight to PM_Customer. Load runs
' in a fixed order: it reads permissions, fills the lookup dictionaries, then builds the grid,
' where those same dictionary objects become the display maps of the ID columns. Refilling a
' dictionary later, as AfterEdit does for customers, updates the grid's map in place. Every query
' runs on the single shared connection, so each reader is closed before the next command runs.
' Deleting sets RecordStatus to 201, and every query here filters RecordStatus < 201.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common

Public Class frmCustomerAdmin
  ''' <summary>
  ''' Keyed by CountryID with the country name as value, so the CountryID and DelCountryID columns
  ''' show names but store IDs.
  ''' </summary>
  Private cboCountry As New Collections.Specialized.ListDictionary()
  ''' <summary>
  ''' Map for ParentCustomerID: key 0 holds the default caption, meaning no parent, and the other
  ''' keys are CustomerIDs of customers that are not deleted.
  ''' </summary>
  Private cboCustomer As New Collections.Specialized.ListDictionary()
  Private cboCurrency As New Collections.Specialized.ListDictionary()
  ''' <summary>
  ''' Starts True and is narrowed at load by table permission and the user's screen edit right; it
  ''' is passed to FormatGrid and checked before the Delete key clears a cell.
  ''' </summary>
  Private blnCanEdit As Boolean = True
  ''' <summary>
  ''' Fixed codes 1 to 4 for the InvoiceCategory column; no query feeds this map.
  ''' </summary>
  Private cboInvoiceCategory As New Collections.Specialized.ListDictionary()

  Private Sub frmCustomerAdmin_Load(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles Me.Load
    Try
      ' Find out whether the user can change the data on this screen
      With New clsTablePermission(Common.SystemGlobals.PMdb.cnn, "PM_Customer")
        blnCanEdit = .AllowEdit
      End With

      ' Delete is only possible when the table allows edits and the user has the screen delete
      ' right; if the table forbids edits, both delete and edit stay off.
      btnDelete.Enabled = blnCanEdit

      If blnCanEdit Then
        btnDelete.Enabled = UserGlobals.blnScreenDelete
        blnCanEdit = UserGlobals.blnScreenEdit
      End If

      FormatGrid(flexCustomers, blnCanEdit, False, True)
      FillCountryCombo()
      FillInvoiceCategoryCombo()
      FillCustomerCombo()
      FillGrid()
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin_Load")
    End Try
  End Sub

  Private Sub frmSupplierAdmin_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    On Error Resume Next
    ' Keeps the button group 5 pixels from the right edge and lets the customer group fill the
    ' space that remains; On Error Resume Next lets the later assignments run if one fails.
    grpButtons.Left = Me.Width - grpButtons.Width - 5
    grpCustomers.Width = grpButtons.Left - grpCustomers.Left - 5
    grpCustomers.Height = Me.Height - grpCustomers.Top - 5
  End Sub

  Private Sub FillInvoiceCategoryCombo()
    Try
      SystemFunctions.Hourglass(True)

      ' ListDictionary.Add throws on a duplicate key, so the list is cleared before any refill.
      cboInvoiceCategory.Clear()
      cboInvoiceCategory.Add(1, "Invoice")
      cboInvoiceCategory.Add(2, "Export")
      cboInvoiceCategory.Add(3, "Market")
      cboInvoiceCategory.Add(4, "Door Sales")

      SystemFunctions.Hourglass(False)

    Catch ex As SqlException
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin FillInvoiceCategoryCombo SqlException")
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin FillInvoiceCategoryCombo")
    End Try
  End Sub


  Private Sub FillCountryCombo()
    Try
      SystemFunctions.Hourglass(True)

      ' Fill the Country combo
      SystemGlobals.SQL = "SELECT * FROM APP_Country ORDER BY Country"
      Dim SQLC As New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
      Dim myReader As SqlDataReader = SQLC.ExecuteReader()
      cboCountry.Clear()

      While myReader.Read()
        cboCountry.Add(myReader("CountryID"), myReader("Country"))
      End While

      ' The reader must be closed before the currency command runs on the same connection.
      myReader.Close()



      ' Fill the Currency combo
      SystemGlobals.SQL = "SELECT * FROM APP_Currency ORDER BY CurrencyCode"
      SQLC = New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
      myReader = SQLC.ExecuteReader()

      cboCurrency.Clear()
      While myReader.Read()
        ' The shown text joins the code and the name, for example code EUR and name Euro give "EUR
        ' (Euro)".
        cboCurrency.Add(myReader("CurrencyID"), myReader("CurrencyCode") & " (" & _
                                                myReader("Currency") & ")")
      End While

      myReader.Close()
      SystemFunctions.Hourglass(False)

    Catch ex As SqlException
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin FillCountryCombo SqlException")
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin FillCountryCombo")
    End Try
  End Sub

  Private Sub FillCustomerCombo()
    Try
      SystemFunctions.Hourglass(True)

      ' RecordStatus 201 is the soft-delete mark set by btnDelete, so deleted customers cannot be
      ' picked as parents.
      SystemGlobals.SQL = "SELECT * FROM PM_Customer WHERE (RecordStatus < 201) ORDER BY CustomerName"
      Dim SQLC As New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
      Dim myReader As SqlDataReader = SQLC.ExecuteReader()

      ' Set the first Combobox entry (the blank value)
      cboCustomer.Clear()
      ' Key 0 is the blank choice; AfterEdit turns a parent of 0 into DBNull, so picking it makes
      ' the customer a root row.
      cboCustomer.Add(0, Common.SystemGlobals.myCaptions.ReadCaption(CStr(eCaptionList.Default)))
      While myReader.Read()
        cboCustomer.Add(myReader("CustomerID"), myReader("CustomerName"))
      End While
      myReader.Close()

      SystemFunctions.Hourglass(False)

    Catch ex As SqlException
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin FillCustomerCombo SqlException")
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin FillCustomerCombo")
    End Try
  End Sub


  Private Sub FillGrid()
    Dim myReader As SqlDataReader = Nothing
    Try
      SystemFunctions.Hourglass(True)

      ' Code elsewhere uses column positions from this SELECT: 0 CustomerID (the hidden record
      ' key), 1 CustomerCode, 2 CustomerName, 3 ParentCustomerID and 16 CustomerLabelText.
      ' Reordering these fields breaks AfterEdit, Reorder and btnDelete.
      SystemGlobals.SQL = "SELECT CustomerID, CustomerCode, CustomerName," & _
                                 " ParentCustomerID, CustomerGroup," & _
                                 " Address1, Address2, Address3, Address4, Postcode, CountryID," & _
                                 " EMail, TransitDays, DispatchTime," & _
                                 " CurrencyID, DefaultVAT, CustomerLabelText, SupplierCode," & _
                                 " ISNULL(DoNotInvoice,0) as DoNotInvoice, InvoiceCategory as [InvoiceCategory]," & _
                                 " DelAddress1, DelAddress2, DelAddress3, DelAddress4, DelPostcode, DelCountryID,Hide" & _
                              " FROM PM_Customer" & _
                              " WHERE (RecordStatus < 201) ORDER BY CustomerName"
      Dim SQLC As New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
      myReader = SQLC.ExecuteReader()

      With flexCustomers
        .Redraw() = False

        ' The grid is rebuilt from nothing on every call, and its column count follows the
        ' reader's fields.
        .Clear()
        .Rows.Count = 0
        .Cols.Count = myReader.FieldCount

        ' Set captions from the database
        Dim row = .Rows.Add()
        For intCount As Integer = 0 To myReader.FieldCount - 1
          ' Row 0 gets the captions and becomes the fixed header once the loop ends.
          row(intCount) = Common.SystemGlobals.myCaptions.ReadDBCaption(myReader.GetName(intCount))
          .Cols(intCount).Name = myReader.GetName(intCount)
          .Cols(intCount).UserData = myReader.GetName(intCount)

          Select Case .Cols(intCount).UserData.ToString()
            Case "ParentCustomerID"
              .Cols(intCount).DataMap = cboCustomer

            Case "CustomerName"
              ' Freezes all columns up to CustomerName: at index 2 that gives 3 frozen columns,
              ' including the hidden ID.
              .Cols.Frozen = intCount + 1

            Case "CountryID", "DelCountryID"
              .Cols(intCount).DataMap = cboCountry

            Case "InvoiceCategory"
              .Cols(intCount).DataMap = cboInvoiceCategory

            Case "CurrencyID"
              .Cols(intCount).DataMap = cboCurrency

            Case "TransitDays", "DispatchTime"
              .Cols(intCount).DataType = GetType(Integer)

            Case "DefaultVAT"
              .Cols(intCount).DataType = GetType(Single)

            Case "Hide", "DoNotInvoice"
              .Cols(intCount).DataType = GetType(Boolean)

            Case "SupplierCode"
              .Cols(intCount).DataType = GetType(String)

          End Select
        Next
        .Rows.Fixed = 1
        .Tree.Column = 1
        .Tree.Style = TreeStyleFlags.SimpleLeaf

        ' Hide the ID column
        .Cols(0).Visible = False

        ' Set each row of the grid as a node and put the children underneath the parent 
        If myReader.HasRows() Then
          ' Every row starts as a root node; parent links are made only after all rows are loaded,
          ' because rows come in name order and a parent may come after its child.
          While myReader.Read()
            row = .Rows.Add()
            row.IsNode = True

            For intCount As Integer = 0 To myReader.FieldCount - 1
              row(intCount) = myReader(intCount)
            Next

            row.Node.Level = 0

          End While

' Each move changes row positions, so the scan restarts from the top after every move. A moved row
' is no longer level 0 and is never taken again, so the loop ends. For example, a row whose parent
' is 3 is moved under the row whose column 0 is 3, one level deeper. A DBNull parent is not
' numeric, so that row stays a root.
Reorder:
          ' Order the level 1 children under the parent
          For intCountP As Integer = 1 To .Rows.Count - 1
            Dim drP As Row = .Rows(intCountP)
            If IsNumeric(drP(3)) And drP.Node.Level = 0 Then
              For intCountC As Integer = 1 To .Rows.Count - 1
                If .Item(intCountC, 0) = drP(3) Then
                  Dim nodParent As Node = .Rows(intCountC).Node
                  drP.Node.Move(NodeMoveEnum.ChildOf, nodParent)

                  drP.Node.Level = nodParent.Level + 1
                  GoTo Reorder
                End If
              Next
            End If
          Next
        End If

        ' Give scope for a new row
        If UserGlobals.blnScreenAdd Then
          ' A blank row at the bottom takes new customers; FormatNewRow acts on the grid's last
          ' row, which is this one.
          row = .Rows.Add()
          FormatNewRow()
        End If

        ' Auto size the columns
        .AutoSizeCols(0, .Cols.Count - 1, 2)
      End With

      ' PM_122 : add customer group combo 
      myReader.Close() ' the combo reads on the same connection, which allows one open reader
      ' Each group is added after a leading pipe. In C1FlexGrid a list that starts with a pipe
      ' lets the user type a new group as well as pick one.
      flexCustomers.Cols("CustomerGroup").ComboList = GetCustomerGroupCombo(1)

    Catch ex As SqlException
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin FillGrid SqlException", eErrorLevel.medium)
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin FillGrid")
    Finally
      ' Runs on every path, so a reader left open by an exception is closed and drawing and the
      ' cursor are restored.
      If Not myReader Is Nothing Then
        If Not myReader.IsClosed Then
          myReader.Close()
        End If
      End If
      flexCustomers.Redraw() = True
      SystemFunctions.Hourglass(False)
    End Try
  End Sub
  ' PM_122 : add customer group combo 
  Private Function GetCustomerGroupCombo(Optional ByVal lngStockTypeID As Long = 1) As String
    ' Stays empty if the query fails, since errors are logged and not raised; groups North and
    ' South give "|North|South".
    Dim strCombo As String = ""
    Try
      SystemFunctions.Hourglass(True)

      SystemGlobals.SQL = "SELECT DISTINCT CustomerGroup FROM PM_Customer WHERE (CustomerGroup IS NOT NULL) ORDER BY CustomerGroup"
      Dim SQLC As New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
      Dim myReader As SqlDataReader = SQLC.ExecuteReader()

      While myReader.Read()
        strCombo = strCombo & "|" & myReader("CustomerGroup")
      End While

      myReader.Close()
      SystemFunctions.Hourglass(False)

    Catch ex As SqlException
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin GetCustomerGroupCombo SqlException")
    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin GetCustomerGroupCombo")
    End Try

    Return strCombo
  End Function

  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Common.SystemGlobals.Forms.Remove(Me)
  End Sub

  ''' <summary>
  ''' Saves only the edited cell. A row with an ID above 0 is updated, and a new row is inserted
  ''' once it has a code or a name. The customer map is then refilled so parent choices stay
  ''' current.
  ''' </summary>
  Private Sub flexCustomers_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles flexCustomers.AfterEdit

    'Check to see if we need a new row
    'The entire row must be empty so that it is blank and ready for data entry. If it is not blank
    'then we have a record and if we have made a change then update it
    Try

      With flexCustomers
        .AutoSizeCol(e.Col, 2)
        Dim cl As New clsColumnList("PM_Customer")
        Dim intRecordID As Integer, intRow As Integer
        Dim nodParent As Node

        ' A blank parent or the key-0 choice is stored as DBNull, so it is written as NULL and the
        ' row counts as a root.
        If SystemFunctions.NullToZero(.Item(e.Row, 3)) = 0 Then
          .Item(e.Row, 3) = System.DBNull.Value
        End If
        'Now deal with the updates or inserts
        ' Special handling for the IsNode column
        If e.Col = 16 Then
          ' The third argument is True only for column 16, which in FillGrid's SELECT is
          ' CustomerLabelText.
          cl.AddFieldValue(CType(.Cols(e.Col).UserData, String), .Item(e.Row, e.Col), True)
        Else
          cl.AddFieldValue(CType(.Cols(e.Col).UserData, String), .Item(e.Row, e.Col), False)
        End If


        ' Update or insert the record
        If SystemFunctions.NullToZero(.Item(e.Row, 0)) > 0 Then
          ' Update the record
          intRecordID = .Item(e.Row, 0)

          ' Handle the change of level
          If e.Col = 3 Then
            If SystemFunctions.IsNull(.Item(e.Row, 3)) Then
              ' Must be a level 1
              .Rows(e.Row).Node.Level = 0
              ' A root row is stored as CustomerLevel 1, one more than its node level of 0.
              cl.AddFieldValue("CustomerLevel", 1, False)
            Else
              ' Must be level 2 or higher
              Dim blnHasParent As Boolean
              ' Finds the row whose ID equals the new parent and moves this row beneath it.
              ' CustomerLevel is stored one above the node level, so a child of a root has node
              ' level 1 and CustomerLevel 2. If no row matches, the level is left as it is.
              For intRow = 1 To .Rows.Count - 1
                blnHasParent = .Item(intRow, 0) = .Item(e.Row, 3)
                If blnHasParent Then
                  nodParent = .Rows(intRow).Node
                  .Rows(e.Row).Node.Move(NodeMoveEnum.ChildOf, nodParent)

                  .Rows(e.Row).Node.Level = nodParent.Level + 1
                  cl.AddFieldValue("CustomerLevel", .Rows(e.Row).Node.Level + 1, False)
                  Exit For
                End If
              Next
            End If
          End If

          SystemGlobals.SQL = cl.BuildUpdateCommand("CustomerID = " & CType(intRecordID, String), True)
          Dim SQLC As New SqlCommand(SystemGlobals.SQL, Common.SystemGlobals.PMdb.cnn)
          SQLC.ExecuteNonQuery()
        Else
          'Check to see if we actually have data entered for the record
          'If not then exit the sub
          If Not SystemFunctions.IsNull(.Item(e.Row, 1)) Or Not SystemFunctions.IsNull(.Item(e.Row, 2)) Then


            ' Insert the record
            .Item(e.Row, 0) = cl.ExecuteAppend(Common.SystemGlobals.PMdb.cnn, "CustomerID")

            'Add a new blank row for the user
            Dim row As Row = .Rows.Add()
            FormatNewRow()
          End If
        End If
      End With

      ' Requery the combo
      FillCustomerCombo()

    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin flexCustomers_AfterEdit", eErrorLevel.low)
    End Try
  End Sub

  Private Sub frmCustomerAdmin_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    ' Auto size the columns
    flexCustomers.AutoSizeCols(0, flexCustomers.Cols.Count - 1, 2)
  End Sub

  Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
    With flexCustomers
      ' Row 0 is the header, and an ID of 0 marks the unsaved blank row; neither can be deleted.
      If .Row > 0 AndAlso _
        SystemFunctions.NullToZero(.Item(.Row, 0)) > 0 Then
        If MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0006"), SystemGlobals.MyApp, _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                           MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
          Dim cl As New clsColumnList("PM_Customer")
          ' A soft delete: RecordStatus 201 drops the customer from every query here, which all
          ' filter below 201, and FillGrid then reloads.
          cl.AddFieldValue("RecordStatus", 201, False)
          cl.ExecuteUpdate(Common.SystemGlobals.PMdb.cnn, "CustomerID = " & .Item(.Row, 0), True)
          FillGrid()
        End If
      End If
    End With
  End Sub

  Private Sub FormatNewRow()
    Try
      ' Always formats the grid's last row, so callers must add the row before calling this.
      Dim row As Row = flexCustomers.Rows(flexCustomers.Rows.Count - 1)
      row.IsNode = True
      row.Node.Level = 0

      ' Initialise the VAT column with the current rate
      For intCount As Integer = 0 To flexCustomers.Cols.Count - 1
        Select Case flexCustomers.Cols(intCount).UserData.ToString()
          Case "DefaultVAT"
            ' New rows start with a DefaultVAT of 17.5 and Hide set to 0, which shows as unchecked
            ' in the Boolean column.
            row.Item(intCount) = 17.5

          Case "Hide"
            row.Item(intCount) = 0

        End Select
      Next

    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAdmin FormatNewRow")
    End Try
  End Sub

  Private Sub flexCustomers_KeyUp(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexCustomers.KeyUp
    If e.KeyCode = Keys.Delete Then
      ' Don't allow edit by delete key
      If Not blnCanEdit Then Exit Sub

      With flexCustomers
        Dim strFieldName As String = .Cols(.Col).UserData.ToString
        ' Only lookup columns are cleared this way; the handler is then called directly so the
        ' cleared value is saved like a normal edit. A cleared parent becomes DBNull and the row
        ' becomes a root.
        If strFieldName = "ParentCustomerID" _
        OrElse strFieldName = "CountryID" _
        OrElse strFieldName = "DelCountryID" _
        OrElse strFieldName = "CurrencyID" Then

          .SetData(.Row, .Col, Nothing, True)
          flexCustomers_AfterEdit(sender, New RowColEventArgs(.Row, .Col))

        End If
      End With
    End If
  End Sub

  Private Sub flexCustomers_ValidateEdit(ByVal sender As Object, _
  ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) _
  Handles flexCustomers.ValidateEdit
    Dim grd As C1FlexGrid = flexCustomers

    Select Case grd.Cols(e.Col).Name
      Case "CustomerName", "CustomerCode"
        ' Trim makes a name or code of only spaces count as blank; e.Cancel keeps the editor open
        ' until a value is entered.
        If grd.Editor.Text.Trim = "" Then
          MessageBox.Show(Common.SystemGlobals.myCaptions.ReadCaption("MSG_0100"), SystemGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          e.Cancel = True
        End If

    End Select

  End Sub

  Private Sub flexCustomers_Click(ByVal sender As Object, _
  ByVal e As System.EventArgs) Handles flexCustomers.Click
  End Sub
  ' PM_122 : add customer drop down to the Customer Group column
  Private Sub flexCustomers_BeforeEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles flexCustomers.BeforeEdit
    Try
      Dim grd As C1FlexGrid = flexCustomers

      ' The group list is rebuilt each time an edit starts, so groups saved in other rows since
      ' load are offered too.
      Select Case grd.Cols(e.Col).Name
        Case "CustomerGroup"

          SystemFunctions.Hourglass(True)
          Dim strSql As String = "SELECT DISTINCT CustomerGroup FROM PM_Customer WHERE (CustomerGroup IS NOT NULL) " & _
                                  " ORDER BY CustomerGroup"

          Dim SQLC As New SqlCommand(strSql, Common.SystemGlobals.PMdb.cnn)
          Dim myReader As SqlDataReader = SQLC.ExecuteReader()
          Dim strCombo As String = ""
          While myReader.Read()
            strCombo = strCombo & "|" & myReader("CustomerGroup")
          End While
          myReader.Close()

          grd.Cols(e.Col).ComboList = strCombo
          SystemFunctions.Hourglass(False)
      End Select

    Catch ex As Exception
      Common.SystemGlobals.ErrLog.WriteToErrLog(ex, "frmStockCodeAdmin flexCustomers_BeforeEdit")
    End Try
  End Sub
End Class
