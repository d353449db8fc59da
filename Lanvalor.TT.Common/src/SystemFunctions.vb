Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO.Ports
Imports System.Text.RegularExpressions
Imports RentaRio

''' <summary>
''' Helpers shared by every T&amp;T screen: null handling, SQL literals, weeks, combo fillers, QA
''' score styles, notifications, running module code and reading weights from serial scales.
''' </summary>
Public Module SystemFunctions

#Region "Enums"
    ''' <summary>
    ''' QA and allocation scores, shown green (1), amber (2) or red (3). Each screen uses the names of
    ''' its own scale.
    ''' </summary>
    Public Enum eQAScore
        Excellent = 1
        Good = 2
        Poor = 3
        Green = Excellent
        Pass = Excellent
        NonDam = Excellent
        Amber = Good
        NonRefDam = Good
        Red = Poor
        Fail = Poor
        Missing = Poor
        RefDam = Poor
    End Enum

    ''' <summary>
    ''' The makes of scales the ScalesType setting names (the same numbers as clsSettings.eScalesType).
    ''' </summary>
    Public Enum eScalesType
        eNone = clsSettings.eScalesType.eNone
        WIC_ACE40E = clsSettings.eScalesType.WIC_ACE40E
        Jadever = clsSettings.eScalesType.Jadever
        WaterTech_ITAS11 = clsSettings.eScalesType.WaterTech_ITAS11
        Scale1 = clsSettings.eScalesType.Scale1
        CASC12001A = clsSettings.eScalesType.CASC12001A
        Endel = clsSettings.eScalesType.Endel
        AveryTronix = clsSettings.eScalesType.AveryTronix
        DelmerZ2 = clsSettings.eScalesType.DelmerZ2
        EPELSA_BC060 = clsSettings.eScalesType.EPELSA_BC060
    End Enum
#End Region

#Region "Cursor"
    Public Sub Hourglass(ByVal bShow As Boolean)
        If bShow Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub
#End Region

#Region "Nulls and conversions"
    ''' <summary>
    ''' Nothing, DBNull and "" count as null.
    ''' </summary>
    Public Function IsNull(ByVal val As Object) As Boolean
        Try
            If val Is Nothing Then Return True
            If val Is DBNull.Value Then Return True
            Return (val.ToString = "")
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions IsNull", eErrorLevel.Low)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A number from any value; a null or non-numeric value gives pDefault.
    ''' </summary>
    Public Function NullToZero(ByVal val As Object, Optional ByVal pDefault As Single = 0) As Single
        Try
            If IsNull(val) Then Return pDefault
            If IsNumeric(val) Then Return CSng(val)
            Return pDefault
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions NullToZero", eErrorLevel.Low)
            Return pDefault
        End Try
    End Function

    Public Function NullToEmptyString(ByVal val As Object, Optional ByVal pDefault As String = "") As String
        If val Is Nothing OrElse val Is DBNull.Value Then Return pDefault
        Return val.ToString
    End Function

    Public Function ConvString(ByVal Obj As Object) As String
        Try
            If Obj Is Nothing OrElse Obj Is DBNull.Value Then Return ""
            Return CStr(Obj)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' An empty or blank string becomes DBNull, for writing to a nullable column.
    ''' </summary>
    Public Function ZeroLenToNull(ByVal str As String) As Object
        If str Is Nothing OrElse str.Trim = "" Then Return DBNull.Value
        Return str
    End Function

    ''' <summary>
    ''' Rounds to 4 decimal places, so that the error of a Single sum does not push Ceiling up a
    ''' whole unit: 12.000001 gives 12.
    ''' </summary>
    Public Function RoundEx(ByVal pValue As Single) As Single
        Return CSng(Math.Round(CDbl(pValue), 4))
    End Function

    ''' <summary>
    ''' How many times pFind occurs in pText: CountInString("dd/MM/yyyy", "d") gives 2.
    ''' </summary>
    Public Function CountInString(ByVal pText As String, ByVal pFind As String) As Integer
        If String.IsNullOrEmpty(pText) OrElse String.IsNullOrEmpty(pFind) Then Return 0
        Return (pText.Length - pText.Replace(pFind, "").Length) \ pFind.Length
    End Function
#End Region

#Region "SQL literals and data"
    ''' <summary>
    ''' A quoted T-SQL date literal that SQL Server reads the same under any date format:
    ''' '20240131', or with the time '2024-01-31T14:05:00'.
    ''' </summary>
    Public Function SQLDate(ByVal pDate As Date, Optional ByVal blnTime As Boolean = False) As String
        If blnTime Then
            Return "'" & pDate.ToString("yyyy-MM-dd\THH:mm:ss", CultureInfo.InvariantCulture) & "'"
        Else
            Return "'" & pDate.ToString("yyyyMMdd", CultureInfo.InvariantCulture) & "'"
        End If
    End Function

    ''' <summary>
    ''' A date literal for DataTable.Select filters: #01/31/2024#.
    ''' </summary>
    Public Function DBDate(ByVal pDate As Date) As String
        Return "#" & pDate.ToString("MM\/dd\/yyyy", CultureInfo.InvariantCulture) & "#"
    End Function

    ''' <summary>
    ''' The first result set of cmd, or Nothing when the command fails (the error is logged).
    ''' </summary>
    Public Function OpenDataTable(ByVal cmd As SqlCommand) As DataTable
        Try
            Dim dt As New DataTable
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            Return dt
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "SystemFunctions OpenDataTable SqlException", eErrorLevel.Low, cmd.CommandText)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions OpenDataTable", eErrorLevel.Low, cmd.CommandText)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The customer's current list price (PM_CustomerPrice) for a stock code, or pDefault when it
    ''' has none.
    ''' </summary>
    Public Function GetLastPrice(ByVal pStockCodeID As Integer, ByVal pCustomerID As Integer, Optional ByVal pDefault As Single = 0) As Single
        Try
            Dim cmd As New SqlCommand("SELECT TOP 1 UnitCost FROM PM_CustomerPrice WHERE (CustomerID = @CustomerID) AND (StockCodeID = @StockCodeID) " & _
                                      "AND (DateFrom IS NULL OR DateFrom <= GETDATE()) AND (DateTo IS NULL OR DateTo >= GETDATE()) ORDER BY DateFrom DESC", PMdb.cnn)
            cmd.Parameters.AddWithValue("@CustomerID", pCustomerID)
            cmd.Parameters.AddWithValue("@StockCodeID", pStockCodeID)
            Return NullToZero(cmd.ExecuteScalar, pDefault)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions GetLastPrice", eErrorLevel.Low)
            Return pDefault
        End Try
    End Function
#End Region

#Region "Weeks"
    ' Weeks are ISO 8601 weeks, as FNC_ISOWeek counts them: they start on Monday, and week 1 is the
    ' week that holds 4 January.

    Private Function ISODayOfWeek(ByVal pDate As Date) As Integer
        ' Monday 1 to Sunday 7.
        Return ((CInt(pDate.DayOfWeek) + 6) Mod 7) + 1
    End Function

    ''' <summary>
    ''' The year the ISO week of pDate belongs to: 30 Dec 2024 is in week 1 of 2025.
    ''' </summary>
    Public Function GetISOYear(ByVal pDate As Date) As Integer
        ' The Thursday of the same week decides the year.
        Return pDate.Date.AddDays(4 - ISODayOfWeek(pDate)).Year
    End Function

    Public Function GetWeekNo(ByVal pDate As Date) As Integer
        Dim datThursday As Date = pDate.Date.AddDays(4 - ISODayOfWeek(pDate))
        Return (datThursday.DayOfYear - 1) \ 7 + 1
    End Function

    ''' <summary>
    ''' The Monday that starts week intWeek of intYear.
    ''' </summary>
    Public Function GetWeekStart(ByVal intWeek As Integer, ByVal intYear As Integer) As Date
        ' A week the year doesn't have (week 53 of a 52-week year) has no start: callers hide its column.
        If intWeek < 1 OrElse intWeek > GetWeekNo(New Date(intYear, 12, 28)) Then Return Nothing
        Dim datJan4 As New Date(intYear, 1, 4)
        Return datJan4.AddDays(1 - ISODayOfWeek(datJan4)).AddDays((intWeek - 1) * 7)
    End Function

    Public Function GetWeekStartDate(ByVal pDate As Date) As Date
        Return pDate.Date.AddDays(1 - ISODayOfWeek(pDate))
    End Function

    ''' <summary>
    ''' Refills this user's TEMP_WeekNos with weeks 1 to 53, none selected.
    ''' </summary>
    Public Sub FillTempWeekNo()
        Try
            Dim cmd As New SqlCommand("DELETE FROM TEMP_WeekNos WHERE (UserID = " & gUserID & ")", PMdb.cnn)
            cmd.ExecuteNonQuery()
            For intWeek As Integer = 1 To 53
                cmd = New SqlCommand("INSERT INTO TEMP_WeekNos (UserID, WeekNo, Selected) VALUES (" & gUserID & ", " & intWeek & ", 0)", PMdb.cnn)
                cmd.ExecuteNonQuery()
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions FillTempWeekNo", eErrorLevel.Medium)
        End Try
    End Sub
