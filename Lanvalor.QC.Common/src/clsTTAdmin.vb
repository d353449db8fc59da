' Wraps administrative reads and writes of supplier, customer, location, stock code and related
' lookup data as stored-procedure calls on the shared connection SystemGlobals.myDb.cnn. Each
' instance holds one user ID, fixed at construction, which is sent as @UserID to procedures that
' take it. Query methods either fill a DataTable through DataFunctions.OpenDataTable or return a
' configured SqlCommand for the caller to run. Save methods push edited DataTable rows or single
' values and report success as a Boolean. The eTTList value picks the procedure family in
' GetListData, SaveListData and DeleteListItem, and errors are logged to SystemGlobals.ErrLog and
' turned into Nothing or False instead of being rethrown.
Imports System.Data
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class clsTTAdmin

    Private mUserID As Integer

    Public Sub New(pUserID As Integer)
        Me.mUserID = pUserID
    End Sub

    ''' <summary>
    ''' Copies the current user's ID once, at construction, so an instance keeps that ID even if
    ''' SystemGlobals.myUser changes later.
    ''' </summary>
    Public Sub New()
        mUserID = SystemGlobals.myUser.UserID
    End Sub

    ''' <summary>
    ''' dt stays Nothing unless the query succeeds, so callers must check for Nothing before binding
    ''' the result.
    ''' </summary>
    Public Function GetSuppliersEmail() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_Supplier_EmailAdminList"
            End With
            dt = DataFunctions.OpenDataTable(cmd)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetSuppliersEmail", eErrorLevel.High, "", False, 0)
        End Try
        Return dt
    End Function
