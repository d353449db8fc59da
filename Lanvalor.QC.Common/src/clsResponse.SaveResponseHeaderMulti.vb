' Saves the header answers of a multi-check as one header record per child check. It first builds
' an in-memory table with a row per child check (Postfix 1 to noOfChildChecks) per assessment
' header. When parent headers are supplied, that table starts from the parent rows and is overlaid
' with the multi-check answers; otherwise it is built from the multi-check's header rows alone.
' Each row is then sent through the SAVE_ResponseHeader stored procedure on the shared connection,
' and every returned ID is remembered in _responseHeaderIds under a "postfix,headerID" key so
' later saves can reuse it.
Option Strict Off

Imports Lanvalor.QC.Common.NLog_AddOns
Imports System.Data.SqlClient
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports A = DocumentFormat.OpenXml.Drawing
Imports DXU = DocumentFormat.OpenXml.Bibliography

Partial Public Class clsResponse

    ''' <summary>
    ''' Returns True only when every row was saved; any exception is logged and gives False, and no
    ''' transaction is opened here, so rows executed before the failure stay written.
    ''' </summary>
    Public Function SaveResponseHeader_Multi(ByVal multiCheck As DataTable _
                                    , ByVal noOfChildChecks As Integer _
                                    , Optional ByVal parentCheckHeaders As DataTable = Nothing) As Boolean

        Dim Success As Boolean = False
        Dim tableResponseHeader As DataTable
        Try

            tableResponseHeader = New DataTable
            ' The column order matters: DataTypeID comes before ResponseText, so the per-column
            ' loop below sets resTextPopulated before the ResponseText case reads it.
            tableResponseHeader.Columns.Add("Postfix", GetType(System.Int32))
            tableResponseHeader.Columns.Add("AssessmentHeaderID", GetType(System.Int32))
            tableResponseHeader.Columns.Add("DataTypeID", GetType(System.Int32))
            tableResponseHeader.Columns.Add("DataLookupID", GetType(System.Int32))
            tableResponseHeader.Columns.Add("CustomLookupID", GetType(System.Int32))
            tableResponseHeader.Columns.Add("Lookup_DataTypeID", GetType(System.Int32))
            tableResponseHeader.Columns.Add("Response")
            tableResponseHeader.Columns.Add("ResponseText", GetType(String))


            If Not parentCheckHeaders Is Nothing Then
                ' Every parent header row is copied once for each child check, so 3 parent headers
                ' and 2 child checks give 6 rows.
                For linkcount As Integer = 1 To noOfChildChecks
                    For Each row In parentCheckHeaders.Rows
                        Dim r As DataRow = tableResponseHeader.NewRow
                        r.Item("Postfix") = linkcount
                        r.Item("AssessmentHeaderID") = row.Item("AssessmentHeaderID")
                        r.Item("DataTypeID") = row.Item("DataTypeID")
                        r.Item("DataLookupID") = row.Item("DataLookupID")
                        r.Item("CustomLookupID") = row.Item("CustomLookupID")
                        r.Item("Lookup_DataTypeID") = row.Item("Lookup_DataTypeID")
                        r.Item("Response") = row.Item("Response")
                        r.Item("ResponseText") = row.Item("ResponseText")
                        tableResponseHeader.Rows.Add(r)
                    Next

                    ' Only rows whose DataSource is QMS_AssessmentHeader are headers; the others
                    ' in multiCheck are skipped.
                    For Each row In multiCheck.Rows
                        If row.Item("DataSource") = "QMS_AssessmentHeader" Then
                            Dim sourceID As Integer = row.Item("AssessmentSourceID")
                            ' The filter reads like "AssessmentHeaderID = 15 AND Postfix = 2".
                            ' Only the first match is overwritten, and a header with no match
                            ' keeps the parent's copied answer.
                            Dim foundRows() As DataRow = tableResponseHeader.Select("AssessmentHeaderID = " & sourceID & " AND Postfix = " & linkcount)
                            If foundRows.Count > 0 Then
                                foundRows(0).Item("Response") = row.Item("Response_" & linkcount)
                                foundRows(0).Item("ResponseText") = row.Item("Response_Text_" & linkcount)
                            End If

                        End If
                    Next

                Next
            Else
                ' Without parent headers, each header row in multiCheck yields one row per child
                ' check, reading answers from the numbered columns Response_N and Response_Text_N.
                For linkcount As Integer = 1 To noOfChildChecks
                    For Each row In multiCheck.Rows
                        If row.Item("DataSource") = "QMS_AssessmentHeader" Then
                            Dim r As DataRow = tableResponseHeader.NewRow
                            r.Item("Postfix") = linkcount
                            r.Item("AssessmentHeaderID") = row.Item("AssessmentSourceID")
                            r.Item("DataTypeID") = row.Item("DataTypeID")
                            r.Item("DataLookupID") = row.Item("DataLookupID")
                            r.Item("CustomLookupID") = row.Item("CustomLookupID")
                            r.Item("Lookup_DataTypeID") = row.Item("Lookup_DataTypeID")
                            r.Item("Response") = row.Item("Response_" & linkcount)
                            r.Item("ResponseText") = row.Item("Response_Text_" & linkcount)
                            tableResponseHeader.Rows.Add(r)
                        End If
                    Next
                Next
            End If

            Dim cmd As New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_ResponseHeader"

            ' Parameters are derived once, outside the row loop, and the same command object is
            ' reused for every row.
            DataFunctions.DeriveParameters(cmd)

            '----------------
            '   Save Link to ChildChecks
            '----------------
            'Save response to each child table
            '------------------
            For Each row In tableResponseHeader.Rows

                DataFunctions.Reset(cmd.Parameters)
                If Not _responseHeaderIds Is Nothing Then
                    ' Looks for an ID saved earlier under the key "postfix,headerID", for example
                    ' "2,15"; the first matching pair is used, and 0 comes back when there is
                    ' none.
                    cmd.Parameters("@ResponseHeaderID").Value = (From x In _responseHeaderIds
                                                                          Where x.Key = row.Item("Postfix") & "," & row.Item("AssessmentHeaderID")
                                                                          Select x.Value).ElementAtOrDefault(0)
                End If

                ' When no stored ID was assigned, the parameter is given 0.
                If cmd.Parameters("@ResponseHeaderID").Value Is Nothing Then cmd.Parameters("@ResponseHeaderID").Value = 0

                ' Links the row to the child check whose key equals its Postfix; only the first
                ' match is taken.
                For Each ChildCheck In ChildChecks
                    If ChildCheck.Key = row.Item("Postfix") Then
                        cmd.Parameters("@ResponseID").Value = ChildCheck.Value
                        Exit For
                    End If
                Next
                '--------
                cmd.Parameters("@UserID").Value = _userId
                Dim resTextPopulated As Boolean = False
                For Each col In tableResponseHeader.Columns
                    Select Case col.ColumnName
                        Case "DataTypeID"
                            '--------------
                            '   Record response according to columns values in table
                            '--------------
                            Dim dataTypeID As Integer = NullToZero(row.Item("DataTypeID"))
                            ' A lookup data type, when present, replaces the row's own DataTypeID.
                            If Not IsNull(row.Item("Lookup_DataTypeID")) Then dataTypeID = row.Item("Lookup_DataTypeID")
                            Select Case dataTypeID
                                Case 2
                                    ' A numeric answer becomes a Boolean, so "0" gives False and
                                    ' "1" gives True; anything else is stored as null.
                                    If IsNumeric(row.Item("Response")) Then
                                        cmd.Parameters("@Header_Boolean").Value = CBool(row.Item("Response"))
                                    Else
                                        cmd.Parameters("@Header_Boolean").Value = DBNull.Value
                                    End If
                                ' Date types take their value from ResponseText rather than
                                ' Response.
                                Case 3, 4, 5
                                    If IsDate(row.Item("ResponseText")) Then
                                        cmd.Parameters("@Header_Date").Value = CDate(row.Item("ResponseText"))
                                    Else
                                        cmd.Parameters("@Header_Date").Value = DBNull.Value
                                    End If

                                Case 7, 8
                                    If IsNumeric(row.Item("ResponseText")) Then
                                        cmd.Parameters("@Header_Numeric").Value = row.Item("ResponseText")
                                    Else
                                        cmd.Parameters("@Header_Numeric").Value = DBNull.Value
                                    End If

                                Case 9, 10
                                    Dim intResponseID As Integer
                                    ' Both conditions are always evaluated because And does not
                                    ' short-circuit. A source ID is stored only when Response
                                    ' parses as an integer and there is no lookup data type, so a
                                    ' type of 9 or 10 that came from Lookup_DataTypeID always
                                    ' stores null.
                                    If Int32.TryParse(ConvString(NullToZero(row.Item("Response"))), intResponseID) And IsNull(row.Item("Lookup_DataTypeID")) Then
                                        cmd.Parameters("@Header_SourceID").Value = intResponseID
                                    Else
                                        cmd.Parameters("@Header_SourceID").Value = DBNull.Value
                                    End If

                                ' Catches every other positive type, such as 1 or 6, and marks the
                                ' text as already filled.
                                Case Is > 0
                                    cmd.Parameters("@Header_Text").Value = row.Item("ResponseText")
                                    resTextPopulated = True
                            End Select
                        Case "ResponseText"
                            ' For types 2 to 10, and for zero or negative types, Header_Text is
                            ' still filled from ResponseText, so a type-7 answer of "12.5" is sent
                            ' both as the number and as the text.
                            If resTextPopulated = False Then
                                cmd.Parameters("@Header_Text").Value = row.Item(col.ColumnName)
                            End If

                        Case "AssessmentHeaderID"
                            '----------------
                            '   Assessment Header ID
                            '----------------
                            cmd.Parameters("@AssessmentHeaderID").Value = row.Item(col.ColumnName)
                    End Select
                Next

                ' The procedure's scalar result is taken as the saved header record's ID.
                Dim rcdID As Integer = CInt(cmd.ExecuteScalar)
                If Not _responseHeaderIds Is Nothing Then
                    Dim kvp As New KeyValuePair(Of String, Integer)(row.Item("Postfix") & "," & row.Item("AssessmentHeaderID"), rcdID)
                    ' Only an identical key and ID pair is skipped; a pair with the same key but a
                    ' different ID is added alongside it, and the lookup above still takes the
                    ' first one.
                    If Not _responseHeaderIds.Contains(kvp) Then _responseHeaderIds.Add(kvp)
                End If

            Next

            Success = True

        Catch ex As Exception
            ' The error is logged with high severity, and the caught exception is not rethrown.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsResponse SaveResponseHeader_Multi", eErrorLevel.High, "", False, 0)
        End Try
        Return Success
    End Function

End Class