#End Region

#Region "Tree nodes"
    ''' <summary>
    ''' Counts the checked TreeNodeIDs at every level. With blnSave, this user's TEMP_SelectedNodes
    ''' is refilled with their IDs.
    ''' </summary>
    Public Function GetCheckedNodes(ByVal pNodes As TreeNodeCollection, Optional ByVal blnSave As Boolean = False) As Integer
        Try
            If blnSave Then
                Dim cmd As New SqlCommand("DELETE FROM TEMP_SelectedNodes WHERE (UserID = " & gUserID & ")", PMdb.cnn)
                cmd.ExecuteNonQuery()
            End If
            Return CountCheckedNodes(pNodes, blnSave)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions GetCheckedNodes", eErrorLevel.Medium)
            Return 0
        End Try
    End Function

    Private Function CountCheckedNodes(ByVal pNodes As TreeNodeCollection, ByVal blnSave As Boolean) As Integer
        Dim intCount As Integer = 0
        For Each n As TreeNode In pNodes
            If n.Checked AndAlso TypeOf n Is TreeNodeID Then
                intCount += 1
                If blnSave Then
                    Dim cmd As New SqlCommand("INSERT INTO TEMP_SelectedNodes (UserID, SelectedID) VALUES (" & gUserID & ", " & CType(n, TreeNodeID).ID & ")", PMdb.cnn)
                    cmd.ExecuteNonQuery()
                End If
            End If
            intCount += CountCheckedNodes(n.Nodes, blnSave)
        Next
        Return intCount
    End Function

    ''' <summary>
    ''' The TreeNodeID with this ID at any level below pNodes, or Nothing.
    ''' </summary>
    Public Function FindTreeNodeID(ByVal pNodes As TreeNodeCollection, ByVal pID As Integer) As TreeNodeID
        For Each n As TreeNode In pNodes
            If TypeOf n Is TreeNodeID AndAlso CType(n, TreeNodeID).ID = pID Then Return CType(n, TreeNodeID)
            Dim found As TreeNodeID = FindTreeNodeID(n.Nodes, pID)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
#End Region

#Region "Combos"
    ''' <summary>
    ''' With blnClearItems the list is emptied; without it only the selection is cleared.
    ''' </summary>
    Public Sub ClearCombo(ByVal cbo As FlatComboBox, Optional ByVal blnClearItems As Boolean = False)
        Try
            If blnClearItems Then cbo.Items.Clear()
            cbo.SelectedIndex = -1
            cbo.Text = ""
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions ClearCombo", eErrorLevel.Low)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the item with this ID, which raises SelectedIndexChanged, or clears the selection
    ''' when there is none.
    ''' </summary>
    Public Sub SelectComboItem(ByVal cbo As FlatComboBox, ByVal pID As Integer, Optional ByVal blnRaiseEvent As Boolean = True)
        Try
            For i As Integer = 0 To cbo.Items.Count - 1
                If CType(cbo.Items(i), FlatComboBoxItem).ID = pID Then
                    cbo.SelectedIndex = i
                    Exit Sub
                End If
            Next
            cbo.SelectedIndex = -1
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions SelectComboItem", eErrorLevel.Low)
        End Try
    End Sub

    Public Sub SelectComboItemFromText(ByVal cbo As FlatComboBox, ByVal pText As String, Optional ByVal blnRaiseEvent As Boolean = True)
        Try
            For i As Integer = 0 To cbo.Items.Count - 1
                If CType(cbo.Items(i), FlatComboBoxItem).Text = pText Then
                    cbo.SelectedIndex = i
                    Exit Sub
                End If
            Next
            cbo.SelectedIndex = -1
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions SelectComboItemFromText", eErrorLevel.Low)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the combo from a query whose first column is the ID and second the text (a single
    ''' column is the text, with ID 0). blnAll puts "(All)" with ID 0 first; the item with
    ''' pSelectID is then selected.
    ''' </summary>
    Public Sub FillComboSQL(ByVal cbo As FlatComboBox, ByVal pSQL As String, Optional ByVal blnAll As Boolean = False, Optional ByVal pSelectID As Integer = 0)
        FillComboCmd(cbo, New SqlCommand(pSQL, PMdb.cnn), blnAll, pSelectID)
    End Sub

    Public Sub FillComboCmd(ByVal cbo As FlatComboBox, ByVal cmd As SqlCommand, Optional ByVal blnAll As Boolean = False, Optional ByVal pSelectID As Integer = 0)
        Dim rdr As SqlDataReader = Nothing
        Try
            Hourglass(True)
            cbo.BeginUpdate()
            ClearCombo(cbo, True)
            If blnAll Then cbo.Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption("C_0031"), "", "", "", 0))
            If cmd.Connection Is Nothing Then cmd.Connection = PMdb.cnn
            rdr = cmd.ExecuteReader
            Do While rdr.Read
                If rdr.FieldCount > 1 Then
                    cbo.Items.Add(New FlatComboBoxItem(ConvString(rdr(1)), "", "", "", CInt(NullToZero(rdr(0), 0))))
                Else
                    cbo.Items.Add(New FlatComboBoxItem(ConvString(rdr(0)), "", "", "", 0))
                End If
            Loop
            rdr.Close()
            cbo.EndUpdate()
            SelectComboItem(cbo, pSelectID, True)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions FillComboCmd", eErrorLevel.Medium, cmd.CommandText)
        Finally
            If rdr IsNot Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Live customers; with blnParentsOnly only head customers, not their depots.
    ''' </summary>
    Public Sub FillCustomerCombo(ByVal cbo As FlatComboBox, ByVal blnParentsOnly As Boolean, Optional ByVal blnAll As Boolean = False)
        Dim strSQL As String = "SELECT CustomerID, CustomerName FROM PM_Customer WHERE (RecordStatus < 201)"
        If blnParentsOnly Then strSQL = strSQL & " AND (ParentCustomerID IS NULL)"
        FillComboSQL(cbo, strSQL & " ORDER BY CustomerName", blnAll, 0)
    End Sub

    ''' <summary>
    ''' Live suppliers of one SupplierTypeID (1 is growers), or of every type for 0.
    ''' </summary>
    Public Sub FillSupplierCombo(ByVal cbo As FlatComboBox, ByVal blnAll As Boolean, Optional ByVal pSupplierTypeID As Integer = 0)
        Dim strSQL As String = "SELECT SupplierID, SupplierName FROM PM_Supplier WHERE (RecordStatus < 201)"
        If pSupplierTypeID > 0 Then strSQL = strSQL & " AND (SupplierTypeID = " & pSupplierTypeID & ")"
        FillComboSQL(cbo, strSQL & " ORDER BY SupplierName", blnAll, 0)
    End Sub

    ''' <summary>
    ''' Stock codes of one StockTypeID, or of every type for 0.
    ''' </summary>
    Public Sub FillStockCodeCombo(ByVal cbo As FlatComboBox, ByVal blnAll As Boolean, Optional ByVal pStockTypeID As Integer = 0)
        Dim strSQL As String = "SELECT StockCodeID, DisplayText FROM VW_StockCode"
        If pStockTypeID > 0 Then strSQL = strSQL & " WHERE (StockTypeID = " & pStockTypeID & ")"
        FillComboSQL(cbo, strSQL & " ORDER BY DisplayText", blnAll, 0)
    End Sub
