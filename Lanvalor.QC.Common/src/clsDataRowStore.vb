' Keeps a private copy of a DataRow and exposes its columns by name. Assigning DataStore clones
' the source table's schema and puts a copy of the row into that new table, so edits never touch
' the source row; IsNew records which of two copy paths was taken. The indexer resolves names
' through actualColumnName and turns DBNull into Nothing and back. FillDataFrom then copies
' matching column values into the stored row, so DataStore must be assigned before it is called.
Imports System.Data

''' <summary>
''' Provides a data access wrapper for a datarow
''' Provides behind-the-scenes datase status so calls to update need not worry about data status 
''' </summary>
''' <remarks></remarks>
Public Class clsDataRowStore

    Private _dataRow As DataRow

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The setter dereferences value and value.Table, so the assigned row must belong to a table.
    ''' </summary>
    Protected Property DataStore() As DataRow

        Get
            Return Me._dataRow
        End Get

        Set(ByVal value As DataRow)

            Dim newTable As DataTable
            ' Clone copies columns and constraints but no rows, giving the copy its own empty
            ' table.
            newTable = value.Table.Clone()
            newTable.ImportRow(value)
            ' A row that ImportRow actually added is treated as an existing record, so IsNew
            ' becomes False.
            If (newTable.Rows.Count > 0) Then
                Me._dataRow = newTable.Rows(0)
                Me.IsNew = False
            Else
                ' When the import added nothing, the values are copied column by column into a
                ' fresh row, which is added to the private table and marked new.
                Dim enclosure As DataRow = newTable.NewRow()
                Dim intCol As Integer
                For intCol = 0 To newTable.Columns.Count - 1
                    enclosure(intCol) = value(intCol)
                Next
                Me._dataRow = enclosure
                newTable.Rows.Add(Me._dataRow)
                Me.IsNew = True
            End If

        End Set

    End Property

    ''' <summary>
    ''' True until a row has been assigned through DataStore.
    ''' </summary>
    Private _isNew As Boolean = True

    Public Property IsNew() As Boolean
        Get
            Return Me._isNew
        End Get
        Protected Set(ByVal value As Boolean)
            Me._isNew = value
        End Set
    End Property

    ''' <summary>
    ''' Tries the exact name first, then the same name with a "Lookup_" prefix; for example,
    ''' "Status" resolves to "Lookup_Status" when only that column exists. It returns the column's
    ''' own ColumnName, and Nothing when there is no row or neither name is found.
    ''' </summary>
    Private Function actualColumnName(ByVal suggestedName As String) As String
        If Me.DataStore Is Nothing Then
            Return Nothing
        ElseIf Me.DataStore.Table.Columns.Contains(suggestedName) Then
            Return Me.DataStore.Table.Columns(suggestedName).ColumnName
        ElseIf Me.DataStore.Table.Columns.Contains("Lookup_" + suggestedName) Then
            Return Me.DataStore.Table.Columns("Lookup_" + suggestedName).ColumnName
        Else
            Return Nothing
        End If
    End Function

    Default Public Property Item(ByVal index As String) As Object
        Get
            Try
                ' Reads return Nothing for a missing row, an unknown column, a DBNull value or any
                ' exception, so callers cannot tell these cases apart.
                If (Me.DataStore Is Nothing) Then Return Nothing
                Dim colName As String = Me.actualColumnName(index)
                If (colName Is Nothing) Then Return Nothing
                Dim val As Object = Me.DataStore(colName)
                If (val Is DBNull.Value) Then Return Nothing
                Return val
            Catch ex As Exception
                ' register column name missing exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Object)
            Try
                ' Writes to a missing row or an unknown column are silently ignored, while other
                ' failures, such as a value the column cannot hold, are rethrown.
                If (Me.DataStore Is Nothing) Then Exit Property
                Dim ci As String = Me.actualColumnName(index)
                If ci Is Nothing Then Exit Property
                If value Is Nothing Then
                    Me.DataStore(ci) = DBNull.Value
                Else
                    Me.DataStore(ci) = value
                End If
            Catch ex As Exception
                ' register column name missing exception
                Throw
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Copies only columns that exist in both tables, and writes a value only when Equals reports a
    ''' difference, so unchanged columns keep their row state. The column names are used exactly as
    ''' given, without the "Lookup_" fallback.
    ''' </summary>
    Public Sub FillDataFrom(ByVal inputDataRow As DataRow)
        For Each column As DataColumn In inputDataRow.Table.Columns
            If (Me._dataRow.Table.Columns.Contains(column.ColumnName)) Then
                If (Not Me._dataRow(column.ColumnName).Equals(inputDataRow(column.ColumnName))) Then
                    Me._dataRow(column.ColumnName) = inputDataRow(column.ColumnName)
                End If
            End If
        Next
        Return
    End Sub

    Public Sub FillDataFrom(ByVal inputData As clsDataRowStore)
        ' Reads the other store's protected row, which is allowed because both objects are of this
        ' class.
        Dim inputDataRow As DataRow = inputData.DataStore
        For Each column As DataColumn In inputDataRow.Table.Columns
            If (Me._dataRow.Table.Columns.Contains(column.ColumnName)) Then
                If (Not Me._dataRow(column.ColumnName).Equals(inputDataRow(column.ColumnName))) Then
                    Me._dataRow(column.ColumnName) = inputDataRow(column.ColumnName)
                End If
            End If
        Next
        Return
    End Sub

End Class
