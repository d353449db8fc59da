' Links suppliers, growers and customers to sites and stock codes to products through stored
' procedures, and lists the candidate items for those links. Every command runs on the shared
' SystemGlobals.myDb connection with this instance's UserID as @UserID, and any exception is
' logged to SystemGlobals.ErrLog, so callers get False or Nothing instead. Query rows pass from a
' DataTable through QCLink.FromDR or SALink.FromDR into a SortedList keyed by display text plus a
' running counter, which is then cut to MaxRecords, with the ByRef didTruncate flag reporting
' whether rows were dropped. SA rows that repeat the previous row's GUID are merged into that
' earlier SALink, so the procedure's row order decides the grouping.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class clsSupplierApprovalAdmin

#Region "Properties"

    Public Property UserID As Integer

#End Region


#Region "Construction"

    ''' <summary>
    ''' Takes the current user's ID when SystemGlobals.myUser is set; otherwise UserID keeps its
    ''' default of 0, and 0 is what every procedure receives.
    ''' </summary>
    Public Sub New()
        If SystemGlobals.myUser IsNot Nothing Then
            UserID = SystemGlobals.myUser.UserID
        End If
    End Sub

    ''' <summary>
    ''' Uses the given ID whether or not SystemGlobals.myUser is set.
    ''' </summary>
    Public Sub New(userID As Integer)
        Me.UserID = userID
    End Sub
#End Region

    ReadOnly Property MaxRecords As Integer
        Get
            ' A new clsConfig is built on each read, and each query method reads this property
            ' twice, once for didTruncate and once for Take, so both reads cost a settings lookup.
            Return New clsConfig().GetIntegerSetting(clsConfig.eOptionID.ReportFilterMaxItemsInCheckList)
        End Get
    End Property

    ''' <summary>
    ''' Returns True once ExecuteNonQuery completes and False after logging on any exception, so a
    ''' failed link is never raised to the caller.
    ''' </summary>
    Function LinkSupplierToSite(supplierID As Integer, siteGUID As Guid?) As Boolean
        Try
            ' The connection belongs to SystemGlobals.myDb and is never opened or closed here, so
            ' ExecuteNonQuery needs it already open; the Using block below disposes only the
            ' command.
            Dim cmd As New SqlClient.SqlCommand("UP_Supplier_SiteLink", SystemGlobals.myDb.Cnn)
            cmd.CommandType = CommandType.StoredProcedure
            Using cmd
                cmd.Parameters.AddWithValue("@UserID", UserID)
                cmd.Parameters.AddWithValue("@SupplierID", supplierID)
                ' NothingToDBNull turns a missing siteGUID into a database null, because a plain
                ' Nothing parameter value would not be sent at all.
                cmd.Parameters.AddWithValue("@SiteGUID", SystemGlobals.NothingToDBNull(siteGUID))
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as LinkSupplierToSite, keyed by growerID.
    ''' </summary>
    Function LinkGrowerToSite(growerID As Integer, siteGUID As Guid?) As Boolean
        Try
            Dim cmd As New SqlClient.SqlCommand("UP_Grower_SiteLink", SystemGlobals.myDb.Cnn)
            cmd.CommandType = CommandType.StoredProcedure
            Using cmd
                cmd.Parameters.AddWithValue("@UserID", UserID)
                cmd.Parameters.AddWithValue("@GrowerID", growerID)
                cmd.Parameters.AddWithValue("@SiteGUID", SystemGlobals.NothingToDBNull(siteGUID))
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same pattern as LinkSupplierToSite, keyed by customerID.
    ''' </summary>
    Function LinkCustomerToSite(customerID As Integer, siteGUID As Guid?) As Boolean
        Try
            Dim cmd As New SqlClient.SqlCommand("UP_Customer_SiteLink", SystemGlobals.myDb.Cnn)
            cmd.CommandType = CommandType.StoredProcedure
            Using cmd
                cmd.Parameters.AddWithValue("@UserID", UserID)
                cmd.Parameters.AddWithValue("@CustomerID", customerID)
                cmd.Parameters.AddWithValue("@SiteGUID", SystemGlobals.NothingToDBNull(siteGUID))
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same pattern as the site links, but pairs a stock code with a product GUID; a missing
    ''' productGUID is passed as a database null.
    ''' </summary>
    Function LinkStockCodeToProduct(stockcodeID As Integer, productGUID As Guid?) As Boolean
        Try
            Dim cmd As New SqlClient.SqlCommand("UP_StockCode_ProductLink", SystemGlobals.myDb.Cnn)
            cmd.CommandType = CommandType.StoredProcedure
            Using cmd
                cmd.Parameters.AddWithValue("@UserID", UserID)
                cmd.Parameters.AddWithValue("@StockCodeID", stockcodeID)
                cmd.Parameters.AddWithValue("@ProductGUID", SystemGlobals.NothingToDBNull(productGUID))
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Keys each row as DisplayText &amp; "_" &amp; counter, so two rows with the same text still
    ''' get distinct keys and SortedList.Add does not throw on a duplicate. For example, "Farm A" at
    ''' startIndex 4 becomes "Farm A_4", and 5 is returned. Keys sort as strings, so "Farm A_10"
    ''' comes before "Farm A_2". A Nothing table adds nothing and returns startIndex unchanged.
    ''' </summary>
    Private Function AddQCLinkToSortedList(ByRef lst As SortedList(Of String, QCLink), dt As DataTable, Optional startIndex As Integer = 1) As Integer
        If dt IsNot Nothing Then
            For Each dr In dt.Rows
                Dim item As QCLink = QCLink.FromDR(dr)
                lst.Add(item.DisplayText & "_" & startIndex.ToString, item)
                startIndex += 1
            Next
        End If
        Return startIndex
    End Function

    ''' <summary>
    ''' lastSALink holds the item most recently added. SALink.FromDR returns Nothing when a row has
    ''' the same GUID as that item and puts the row's sublink on it, so only a new GUID takes a key
    ''' and a counter value. Only rows next to each other merge; the same GUID split by another row
    ''' gives a second entry.
    ''' </summary>
    Private Function AddSALinkToSortedList(ByRef lst As SortedList(Of String, SALink), dt As DataTable, Optional startIndex As Integer = 1) As Integer
        If dt IsNot Nothing Then
            Dim lastSALink As SALink = Nothing
            For Each dr In dt.Rows
                Dim item = SALink.FromDR(dr, lastSALink)
                If item IsNot Nothing Then
                    lst.Add(item.DisplayText & "_" & startIndex.ToString, item)
                    startIndex += 1
                    lastSALink = item
                End If
            Next
        End If
        Return startIndex
    End Function


    ''' <summary>
    ''' Passing Nothing to the ByRef flag throws the truncation result away.
    ''' </summary>
    Function GetQCProductLinkables(Optional searchText As String = Nothing, Optional ByVal linked As Boolean? = Nothing, Optional BusinessGroup As String = Nothing, Optional StockCodeArea As String = Nothing, Optional StockCodeGroup As String = Nothing, Optional StockCodeSubGroup As String = Nothing, Optional StockCodeSegment As String = Nothing) As IList(Of QCLink)
        Return GetQCProductLinkables(Nothing, searchText:=searchText, linked:=linked, BusinessGroup:=BusinessGroup, StockCodeArea:=StockCodeArea, StockCodeGroup:=StockCodeGroup, StockCodeSubGroup:=StockCodeSubGroup, StockCodeSegment:=StockCodeSegment)
    End Function


    ''' <summary>
    ''' Filters go to the procedure as they are. A Nothing value is not sent by SqlClient, so the
    ''' procedure's own default for that parameter applies.
    ''' </summary>
    Function GetQCProductLinkables(ByRef didTruncate As Boolean?, Optional searchText As String = Nothing, Optional ByVal linked As Boolean? = Nothing, Optional BusinessGroup As String = Nothing, Optional StockCodeArea As String = Nothing, Optional StockCodeGroup As String = Nothing, Optional StockCodeSubGroup As String = Nothing, Optional StockCodeSegment As String = Nothing) As IList(Of QCLink)
        Try
            Dim lst As New SortedList(Of String, QCLink)
            Dim cmd As New SqlClient.SqlCommand("QRY_StockCode_ProductLink", SystemGlobals.myDb.Cnn)
            cmd.CommandType = CommandType.StoredProcedure
            Using cmd
                cmd.Parameters.AddWithValue("@UserID", UserID)
                cmd.Parameters.AddWithValue("@SearchText", searchText)
                cmd.Parameters.AddWithValue("@Linked", linked)
                cmd.Parameters.AddWithValue("@BusinessGroup", BusinessGroup)
                cmd.Parameters.AddWithValue("@StockCodeArea", StockCodeArea)
                cmd.Parameters.AddWithValue("@StockCodeGroup", StockCodeGroup)
                cmd.Parameters.AddWithValue("@StockCodeSubGroup", StockCodeSubGroup)
                cmd.Parameters.AddWithValue("@StockCodeSegment", StockCodeSegment)
                Dim dt = DataFunctions.OpenDataTable(cmd)
                ' Returns before didTruncate is written, so the caller's flag keeps whatever value
                ' it had.
                If dt Is Nothing Then Return Nothing
                AddQCLinkToSortedList(lst, dt, 1)
            End Using
            ' With MaxRecords at 100 and 130 rows, didTruncate becomes True and the first 100
            ' values are returned.
            didTruncate = lst.Count > MaxRecords
            ' Take runs after sorting, so the kept items are the ones with the lowest keys, not
            ' the first rows the procedure returned.
            Return lst.Values.Take(MaxRecords).ToList
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function

    Function GetQCSiteLinkables(Optional searchText As String = Nothing, Optional linked As Boolean? = Nothing, Optional ByVal showSuppliers As Boolean = True, Optional ByVal showGrowers As Boolean = True, Optional ByVal showCustomers As Boolean = True) As IList(Of QCLink)
        ' Discards the truncation flag; all three item kinds are included unless turned off.
        Return GetQCSiteLinkables(Nothing, searchText:=searchText, linked:=linked, showSuppliers:=showSuppliers, showGrowers:=showGrowers, showCustomers:=showCustomers)
    End Function


    ''' <summary>
    ''' Merges up to three procedure results into one sorted list. startIndex carries on from table
    ''' to table, so if three supplier rows use 1 to 3, grower keys start at 4. A Nothing table is
    ''' skipped rather than ending the call. With all three flags False the result is an empty list.
    ''' </summary>
    Function GetQCSiteLinkables(ByRef didTruncate As Boolean?, Optional searchText As String = Nothing, Optional linked As Boolean? = Nothing, Optional ByVal showSuppliers As Boolean = True, Optional ByVal showGrowers As Boolean = True, Optional ByVal showCustomers As Boolean = True) As IList(Of QCLink)
        Try
            Dim lst As New SortedList(Of String, QCLink)
            Dim startIndex As Integer = 1

            If showSuppliers Then
                Dim cmd As New SqlClient.SqlCommand("QRY_Supplier_SiteLink", SystemGlobals.myDb.Cnn)
                cmd.CommandType = CommandType.StoredProcedure
                Using cmd
                    cmd.Parameters.AddWithValue("@UserID", UserID)
                    cmd.Parameters.AddWithValue("@SearchText", searchText)
                    cmd.Parameters.AddWithValue("@Linked", linked)
                    Dim dt = DataFunctions.OpenDataTable(cmd)
                    startIndex = AddQCLinkToSortedList(lst, dt, startIndex)
                End Using
            End If

            If showGrowers Then
                Dim cmd As New SqlClient.SqlCommand("QRY_Grower_SiteLink", SystemGlobals.myDb.Cnn)
                cmd.CommandType = CommandType.StoredProcedure
                Using cmd
                    cmd.Parameters.AddWithValue("@UserID", UserID)
                    cmd.Parameters.AddWithValue("@SearchText", searchText)
                    cmd.Parameters.AddWithValue("@Linked", linked)
                    Dim dt = DataFunctions.OpenDataTable(cmd)
                    startIndex = AddQCLinkToSortedList(lst, dt, startIndex)
                End Using
            End If

            If showCustomers Then
                Dim cmd As New SqlClient.SqlCommand("QRY_Customer_SiteLink", SystemGlobals.myDb.Cnn)
                cmd.CommandType = CommandType.StoredProcedure
                Using cmd
                    cmd.Parameters.AddWithValue("@UserID", UserID)
                    cmd.Parameters.AddWithValue("@SearchText", searchText)
                    cmd.Parameters.AddWithValue("@Linked", linked)
                    Dim dt = DataFunctions.OpenDataTable(cmd)
                    startIndex = AddQCLinkToSortedList(lst, dt, startIndex)
                End Using
            End If
            didTruncate = lst.Count > MaxRecords
            Return lst.Values.Take(MaxRecords).ToList
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function


    Function GetSASiteLinkables(Optional searchText As String = Nothing, Optional ByVal linked As Boolean? = Nothing) As IList(Of SALink)
        ' Discards the truncation flag.
        Return GetSASiteLinkables(Nothing, searchText:=searchText, linked:=linked)
    End Function


    ''' <summary>
    ''' Rows for one GUID come back as a single SALink holding all its sublinks. The list is built
    ''' and returned inside the Using block, and leaving the block early still disposes the command.
    ''' </summary>
    Function GetSASiteLinkables(ByRef didTruncate As Boolean?, Optional searchText As String = Nothing, Optional ByVal linked As Boolean? = Nothing) As IList(Of SALink)
        Try
            Dim cmd As New SqlClient.SqlCommand("QRY_SASite_Link", SystemGlobals.myDb.Cnn)
            cmd.CommandType = CommandType.StoredProcedure
            Using cmd
                cmd.Parameters.AddWithValue("@UserID", UserID)
                cmd.Parameters.AddWithValue("@SearchText", searchText)
                cmd.Parameters.AddWithValue("@Linked", linked)
                Dim dt = DataFunctions.OpenDataTable(cmd)
                ' As in the product query, returns without setting didTruncate.
                If dt Is Nothing Then Return Nothing
                Dim lst As New SortedList(Of String, SALink)
                AddSALinkToSortedList(lst, dt, 1)
                didTruncate = lst.Count > MaxRecords
                Return lst.Values.Take(MaxRecords).ToList
            End Using
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function

    Function GetSAProductLinkables(Optional searchText As String = Nothing, Optional ByVal linked As Boolean? = Nothing) As IList(Of SALink)
        ' Passing the literal False to the ByRef flag throws the truncation result away.
        Return GetSAProductLinkables(False, searchText:=searchText, linked:=linked)
    End Function


    ''' <summary>
    ''' Same flow as GetSASiteLinkables, run against the product procedure.
    ''' </summary>
    Function GetSAProductLinkables(ByRef didTruncate As Boolean?, Optional searchText As String = Nothing, Optional ByVal linked As Boolean? = Nothing) As IList(Of SALink)
        Try
            Dim cmd As New SqlClient.SqlCommand("QRY_SAProduct_Link", SystemGlobals.myDb.Cnn)
            cmd.CommandType = CommandType.StoredProcedure
            Using cmd
                cmd.Parameters.AddWithValue("@UserID", UserID)
                cmd.Parameters.AddWithValue("@SearchText", searchText)
                cmd.Parameters.AddWithValue("@Linked", linked)
                Dim dt = DataFunctions.OpenDataTable(cmd)
                If dt Is Nothing Then Return Nothing
                Dim lst As New SortedList(Of String, SALink)
                AddSALinkToSortedList(lst, dt, 1)
                didTruncate = lst.Count > MaxRecords
                Return lst.Values.Take(MaxRecords).ToList
            End Using
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' One row of a QC linkables query. IsLinked is true only when LinkGUID has a value, whatever
    ''' LinkType or LinkText hold.
    ''' </summary>
    Public Class QCLink