#End Region

#Region "QA scores"
    ''' <summary>
    ''' Also the name of the grid style for the score, so it is not translated.
    ''' </summary>
    Public Function QAScoreText(ByVal pScore As eQAScore) As String
        Select Case pScore
            Case eQAScore.Excellent : Return "Excellent"
            Case eQAScore.Good : Return "Good"
            Case eQAScore.Poor : Return "Poor"
            Case Else : Return ""
        End Select
    End Function

    Public Function QAScoreColour(ByVal pScore As eQAScore) As Color
        Select Case pScore
            Case eQAScore.Excellent : Return Color.LimeGreen
            Case eQAScore.Good : Return Color.Orange
            Case eQAScore.Poor : Return Color.Red
            Case Else : Return SystemColors.WindowText
        End Select
    End Function
#End Region

#Region "Notifications and module code"
    ''' <summary>
    ''' Queues an e-mail in PM_Notifications for the sync service to send. pTo is the address list
    ''' FNC_NotificationUsers gives; pAttachment is a file path or Nothing.
    ''' </summary>
    Public Sub AddNotification(ByVal pFrom As String, ByVal pTo As String, ByVal pSubject As String, ByVal pBody As String, ByVal pAttachment As String)
        Try
            Dim cmd As New SqlCommand("INSERT INTO PM_Notifications (UserID, EmailFrom, EmailTo, Subject, Body, Attachment, Created, Sent) " & _
                                      "VALUES (@UserID, @EmailFrom, @EmailTo, @Subject, @Body, @Attachment, GETDATE(), 0)", PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.Parameters.AddWithValue("@EmailFrom", ConvString(pFrom))
            cmd.Parameters.AddWithValue("@EmailTo", ConvString(pTo))
            cmd.Parameters.AddWithValue("@Subject", ConvString(pSubject))
            cmd.Parameters.AddWithValue("@Body", ConvString(pBody))
            cmd.Parameters.AddWithValue("@Attachment", ZeroLenToNull(pAttachment))
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions AddNotification", eErrorLevel.Medium)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the public Shared sub (or module sub) pSubName of the type named pModuleName in the
    ''' assembly pAssemblyName in the program's folder (".dll" is added when missing).
    ''' </summary>
    Public Sub RunModuleCode(ByVal pAssemblyName As String, ByVal pModuleName As String, ByVal pSubName As String, Optional ByVal params() As Object = Nothing)
        Try
            Dim strFile As String = pAssemblyName
            If Not (strFile.EndsWith(".dll", StringComparison.OrdinalIgnoreCase) Or strFile.EndsWith(".exe", StringComparison.OrdinalIgnoreCase)) Then strFile = strFile & ".dll"
            strFile = AppPath & strFile
            If Not IO.File.Exists(strFile) Then
                ErrLog.WriteToErrLog(Nothing, "SystemFunctions RunModuleCode", eErrorLevel.High, strFile & " not found!")
                Exit Sub
            End If
            For Each t As Type In System.Reflection.Assembly.LoadFile(strFile).GetTypes()
                If t.Name = pModuleName Then
                    Dim mi As System.Reflection.MethodInfo = t.GetMethod(pSubName)
                    If mi IsNot Nothing Then mi.Invoke(Nothing, params)
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions RunModuleCode", eErrorLevel.High)
        End Try
    End Sub
#End Region

#Region "Scales"
    ' The ScalesType setting picks the reader. Scales that print a reading on their own are read
    ' with GetWeightFromScales...(port name); scales that answer later are set up with
    ' SetScaleSettings... and their DataReceived handler reads the port.

    ''' <summary>
    ''' The first number in a scale's output, "ST,GS,+  39.95kg" giving 39.95; 0 when there is none.
    ''' </summary>
    Public Function GetWeightFromText(ByVal pText As String) As Single
        Dim m As Match = Regex.Match(ConvString(pText), "[-+]?\d+([.,]\d+)?")
        If Not m.Success Then Return 0
        Return Single.Parse(m.Value.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Sets a control's text from a scale's DataReceived handler, which runs on the port's thread: the
    ''' change is handed to the control's own thread.
    ''' </summary>
    Public Sub SetTextFromPort(ByVal pControl As Control, ByVal pText As String)
        If pControl.InvokeRequired Then
            pControl.BeginInvoke(New Action(Of Control, String)(AddressOf SetTextFromPort), pControl, pText)
        Else
            pControl.Text = pText
        End If
    End Sub

    ''' <summary>
    ''' Opens the port, waits up to 3 seconds for the scale's output and reads the weight from it.
    ''' </summary>
    Private Function ReadWeightFromPort(ByVal pPortName As String, ByVal pSource As String) As Single
        Dim port As SerialPort = Nothing
        Try
            port = New SerialPort(pPortName, 9600, Parity.None, 8, StopBits.One)
            port.ReadTimeout = 3000
            port.Open()
            Dim strReceived As String = ""
            Dim datEnd As Date = Now.AddSeconds(3)
            Do While Now < datEnd
                strReceived &= port.ReadExisting()
                ' A whole reading ends with a line break.
                If strReceived.Contains(vbCr) Or strReceived.Contains(vbLf) Then
                    If GetWeightFromText(strReceived) <> 0 Then Exit Do
                End If
                Threading.Thread.Sleep(100)
            Loop
            Return GetWeightFromText(strReceived)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions " & pSource, eErrorLevel.Medium, "Port: " & pPortName)
            Return 0
        Finally
            If port IsNot Nothing Then
                If port.IsOpen Then port.Close()
                port.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' WIC ACE40E and Avery scales.
    ''' </summary>
    Public Function GetWeightFromScales(ByVal pPortName As String) As Single
        Return ReadWeightFromPort(pPortName, "GetWeightFromScales")
    End Function

    Public Function GetWeightFromScalesJadever(ByVal pPortName As String) As Single
        Return ReadWeightFromPort(pPortName, "GetWeightFromScalesJadever")
    End Function

    Public Function GetWeightFromScalesAveryWT(ByVal pPortName As String) As Single
        Return ReadWeightFromPort(pPortName, "GetWeightFromScalesAveryWT")
    End Function

    Public Function GetWeightFromScalesDelmerCASC12001A(ByVal pPortName As String) As Single
        Return ReadWeightFromPort(pPortName, "GetWeightFromScalesDelmerCASC12001A")
    End Function

    Public Function GetWeightFromScalesEndel(ByVal pPortName As String) As Single
        Return ReadWeightFromPort(pPortName, "GetWeightFromScalesEndel")
    End Function

    Public Function GetWeightFromScalesEPELSA_BC060(ByVal pPortName As String) As Single
        Return ReadWeightFromPort(pPortName, "GetWeightFromScalesEPELSA_BC060")
    End Function

    ''' <summary>
    ''' Sets the form's port to the scales' settings (pScales 2 is the second scales, ScalesCOMPort2)
    ''' and opens it; True when it is open.
    ''' </summary>
    Public Function SetScaleSettings(ByVal pPort As SerialPort, Optional ByVal pScales As Integer = 1) As Boolean
        Try
            If pPort.IsOpen Then pPort.Close()
            pPort.PortName = mySettings.OptionValue(If(pScales = 2, "ScalesCOMPort2", "ScalesCOMPort"))
            pPort.BaudRate = 9600
            pPort.Parity = Parity.None
            pPort.DataBits = 8
            pPort.StopBits = StopBits.One
            pPort.Open()
            Return pPort.IsOpen
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemFunctions SetScaleSettings", eErrorLevel.Medium)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The Delmer Z2 sends one reading a line, read with ReadLine.
    ''' </summary>
    Public Function SetScaleSettingsDelmerZ2(ByVal pPort As SerialPort, Optional ByVal pScales As Integer = 1) As Boolean
        If pPort.IsOpen Then pPort.Close()
        pPort.NewLine = vbCr
        Return SetScaleSettings(pPort, pScales)
    End Function

    Public Function SetScaleAveryTronixSettings(ByVal pPort As SerialPort, Optional ByVal pScales As Integer = 1) As Boolean
        Return SetScaleSettings(pPort, pScales)
    End Function
#End Region

End Module
