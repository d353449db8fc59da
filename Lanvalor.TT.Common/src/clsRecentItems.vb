''' <summary>
''' Keeps a per-user list of recently opened forms in an XML file beside the executing assembly, and
''' tracks licensed modules. clsRecentItems loads or creates that file when built, then updates a
''' row and rewrites the whole file on each AddForm call. It reads the list back newest first, and
''' OpenItem reopens a listed form through SystemGlobals.Forms. PMModule maps a module name to an
''' eModule value, and clsLoadedModules holds those modules, skipping repeated IDs.
''' FillFromDataReader decrypts module licence rows, and ModuleInstalled checks a module against its
''' expiry date.
''' </summary>
Public Class clsRecentItems
    Public dsItems As New Data.DataSet
    Public sXmlFile As String
    Private rowItem As DataRow
    Private iRow As Integer

    ''' <summary>
    ''' Replaces dsItems with a new one-table schema, then writes it out at once so the file exists
    ''' from then on and the next constructor reads it instead of rebuilding it.
    ''' </summary>
    Public Sub CreateDataset()
        Dim tblData As Data.DataTable
        Dim colData As Data.DataColumn

        Try
            dsItems = New Data.DataSet("RecentItems")

            tblData = New Data.DataTable("Recent")

            colData = New DataColumn("RecentID", GetType(System.Int32))
            ' RecentID is the key OpenItem looks rows up by; the numbers are assigned as rows are
            ' added.
            colData.AutoIncrement = True
            tblData.Columns.Add(colData)

            colData = New DataColumn("UserID", GetType(System.Int32))
            tblData.Columns.Add(colData)

            colData = New DataColumn("FormName", GetType(System.String))
            tblData.Columns.Add(colData)

            colData = New DataColumn("MDIChild", GetType(System.Boolean))
            tblData.Columns.Add(colData)

            colData = New DataColumn("Assembly", GetType(System.String))
            tblData.Columns.Add(colData)

            colData = New DataColumn("FormTitle", GetType(System.String))
            tblData.Columns.Add(colData)

            colData = New DataColumn("LastAccessed", GetType(System.DateTime))
            tblData.Columns.Add(colData)

            dsItems.Tables.Add(tblData)

            SaveNow()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsRecentForms CreateDataset", eErrorLevel.Low, "", False)
        End Try
    End Sub

    Public Sub New()
        Try
            SystemGlobals.AppPath = System.IO.Path.GetDirectoryName( _
           System.Reflection.Assembly.GetExecutingAssembly.Location)
            ' Ensures a trailing separator so the file name can be appended directly.
            If Not SystemGlobals.AppPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then SystemGlobals.AppPath += System.IO.Path.DirectorySeparatorChar

            sXmlFile = SystemGlobals.AppPath & "RecentItems.xml"

            ' When no file exists, blnNewSettings is set and a fresh schema is created; otherwise
            ' the saved data and its schema are loaded into dsItems.
            If Not System.IO.File.Exists(sXmlFile) Then
                blnNewSettings = True
                CreateDataset()
            Else
                dsItems.ReadXml(sXmlFile)
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsRecentForms.New", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Public Sub Close()
        Try
            SaveNow()
            Finalize()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsRecentForms.Close", eErrorLevel.Low, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Has no error handling of its own, so write failures go to the caller's Catch block.
    ''' WriteSchema stores the column types with the data, so ReadXml restores them on the next
    ''' start.
    ''' </summary>
    Public Sub SaveNow()
        dsItems.WriteXml(sXmlFile, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' Upserts the row for the current gUserID and form name, stamps it with the current time, and
    ''' saves. Each user therefore has at most one row per form.
    ''' </summary>
    Public Sub AddForm(ByVal pFormName As String, ByVal pMDIChild As Boolean, ByVal pFormTitle As String, ByVal pAssembly As String)
        Dim blnExists As Boolean

        Try
            blnExists = False

            ' On an empty table the loop body never runs. After the loop, rowItem holds the
            ' matching row only when blnExists is True.
            For iRow = 0 To dsItems.Tables(0).Rows.Count - 1

                rowItem = dsItems.Tables(0).Rows(iRow)

                If CInt(rowItem("UserID")) = gUserID And rowItem("FormName") = pFormName Then
                    blnExists = True
                    Exit For
                End If

            Next

            If Not blnExists Then
                rowItem = dsItems.Tables(0).NewRow()
                rowItem("UserID") = gUserID
            End If

            With rowItem
                .Item("FormName") = pFormName
                .Item("MDIChild") = pMDIChild
                .Item("Assembly") = pAssembly
                ' An empty title leaves any earlier title in place; on a new row it stays DBNull.
                If pFormTitle <> "" Then .Item("FormTitle") = pFormTitle
                .Item("LastAccessed") = Now
            End With

            ' A new row must be added to the table to be kept. An edited existing row is already
            ' in it and only has its changes committed.
            If Not blnExists Then
                dsItems.Tables(0).Rows.Add(rowItem)
            Else
                rowItem.AcceptChanges()
            End If

            SaveNow()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsRecentItems.AddForm", eErrorLevel.Low, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the current user's rows, newest first, or Nothing when the data set has no tables or
    ''' the select fails.
    ''' </summary>
    Public Function DataRowRecentItems() As DataRow()
        Dim drRow() As DataRow

        drRow = Nothing
        Try
            If dsItems.Tables.Count > 0 Then
                drRow = dsItems.Tables(0).Select("UserID=" & gUserID, "LastAccessed DESC")
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsRecentItems.DataRowRecentItems", eErrorLevel.Low, "", False)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' Finds the row by RecentID and, if found, shows its form with its saved MDI flag and
    ''' assembly. An unknown ID does nothing.
    ''' </summary>
    Public Sub OpenItem(ByVal pRecentID As Integer)
        Dim blnExists As Boolean

        Try
            blnExists = False

            For iRow = 0 To dsItems.Tables(0).Rows.Count - 1

                rowItem = dsItems.Tables(0).Rows(iRow)

                If CInt(rowItem("RecentID")) = pRecentID Then
                    blnExists = True
                    Exit For
                End If

            Next

            If blnExists Then
                SystemGlobals.Forms.Show(CStr(rowItem("FormName")), CBool(rowItem("MDIChild")), CStr(rowItem("Assembly")), "")
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsRecentItems.OpenItem", eErrorLevel.Low, "", False)
        End Try
    End Sub

End Class

Public Class PMModule

    ''' <summary>
    ''' Starts as Unknown, so the constructor always runs the name lookup below.
    ''' </summary>
    Public ModuleID As eModule = eModule.Unknown        'The enumerated module ID
    Public ModuleName As String       'The name of the module
    Public ExpiryDate As Date           'The date the module expires
    Public NoUsers As Integer        'No of Users allowed to access the module
    Public ImportUsers As Integer
    Public LicenseID As System.Guid
    Public LicenseName As String
    Public LicenseNo As String

    ''' <summary>
    ''' The lookup ignores case, so "Sales" and "SALES" both give SalesOrders. Any other name is
    ''' logged at High level and leaves ModuleID as Unknown.
    ''' </summary>
    Public Sub New(ByVal pName As String, Optional ByVal bDecrypt As Boolean = False)
        If bDecrypt Then
            ModuleName = SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, pName)      'The name of the module
        Else
            ModuleName = pName
        End If
        If ModuleID = eModule.Unknown Then
            Select Case UCase(ModuleName)
                Case "SHELL" : ModuleID = eModule.Shell
                Case "DEMAND" : ModuleID = eModule.Demand
                Case "DMS" : ModuleID = eModule.DMS
                Case "SUPPLY" : ModuleID = eModule.Supply
                Case "PROCUREMENT" : ModuleID = eModule.Procurement
                Case "GOODS INTAKE" : ModuleID = eModule.GoodsIntake
                Case "QMS" : ModuleID = eModule.QualityControl
                Case "SALES" : ModuleID = eModule.SalesOrders
                Case "DISPATCH" : ModuleID = eModule.Dispatch
                Case "STOCK" : ModuleID = eModule.StockControl
                Case "FDS" : ModuleID = eModule.FDS
                Case "PRODUCTION" : ModuleID = eModule.Production
                Case "COMPLAINTS" : ModuleID = eModule.Complaints
                Case "DNS" : ModuleID = eModule.DNS
                Case Else
                    SystemGlobals.ErrLog.WriteToErrLog(Nothing, "PMModule.New", eErrorLevel.High, "Unknown module: " & ModuleName, False)
            End Select
        End If
    End Sub

End Class

Public Class clsLoadedModules

    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Adds the module only when no module with the same ModuleID is already held. This also means
    ''' a second Unknown module is skipped.
    ''' </summary>
    Public Sub Add(ByVal pModule As PMModule)
        If Not IsLoaded(pModule.ModuleID) Then
            Try
                Me.List.Add(pModule)

            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "LoadedModules.Add", eErrorLevel.Low, "", False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The constructor maps pName to an ID for the duplicate check. After that, ModuleID is
    ''' overwritten with pModID, which is Unknown when omitted.
    ''' </summary>
    Public Sub AddNew(ByVal pName As String, ByVal pExpiry As Date, ByVal pUsers As Integer, Optional ByVal pModID As eModule = eModule.Unknown)
        Dim ModuleNew As PMModule

        ModuleNew = New PMModule(pName)
        If Not IsLoaded(ModuleNew.ModuleID) Then
            Try
                With ModuleNew
                    .ModuleID = pModID
                    .ModuleName = pName      'The name of the module
                    .ExpiryDate = pExpiry
                    .NoUsers = pUsers        'No of Users allowed to access the module
                End With
                Me.List.Add(ModuleNew)

            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "LoadedModules.AddNew", eErrorLevel.Low, "", False)
            End Try
        Else
            ModuleNew = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each column is stored encrypted, so the name is decrypted here and passed with bDecrypt
    ''' False to avoid decrypting it twice. Each module is added to SystemGlobals.myModules, and the
    ''' reader is closed after the loop.
    ''' </summary>
    Public Sub FillFromDataReader(ByVal drMod As System.Data.SqlClient.SqlDataReader)
        Dim iEx As Integer
        Dim objModule As PMModule
        Dim strName As String
        Dim guidNull As System.Guid


        If drMod.HasRows Then
            Do While drMod.Read()

                strName = SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, drMod("ModuleName"))
                objModule = New PMModule(strName, False)
                With objModule
                    .LicenseID = If(drMod("LicenseID"), guidNull)
                    .LicenseNo = SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, drMod("LicenseNumber"))
                    .LicenseName = SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, drMod("LicenseName"))
                    ' The decrypted expiry is a whole day count added to the base date below, so a
                    ' value of 1 gives the day after that base.
                    iEx = SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, drMod("ExpiryDate"))
                    .ExpiryDate = DateAdd(DateInterval.Day, CDbl(iEx), DateSerial(1899, 12, 30))
                    ' A null user count is stored as -1, which keeps it apart from a real count of
                    ' zero.
                    If Not IsNull(drMod("AppUsers")) Then
                        .NoUsers = SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, drMod("AppUsers"))
                    Else
                        .NoUsers = -1
                    End If
                    If Not IsNull(drMod("ImportUsers")) Then
                        .ImportUsers = SystemGlobals.enc.DecryptW(SystemGlobals.encPassword, drMod("ImportUsers"))
                    Else
                        .ImportUsers = -1
                    End If
                End With
                SystemGlobals.myModules.Add(objModule)
            Loop
        End If
        drMod.Close()
    End Sub

    ''' <summary>
    ''' Only the first module with the requested ID decides the result. It is True when its expiry
    ''' is today or later, because Now.Date drops the time. An expired module is logged at High
    ''' level and gives False, as does an empty list or no match.
    ''' </summary>
    Public Function ModuleInstalled(ByVal pModID As eModule) As Boolean
        Dim i As Integer
        Dim objMod As PMModule

        Try
            ModuleInstalled = False
            If Me.List.Count > 0 Then
                For i = 0 To Me.List.Count - 1
                    objMod = Me.List.Item(i)
                    If objMod.ModuleID = pModID Then
                        If objMod.ExpiryDate >= Now.Date Then
                            ModuleInstalled = True
                        Else
                            SystemGlobals.ErrLog.WriteToErrLog(Nothing, "clsLoadedModules.ModuleInstalled", eErrorLevel.High, objMod.ModuleName & " has expired!", False)
                        End If
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsLoadedModules.ModuleInstalled", eErrorLevel.Low, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Linear scan on ModuleID alone, used by Add and AddNew to avoid holding the same ID twice.
    ''' </summary>
    Private Function IsLoaded(ByVal pModID As eModule) As Boolean
        Dim i As Integer
        Dim objMod As PMModule

        IsLoaded = False
        If Me.List.Count > 0 Then
            For i = 0 To Me.List.Count - 1
                objMod = Me.List.Item(i)
                If objMod.ModuleID = pModID Then
                    IsLoaded = True
                    Exit For
                End If
            Next
        End If
    End Function

End Class