#Region "StockCodes"

    ''' <summary>
    ''' Both filter strings go to the procedure unchanged, and the result is returned from inside
    ''' the Try; any failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetStockcodeLookupList(businessGroup As String, stockCodeSubGroup As String) As DataTable
        Try
            Dim cmd As New SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "PM_QRY_StockCode_LookupList"}
            cmd.Parameters.AddWithValue("@UserID", mUserID)
            cmd.Parameters.AddWithValue("@BusinessGroup", businessGroup)
            cmd.Parameters.AddWithValue("@StockCodeSubGroup", stockCodeSubGroup)
            Return DataFunctions.OpenDataTable(cmd)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetSuppliersEmail", eErrorLevel.High, "", False, 0)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Any scalar the procedure returns is ignored, so True only means no exception was raised.
    ''' </summary>
    Public Function SaveStockcodeVisibility(stockCodeId As Integer, hide As Boolean) As Boolean
        Try
            Dim cmd As New SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "PM_SAVE_StockCode_Visibility"}
            cmd.Parameters.AddWithValue("@UserID", mUserID)
            cmd.Parameters.AddWithValue("@StockCodeID", stockCodeId)
            cmd.Parameters.AddWithValue("@Hide", hide)
            cmd.ExecuteScalar()
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin SaveStockcodeVisibility", eErrorLevel.High, "", False, 0)
            Return False
        End Try
    End Function

    Public Function SaveStockcodeDefaultCount(stockCodeId As Integer, defaultCount As Integer?) As Boolean
        Try
            Dim cmd As New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_SAVE_StockCode_DefaultCount"
            End With
            cmd.Parameters.AddWithValue("@UserID", mUserID)
            cmd.Parameters.AddWithValue("@StockCodeID", stockCodeId)
            ' A nullable with no value would give a parameter whose Value is Nothing, which
            ' ADO.NET does not send as SQL NULL, so DBNull.Value is passed explicitly to let the
            ' procedure clear the default count.
            If defaultCount.HasValue Then
                cmd.Parameters.AddWithValue("@DefaultCount", defaultCount)
            Else
                cmd.Parameters.AddWithValue("@DefaultCount", DBNull.Value)
            End If
            cmd.ExecuteScalar()
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin SaveStockcodeDefaultCount", eErrorLevel.High, "", False, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the command without running it; the caller executes it. On failure this returns
    ''' Nothing, while most other Get...Command methods here still return the command.
    ''' </summary>
    Public Function GetUnitStockCodeComboCommand() As SqlCommand
        Try
            Dim cmd As New SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "PM_QRY_UnitStockCode_Combo"}
            cmd.Parameters.AddWithValue("@UserID", mUserID)
            Return cmd
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetUnitStockCodeCombo", eErrorLevel.High, "", False, 0)
            Return Nothing
        End Try
    End Function


    Public Function SaveStockcodeSupplier(stockCodeId As Integer, supplierID As Integer?) As Boolean
        Try
            Dim cmd As New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QAS_SAVE_StockCodeNew"
            End With
            cmd.Parameters.AddWithValue("@UserID", mUserID)
            cmd.Parameters.AddWithValue("@StockCodeID", stockCodeId)
            ' Same pattern as the default count: a missing supplier is sent as DBNull.Value so the
            ' procedure receives NULL and not an unset parameter.
            If supplierID.HasValue Then
                cmd.Parameters.AddWithValue("@SupplierID", supplierID)
            Else
                cmd.Parameters.AddWithValue("@SupplierID", DBNull.Value)
            End If
            cmd.ExecuteScalar()
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin SaveStockcodeDefaultCount", eErrorLevel.High, "", False, 0)
            Return False
        End Try
    End Function

    Public Function SaveStockcodeReplacement(oldStockCodeId As Integer, newStockCodeId As Integer) As Boolean
        Try
            Dim cmd As New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QAS_SAVE_StockCodeReplacement"
            End With
            cmd.Parameters.AddWithValue("@UserID", mUserID)
            cmd.Parameters.AddWithValue("@StockCodeID", oldStockCodeId)
            cmd.Parameters.AddWithValue("@NewStockCodeID", newStockCodeId)
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin SaveStockcodeDefaultCount", eErrorLevel.High, "", False, 0)
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' One command is reused for every row, and its parameters are rebuilt from the table's
    ''' columns, so column names must match the procedure's parameter names. Rows are saved one by
    ''' one with no transaction, so rows saved before a failure stay saved while the method returns
    ''' False.
    ''' </summary>
    Public Function SaveSuppliersEmail(dt As DataTable) As Boolean
        Dim ok As Boolean = False
        Try
            Dim row As DataRow
            Dim cmd As New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_SAVE_SupplierEmail"
            End With
            For Each row In dt.Rows
                ' Values of a deleted row cannot be read through the default row version, so those
                ' rows are skipped before any parameter is built from them.
                If row.RowState <> DataRowState.Deleted Then
                    cmd.Parameters.Clear()
                    For Each col As DataColumn In dt.Columns
                        Select Case col.ColumnName
                            Case "SupplierName", "SupplierCode" 'we don't save these
                            Case Else
                                ' Each column becomes a parameter named "@" plus the column name;
                                ' extra columns the procedure does not declare would make the call
                                ' fail.
                                cmd.Parameters.AddWithValue("@" & col.ColumnName, row(col.ColumnName))
                        End Select
                    Next
                    Select Case row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            ' The procedure must return a positive number per saved row. For
                            ' example, a result of 0 leaves ok False and exits at once; a DBNull
                            ' result makes CInt throw, which is logged, and False is returned too.
                            If CInt(cmd.ExecuteScalar) <= 0 Then
                                Exit Function
                            End If
                    End Select
                End If
            Next
            ok = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin SaveSuppliersEmail", eErrorLevel.High, "", False, 0)
        End Try
        Return ok
    End Function

    Public Function GetStockCodePackCustomers(Optional stockCodePackID? As Integer = Nothing) As DataTable
        Try
            Dim cmd = GetCommand("PM_QRY_StockCodePack_CustomerList")
            cmd.Parameters("@StockCodePackID").Value = stockCodePackID
            Return DataFunctions.OpenDataTable(cmd)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodePackCustomers", eErrorLevel.High, "", False, 0)
            Return Nothing
        End Try
    End Function
    Public Function SaveStockCodePackCustomers(stockCodePackID As Integer, customers As IEnumerable(Of Integer)) As Boolean
        Try
            ' A Nothing list is replaced by an empty sequence so ToCSV always runs on a real
            ' sequence.
            If customers Is Nothing Then
                customers = Enumerable.Empty(Of Integer)()
            End If
            Dim cmd = GetCommand("PM_SAVE_StockCodePack_CustomerList")
            cmd.Parameters("@StockCodePackID").Value = stockCodePackID
            ' The whole customer list goes to the procedure as one comma-separated string in a
            ' single call.
            cmd.Parameters("@CustomerID_LIST").Value = customers.ToCSV(",")
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodePackCustomers", eErrorLevel.High, "", False, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' FilterID is used only for SupplierStockCode and StockCodeLocation and is ignored for the
    ''' other lists. An eTTList value with no case leaves CommandText empty, the open fails, and
    ''' Nothing is returned.
    ''' </summary>
    Public Function GetListData(pList As eTTList, Optional FilterID As Integer? = Nothing) As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlCommand()
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                Select Case pList
                    Case eTTList.Supplier
                        .CommandText = "PM_QRY_Supplier_AdminList"
                    Case eTTList.Customer
                        .CommandText = "PM_QRY_Customer_AdminList"
                    Case eTTList.Location
                        .CommandText = "PM_QRY_Location_AdminList"
                    Case eTTList.StockCode
                        .CommandText = "PM_QRY_StockCode_AdminList"
                    Case eTTList.SupplierStockCode
                        .CommandText = "PM_QRY_StockCodePack_AdminList"
                        If FilterID.HasValue Then
                            cmd.Parameters.AddWithValue("@StockCodePackID", FilterID)
                        End If
                    Case eTTList.HarvestCrew
                        .CommandText = "PM_QRY_UserGroup_AdminList"
                        ' HarvestCrew lists read user groups with group type 1 for this instance's
                        ' user; SaveListData forces the same group type when saving them.
                        cmd.Parameters.AddWithValue("@GroupTypeID", 1)
                        cmd.Parameters.AddWithValue("@UserID", mUserID)
                    Case eTTList.StockCodeMix
                        .CommandText = "PM_QRY_StockCodeMix_AdminList"
                    Case eTTList.Region
                        .CommandText = "PM_QRY_Region_AdminList"
                    Case eTTList.StockCodeLocation
                        .CommandText = "PM_QRY_StockCodeLocation_AdminList"
                        If FilterID.HasValue Then
                            cmd.Parameters.AddWithValue("@LocationID", FilterID)
                        End If
                End Select
            End With
            dt = DataFunctions.OpenDataTable(cmd)
            ' Setting DefaultValue makes rows added later in the table start as False and not
            ' DBNull. StockCodeLocation sets no default, and every other list needs a Hide column
            ' in its result.
            Select Case pList
                Case eTTList.SupplierStockCode
                    dt.Columns("PrimarySupplier").DefaultValue = False
                Case eTTList.StockCodeLocation
                Case Else
                    ' dt is already filled at this point, so if the Hide column is missing the
                    ' exception is logged but the loaded table is still returned.
                    dt.Columns("Hide").DefaultValue = False
            End Select
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetListData", eErrorLevel.High, "", False, 0)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Maps each changed row onto the list's save procedure by parameter name and writes any new
    ''' key returned by the server back into the row. Rows are saved one by one with no transaction,
    ''' and a failing row stops the loop with earlier rows already saved.
    ''' </summary>
    Public Function SaveListData(pList As eTTList, dt As DataTable) As Boolean
        Dim ok As Boolean = False
        Try
            Dim row As DataRow
            Dim cmd As New SqlCommand
            Dim idColumn As String = String.Empty
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                Select Case pList
                    Case eTTList.Supplier
                        .CommandText = "PM_SAVE_Supplier"
                        idColumn = "SupplierID"
                    Case eTTList.Customer
                        .CommandText = "PM_SAVE_Customer"
                        idColumn = "CustomerID"
                    Case eTTList.Location
                        .CommandText = "PM_SAVE_Location"
                        idColumn = "LocationID"
                    Case eTTList.StockCode
                        .CommandText = "PM_SAVE_StockCode"
                        idColumn = "StockCodeID"
                    Case eTTList.SupplierStockCode
                        .CommandText = "PM_SAVE_StockCodePack"
                        idColumn = "StockCodePackID"
                    Case eTTList.HarvestCrew
                        .CommandText = "PM_SAVE_UserGroup"
                        idColumn = "UserGroupID"
                    Case eTTList.StockCodeMix
                        .CommandText = "PM_SAVE_StockCodeMix"
                        idColumn = "ProductMixID"
                    Case eTTList.Region
                        .CommandText = "PM_SAVE_Region"
                        idColumn = "RegionID"
                    Case eTTList.StockCodeLocation
                        .CommandText = "PM_SAVE_StockCodeLocation"
                        idColumn = "StockCodeLocationID"
                End Select
            End With
            ' DeriveParameters asks the server for the procedure's parameter list, which needs the
            ' shared connection to be open. Columns without a matching parameter are then ignored,
            ' and parameters without a matching column keep a Nothing value.
            SqlCommandBuilder.DeriveParameters(cmd)
            For Each row In dt.Rows
                ' Only Added and Modified rows are sent; deleted rows are left to DeleteListItem.
                If Not (row.RowState = DataRowState.Deleted Or row.RowState = DataRowState.Unchanged) Then
                    For Each param As SqlParameter In cmd.Parameters
                        ' Clears values left from the previous row so one row's data cannot leak
                        ' into the next row's call.
                        param.Value = Nothing
                    Next
                    Select Case pList
                        Case eTTList.HarvestCrew
                            ' Set after the reset but before the column copy, so a GroupTypeID
                            ' column in the table would overwrite this 1.
                            cmd.Parameters("@GroupTypeID").Value = 1
                    End Select
                    For Each col As DataColumn In dt.Columns
                        If (cmd.Parameters.Contains("@" & col.ColumnName)) Then
                            cmd.Parameters("@" & col.ColumnName).Value = row(col.ColumnName)
                        End If
                    Next
                    Select Case row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            ' The procedure must return the row's key. For example, a new Supplier
                            ' row with SupplierID DBNull that gets 42 back is stored as SupplierID
                            ' 42; a result of 0 or less exits with ok still False.
                            Dim key As Integer = CInt(cmd.ExecuteScalar)
                            If key <= 0 Then
                                Exit Function
                            End If
                            ' Only an empty ID is filled, so a modified row keeps its existing
                            ' key. The table must contain the ID column, or reading it throws and
                            ' the save reports False.
                            If Not String.IsNullOrEmpty(idColumn) AndAlso row(idColumn) Is DBNull.Value Then
                                row(idColumn) = key
                            End If
                    End Select
                End If
            Next
            ok = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin SaveListData", eErrorLevel.High, "", False, 0)
        End Try
        Return ok
    End Function

    ''' <summary>
    ''' Each list has its own delete procedure, keyed by the same ID names that SaveListData writes
    ''' back. True means only that ExecuteNonQuery did not throw, and failures are logged at Medium
    ''' level.
    ''' </summary>
    Public Function DeleteListItem(pList As eTTList, intID As Integer) As Boolean
        Dim ok As Boolean = False
        Try
            Dim cmd As New SqlCommand
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                Select Case pList
                    Case eTTList.Supplier
                        .CommandText = "PM_UP_Supplier_Delete"
                        .Parameters.AddWithValue("@SupplierID", intID)
                    Case eTTList.Customer
                        .CommandText = "PM_UP_Customer_Delete"
                        .Parameters.AddWithValue("@CustomerID", intID)
                    Case eTTList.Location
                        .CommandText = "PM_UP_Location_Delete"
                        .Parameters.AddWithValue("@LocationID", intID)
                    Case eTTList.StockCode
                        .CommandText = "PM_UP_StockCode_Delete"
                        .Parameters.AddWithValue("@StockCodeID", intID)
                    Case eTTList.SupplierStockCode
                        .CommandText = "PM_UP_StockCodePack_Delete"
                        .Parameters.AddWithValue("@StockCodePackID", intID)
                    Case eTTList.HarvestCrew
                        .CommandText = "PM_UP_UserGroup_Delete"
                        .Parameters.AddWithValue("@UserGroupID", intID)
                    Case eTTList.StockCodeMix
                        .CommandText = "PM_UP_StockCodeMix_Delete"
                        .Parameters.AddWithValue("@ProductMixID", intID)
                    Case eTTList.Region
                        .CommandText = "PM_UP_Region_Delete"
                        .Parameters.AddWithValue("@RegionID", intID)
                    Case eTTList.StockCodeLocation
                        .CommandText = "PM_UP_StockCodeLocation_Delete"
                        .Parameters.AddWithValue("@StockCodeLocationID", intID)
                End Select
                .ExecuteNonQuery()
            End With
            ok = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin DeleteListItem", eErrorLevel.Medium, "", False, 0)
        End Try
        Return ok
    End Function

    ''' <summary>
    ''' Each member has to be handled in GetListData, SaveListData and DeleteListItem; a member
    ''' without a case in one of them leaves CommandText empty, so that call fails and reports
    ''' Nothing or False.
    ''' </summary>
    Enum eTTList
        Supplier = 1
        Customer = 2
        Location = 3
        StockCode = 4
        SupplierStockCode = 5
        HarvestCrew = 6
        StockCodeMix = 7
        Region = 8
        StockCodeLocation = 9
    End Enum

    ''' <summary>
    ''' An omitted Integer optional set to Nothing is 0, so both an omitted ID and an explicit 0
    ''' fall back to the instance's user. User 0 itself cannot be requested.
    ''' </summary>
    Public Function GetSupplierCommand(Optional userId As Integer = Nothing) As SqlCommand
        If userId = 0 Then userId = mUserID

        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_Supplier_Combo"
                .Parameters.AddWithValue("@UserID", userId)
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetSupplierCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    ''' <summary>
    ''' Parameters are added by hand with no DeriveParameters call, so building this command needs
    ''' no round trip to the server.
    ''' </summary>
    Public Function GetSupplierSitesCommand(SupplierID As Integer) As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_Location_SupplierSiteCombo"
                With cmd
                    .Parameters.AddWithValue("@UserID", mUserID)
                    .Parameters.AddWithValue("@SupplierID", SupplierID)
                End With
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetSupplierSitesCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    ''' <summary>
    ''' Picks one of four procedures from the filter mode and whether a supplier is given, then sets
    ''' only the parameters that procedure declares. Example: showQasStockCodes Nothing with the
    ''' setting at 0 and supplierID 5 gives PM_QRY_StockCode_InCheckCombo; showQasStockCodes True
    ''' with supplierID 0 gives QAS_QRY_StockCode_Combo.
    ''' </summary>
    Public Function GetStockCodeItemCommand(Optional ByVal supplierID As Integer = 0,
                                            Optional ByVal showHiddenCodes As Boolean = True,
                                            Optional ByVal showProcessedCodes As Boolean? = Nothing,
                                            Optional customerID? As Integer = Nothing,
                                            Optional caseEndBarcode As String = Nothing,
                                            Optional stockCodeSubGroup As String = Nothing,
                                            Optional businessGroup As String = Nothing,
                                            Optional searchText As String = Nothing,
                                            Optional ByVal showQasStockCodes As Boolean? = Nothing) As SqlCommand

        Dim cmd As New SqlCommand
        Dim filterMode As Integer
        Try

            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                If (showQasStockCodes Is Nothing) Then
                    ' The configured filter mode is used only when the caller gives no preference,
                    ' with 0 as the fallback; any nonzero mode takes the QAS procedures.
                    filterMode = New clsConfig().GetIntegerSetting(clsConfig.eOptionID.StockCodeFilterMode, 0)
                Else
                    ' IIf returns Object, so CInt turns the chosen 1 or 0 back into an Integer.
                    filterMode = CInt(IIf(showQasStockCodes.Value, 1, 0))
                End If
                If filterMode = 0 Then
                    If supplierID > 0 Then
                        .CommandText = "PM_QRY_StockCode_InCheckCombo"
                    Else
                        .CommandText = "PM_QRY_StockCode_Combo"
                    End If
                Else
                    If supplierID > 0 Then
                        .CommandText = "QAS_QRY_StockCodeSupplier_Combo"
                    Else
                        .CommandText = "QAS_QRY_StockCode_Combo"
                    End If
                End If
            End With
            ' Deriving from the server makes the Contains checks below reflect the procedure
            ' chosen above, so one method serves procedures with different parameter lists. It
            ' needs the shared connection to be open.
            SqlCommandBuilder.DeriveParameters(cmd)
            If cmd.Parameters.Contains("@UserID") Then
                cmd.Parameters("@UserID").Value = mUserID
            End If
            If cmd.Parameters.Contains("@SupplierID") Then
                cmd.Parameters("@SupplierID").Value = supplierID
            End If
            ' A customer is sent only when it is above 0; otherwise the parameter keeps the value
            ' it had after derivation.
            If cmd.Parameters.Contains("@CustomerID") AndAlso customerID.GetValueOrDefault(0) > 0 Then
                cmd.Parameters("@CustomerID").Value = customerID
            End If
            If cmd.Parameters.Contains("@CaseEndBarcode") Then
                cmd.Parameters("@CaseEndBarcode").Value = caseEndBarcode
            End If
            If cmd.Parameters.Contains("@ShowHiddenStockCodes") Then
                cmd.Parameters("@ShowHiddenStockCodes").Value = showHiddenCodes
            End If
            If cmd.Parameters.Contains("@ShowProcessedStockCodes") Then
                cmd.Parameters("@ShowProcessedStockCodes").Value = showProcessedCodes
            End If
            If cmd.Parameters.Contains("@StockCodeSubGroup") Then
                cmd.Parameters("@StockCodeSubGroup").Value = stockCodeSubGroup
            End If
            If cmd.Parameters.Contains("@BusinessGroup") Then
                cmd.Parameters("@BusinessGroup").Value = businessGroup
            End If
            ' Always True, whatever the caller asked for; no argument controls it.
            If cmd.Parameters.Contains("@ShowAssessmentStockCodes") Then
                cmd.Parameters("@ShowAssessmentStockCodes").Value = True
            End If
            If cmd.Parameters.Contains("@SearchText") Then
                cmd.Parameters("@SearchText").Value = searchText
            End If

            ' Raises the timeout to at least 60 seconds and keeps any larger value, so a new
            ' command's default 30 becomes 60.
            If cmd.CommandTimeout < 60 Then
                cmd.CommandTimeout = 60
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodeItemCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    ''' <summary>
    ''' Returns the same procedure as the default branch of GetStockCodeItemCommand, but with no
    ''' parameters derived or filled.
    ''' </summary>
    Public Function GetStockCodeCommand() As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockCode_Combo"
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodeCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    ''' <summary>
    ''' Parameters are derived by GetCommand, and the two filters are set only if the procedure
    ''' declares them.
    ''' </summary>
    Public Function GetStockCodeSupplierCommand(Optional businessGroup As String = Nothing, Optional stockCodeSubGroup As String = Nothing) As SqlCommand
        ' Starting from a new command keeps cmd non-Nothing for the ToText call in the Catch.
        Dim cmd As New SqlCommand
        Try
            cmd = GetCommand("PM_QRY_StockCodeSupplier_Combo")
            If cmd.Parameters.Contains("@BusinessGroup") Then
                cmd.Parameters("@BusinessGroup").Value = businessGroup
            End If
            If cmd.Parameters.Contains("@StockCodeSubGroup") Then
                cmd.Parameters("@StockCodeSubGroup").Value = stockCodeSubGroup
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodeSupplierCommand " + DataFunctions.ToText(cmd, False), eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Private Function GetCommand(commandText As String) As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = commandText
            End With
            SqlCommandBuilder.DeriveParameters(cmd)
            If cmd.Parameters.Contains("@UserID") Then
                cmd.Parameters("@UserID").Value = mUserID
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetCommand " + commandText, eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Public Function GetQASNewStockCodeCommand() As SqlCommand
        Return GetCommand("QAS_QRY_StockCode_NewAdminList")
    End Function

    ''' <summary>
    ''' Returns the command with no parameters set; the caller adds any it needs.
    ''' </summary>
    Public Function GetFinalStockCodeCommand() As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockCode_FinalCombo"
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetFinalStockCodeCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Public Function GetRawStockCodeCommand() As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockCode_RawCombo"
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetRawStockCodeCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Public Function GetStockCodeTypeCommand() As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockType_Combo"
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodeTypeCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Public Function GetStockCodeGroupCommand() As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockCodeGroup_Combo"
            End With
            SqlCommandBuilder.DeriveParameters(cmd)
            If cmd.Parameters.Contains("@UserID") Then
                cmd.Parameters("@UserID").Value = mUserID
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodeGroupCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Public Function GetRegionCommand() As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_Region_Combo"
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetRegionCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Public Function GetLocationCommand(Optional userId As Integer = Nothing) As SqlCommand
        If userId = 0 Then userId = mUserID

        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_Location_Combo"
                .Parameters.AddWithValue("@UserID", userId)
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetLocationCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Public Function GetStockCodeAreaCommand() As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockCodeArea_Combo"
            End With
            SqlCommandBuilder.DeriveParameters(cmd)
            If cmd.Parameters.Contains("@UserID") Then
                cmd.Parameters("@UserID").Value = mUserID
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodeAreaCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Public Function GetStockCodeSubGroupCommand() As SqlCommand
        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_StockCodeSubGroup_Combo"
            End With
            SqlCommandBuilder.DeriveParameters(cmd)
            If cmd.Parameters.Contains("@UserID") Then
                cmd.Parameters("@UserID").Value = mUserID
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetStockCodeSubGroupCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

    Public Function GetCustomerCommand(Optional userId As Integer = Nothing) As SqlCommand
        If userId = 0 Then userId = mUserID

        Dim cmd As New SqlCommand
        Try
            With cmd
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "PM_QRY_Customer_Combo"
            End With
            SqlCommandBuilder.DeriveParameters(cmd)
            If cmd.Parameters.Contains("@UserID") Then
                cmd.Parameters("@UserID").Value = userId
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsTTAdmin GetCustomerCommand", eErrorLevel.Medium, "", False, 0)
        End Try
        Return cmd
    End Function

End Class