#Region "Properties"
        Public Property ID As Integer
        Public Property DisplayText As String
        Public Property LinkType As String
        Public Property LinkGUID As Guid?
        Public Property LinkText As String
        Public ReadOnly Property IsLinked As Boolean
            Get
                Return LinkGUID.HasValue
            End Get
        End Property
#End Region

        ''' <summary>
        ''' ID and DisplayText are converted without a null check, so a DBNull in either raises an
        ''' exception. The calling query method catches it and returns Nothing for the whole list.
        ''' </summary>
        Friend Shared Function FromDR(dr As DataRow) As QCLink
            If dr Is Nothing Then Return Nothing
            Return New QCLink With {.ID = dr("ID"),
                                    .DisplayText = dr("DisplayText"),
                                    .LinkType = SystemGlobals.NullToNothing(dr("LinkType")),
                                    .LinkGUID = SystemGlobals.NullToNothing(dr("LinkGUID")),
                                    .LinkText = SystemGlobals.NullToNothing(dr("LinkText"))
                                   }
        End Function

    End Class

    ''' <summary>
    ''' One GUID with any number of sublinks, gathered from consecutive rows. IsLinked is true as
    ''' soon as at least one sublink exists.
    ''' </summary>
    Public Class SALink

#Region "Properties"
        Public Property GUID As Guid
        Public Property DisplayText As String
        ''' <summary>
        ''' Created with each instance, so FromDR and the merge step can add to it without a null
        ''' check.
        ''' </summary>
        Public Property Links As New List(Of SubLink)
        Public ReadOnly Property IsLinked As Boolean
            Get
                Return Links.Count > 0
            End Get
        End Property

        Public Class SubLink
            Public Property LinkID As Integer
            Public Property LinkText As String
            Public Property LinkType As String
        End Class

#End Region

        ''' <summary>
        ''' Returns Object so it can give either a new SALink or Nothing. On a GUID match, the row's
        ''' sublinks are appended to previousSALink, which is already in the caller's sorted list,
        ''' so the stored entry grows. For example, rows (G1, link 5), (G1, link 7), (G2, no link)
        ''' give G1 with links 5 and 7, and G2 with none.
        ''' </summary>
        Friend Shared Function FromDR(dr As DataRow, previousSALink As SALink) As Object
            If dr Is Nothing Then Return Nothing
            ' Calls the one-argument overload to build the row's SALink before the comparison.
            Dim result As SALink = FromDR(dr)
            If previousSALink IsNot Nothing AndAlso result.GUID = previousSALink.GUID Then
                previousSALink.Links.AddRange(result.Links)
                Return Nothing

            Else
                Return result

            End If
        End Function

        ''' <summary>
        ''' A row with a null LinkID gives an SALink with an empty Links list, so IsLinked is False.
        ''' LinkType and LinkText become Nothing when null, and are only used when LinkID is
        ''' present.
        ''' </summary>
        Friend Shared Function FromDR(dr As DataRow) As SALink
            If dr Is Nothing Then Return Nothing
            Dim result As New SALink
            result.GUID = dr("GUID")

            result.DisplayText = dr("DisplayText")
            Dim LinkType = SystemGlobals.NullToNothing(dr("LinkType"))
            Dim LinkID = SystemGlobals.NullToNothing(dr("LinkID"))
            Dim LinkText = SystemGlobals.NullToNothing(dr("LinkText"))
            If LinkID IsNot Nothing Then
                result.Links.Add(New SubLink() With {.LinkID = LinkID,
                                                     .LinkText = LinkText,
                                                     .LinkType = LinkType})
            End If

            Return result

        End Function

    End Class

End Class
