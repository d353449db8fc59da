' Loads, creates and saves the program's option settings, kept as rows of OptionTitle, OptionValue
' and UserName in AppSettings.xml in the program's folder. The constructor finds that folder,
' creates the file with an empty schema if it is missing, loads it into the Options DataSet and
' then runs CheckSettings. CheckSettings decides whether Terminal Server mode applies, which sets
' UserName. UserName chooses which rows the OptionValue property reads and writes: rows with a
' null UserName when it is empty, or that user's own rows otherwise. Changes stay in memory until
' SaveNow writes the whole DataSet back with its schema.
Option Explicit On

Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.IO

Public Class clsSettings
    ''' <summary>
    ''' The ScalesType setting: which make of scales the serial port reads (SystemFunctions readers).
    ''' </summary>
    Public Enum eScalesType
        eNone = 0
        WIC_ACE40E = 1
        Jadever = 2
        WaterTech_ITAS11 = 3
        Scale1 = 4
        CASC12001A = 5
        Endel = 6
        AveryTronix = 7
        DelmerZ2 = 8
        EPELSA_BC060 = 9
    End Enum

    ''' <summary>
    ''' Holds the single "Options" table read from XmlFile; every lookup and save goes through it.
    ''' </summary>
    Public Options As New DataSet
    Public XmlFile As String
    Public TerminalServerMode As Boolean = False
    Public UserName As String
    ''' <summary>
    ''' The row found or added by the latest OptionValue call.
    ''' </summary>
    Private rowOption As DataRow
    ''' <summary>
    ''' Used only as the column counter in CheckSettings.
    ''' </summary>
    Private iRow As Integer

    Public Sub New()
        Try
            SystemGlobals.AppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
            ' The trailing separator lets the file name be appended directly, giving for
            ' example "C:\App\AppSettings.xml" ("/app/AppSettings.xml" on Linux).
            If Not SystemGlobals.AppPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                SystemGlobals.AppPath += System.IO.Path.DirectorySeparatorChar
            End If
            ' Made once AppPath is known, so that ErrorLog.log lands in the program's folder.
            AppGlobals.errorLog = New clsErrorLog

            ' The file must be in place before RefreshOptions, so a missing one is created first;
            ' blnNewSettings stays True during that first load and check.
            XmlFile = SystemGlobals.AppPath & "AppSettings.xml"

            If Not System.IO.File.Exists(XmlFile) Then
                AppGlobals.blnNewSettings = True
                CreateSettings()
            End If

            RefreshOptions()
            CheckSettings()
            AppGlobals.blnNewSettings = False
        Catch ex As Exception
            AppGlobals.errorLog.WriteToErrLog(ex, "AppSettings New", eErrorLevel.Medium)
        End Try
    End Sub

    Public Sub CreateSettings()
        Try
            Dim OptionsSet As New DataSet("AppSettings")
            Dim dtOptions As New DataTable("Options")

            'Create the datatable
            dtOptions.Columns.Add("OptionTitle", Type.GetType("System.String"))
            dtOptions.Columns.Add("OptionValue", Type.GetType("System.String"))
            dtOptions.Columns.Add("UserName", Type.GetType("System.String"))

            OptionsSet.Tables.Add(dtOptions)
            ' Writing the schema with no rows lets a later ReadXml rebuild all three columns even
            ' though the table is empty.
            OptionsSet.WriteXml(XmlFile, XmlWriteMode.WriteSchema)

            ' Outside a service, frmServer is shown modally with a new clsDatabase(False), so the
            ' constructor goes on to read the file only after the dialog closes.
            If Not SystemGlobals.IsService Then
                Dim frmSrvr As New frmServer

                Dim myDb As New clsDatabase(False)
                frmSrvr.myDb = myDb
                frmSrvr.ShowDialog()
            End If

        Catch ex As Exception
            AppGlobals.errorLog.WriteToErrLog(ex, "AppSettings CreateSettings", eErrorLevel.High)
        End Try
    End Sub

    Private Sub CheckSettings()
        Try
            Dim blnFoundUserName As Boolean = False
            Dim dtOptions As DataTable = Options.Tables("Options")

            ' A file whose table lacks a UserName column gets one added and saved, because every
            ' OptionValue lookup filters on UserName.
            For iRow = 0 To dtOptions.Columns.Count - 1
                If dtOptions.Columns(iRow).ColumnName = "UserName" Then
                    blnFoundUserName = True
                    Exit For
                End If
            Next

            If Not blnFoundUserName Then
                Dim dcUserName As New DataColumn("UserName")
                dtOptions.Columns.Add(dcUserName)
                SaveNow()
            End If

            'Application description
            AppGlobals.MyApp = My.Application.Info.Description

            ' A service stops here, so TerminalServerMode stays False and UserName keeps its
            ' initial Nothing, and a service reads only the shared rows.
            If SystemGlobals.IsService Then Exit Sub

            'Check for Terminal Server mode always
            If Me.OptionValue("TSMode") = Nothing Then
                Me.OptionValue("TSMode") = False
                SaveNow()
            End If
            ' The stored text "True" or "False" converts to Boolean; any other text throws and is
            ' logged.
            TerminalServerMode = CType(Me.OptionValue("TSMode"), Boolean)

            ' TSMode itself was read from the shared rows, since UserName is still Nothing when it
            ' is checked.
            If TerminalServerMode Then
                'Set the user to the windows user
                My.User.InitializeWithWindowsUser()
                ' From here on OptionValue reads and writes this user's own rows.
                UserName = My.User.Name

                If Me.OptionValue("BackgroundImage") = Nothing Then
                    ' Set for this user in memory only; it is written to the file at the next
                    ' SaveNow.
                    Me.OptionValue("BackgroundImage") = False
                End If
            Else
                UserName = Nothing
            End If

        Catch ex As Exception
            AppGlobals.errorLog.WriteToErrLog(ex, "clsGridSettings CheckSettings", eErrorLevel.High)
        End Try
    End Sub

    Public Sub RefreshOptions()
        Try
            ' Clearing first stops a reload from appending a second copy of every row.
            Options.Clear()
            Options.ReadXml(XmlFile)
        Catch ex As Exception
            AppGlobals.errorLog.WriteToErrLog(ex, "clsSettings.RefreshOptions", eErrorLevel.Low)
        End Try
    End Sub

    Public Sub Close()
        Try
            SaveNow()
            Me.Finalize()

        Catch ex As Exception
            AppGlobals.errorLog.WriteToErrLog(ex, "clsSettings.Close", eErrorLevel.Low)
        End Try
    End Sub

    Public Sub Backup()
        Try
            ' Keeps everything up to and including the last dot, so "C:\App\AppSettings.xml" gives
            ' "C:\App\AppSettings.bak".
            Dim strBak As String = Mid(XmlFile, 1, InStrRev(XmlFile, ".")) & "bak"

            If System.IO.File.Exists(XmlFile) Then
                ' File.Copy does not overwrite by default, so the old backup is deleted first.
                If System.IO.File.Exists(strBak) Then System.IO.File.Delete(strBak)
                System.IO.File.Copy(XmlFile, strBak)
            End If
        Catch ex As Exception
            AppGlobals.errorLog.WriteToErrLog(ex, "clsSettings.Backup", eErrorLevel.Low)
        End Try
    End Sub

    ''' <summary>
    ''' Saves changes to the settings data table to file
    ''' </summary>
    Public Sub SaveNow()
        Try
            ' If the file was never loaded the DataSet has no tables, and nothing is written.
            If Options.Tables.Count > 0 Then Me.Options.WriteXml(Me.XmlFile, XmlWriteMode.WriteSchema)
        Catch ex As Exception
            AppGlobals.errorLog.WriteToErrLog(ex, "clsSettings.SaveNow", eErrorLevel.Low)
        End Try
    End Sub

    Default Public Property OptionValue(ByVal pOptionTitle As String) As String
        Get
            Try
                Dim myRows() As DataRow
                Dim dtOptions As DataTable = Options.Tables("Options")

                If UserName = Nothing Then
                    ' Single quotes are doubled for the Select expression, so a title of O'Brien
                    ' becomes 'O''Brien'; only the first matching row is used.
                    myRows = dtOptions.Select("OptionTitle='" & Replace(pOptionTitle, "'", "''") & "' AND UserName IS NULL")
                Else
                    myRows = dtOptions.Select("OptionTitle='" & Replace(pOptionTitle, "'", "''") & "' AND UserName = '" & Replace(UserName, "'", "''") & "'")
                End If

                If myRows.Length > 0 Then
                    rowOption = myRows(0)
                    Return rowOption("OptionValue").ToString

                End If

                ' An unknown option gives Nothing, which callers test with "= Nothing".
                Return Nothing

            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSettings.OptionValue Get", eErrorLevel.Medium)

                Return Nothing
            End Try
        End Get

        Set(ByVal Value As String)
            Try
                'Get the row of the passed option
                Dim myRows() As DataRow
                Dim dtOptions As DataTable = Options.Tables("Options")

                If UserName = Nothing Then
                    myRows = dtOptions.Select("OptionTitle='" & Replace(pOptionTitle, "'", "''") & "' AND UserName IS NULL")
                Else
                    myRows = dtOptions.Select("OptionTitle='" & Replace(pOptionTitle, "'", "''") & "' AND UserName = '" & Replace(UserName, "'", "''") & "'")
                End If

                If myRows.Length > 0 Then
                    'Update the current row
                    rowOption = myRows(0)
                    rowOption.Item("OptionValue") = Value
                    ' The new value is accepted as the row's current state; it reaches the file
                    ' only through SaveNow.
                    rowOption.AcceptChanges()
                Else
                    'This option was not found, so we are adding it
                    rowOption = dtOptions.NewRow

                    rowOption("OptionTitle") = pOptionTitle
                    rowOption("OptionValue") = Value
                    ' An empty UserName stores DBNull, so the new row matches the "UserName IS
                    ' NULL" filter used by the getter.
                    If UserName = Nothing Then
                        rowOption("UserName") = DBNull.Value
                    Else
                        rowOption("UserName") = UserName
                    End If

                    dtOptions.Rows.Add(rowOption)
                End If

            Catch ex As Exception
                AppGlobals.errorLog.WriteToErrLog(ex, "clsSettings.OptionValue Set", eErrorLevel.Medium)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The same option as OptionValue, under the name frmLogin uses.
    ''' </summary>
    Public Property Item(ByVal pOptionTitle As String) As String
        Get
            Return OptionValue(pOptionTitle)
        End Get
        Set(ByVal Value As String)
            OptionValue(pOptionTitle) = Value
        End Set
    End Property

    Public Function UserNameList() As String()
        Try
            Dim myRows() As DataRow
            Dim myRow As DataRow
            Dim dtOptions As DataTable = Me.Options.Tables("Options")
            Dim UserNames() As String
            Dim AllNames As String
            Dim LastName As String

            ' Sorting by UserName puts repeated names next to each other, so comparing each row
            ' with the one before is enough to drop duplicates.
            myRows = dtOptions.Select("UserName IS NOT NULL", "UserName")

            AllNames = ""
            LastName = ""

            For Each myRow In myRows
                If myRow("UserName") <> LastName Then
                    If AllNames = "" Then
                        AllNames = myRow("UserName")
                    Else
                        AllNames += ";" + myRow("UserName")
                    End If
                    LastName = myRow("UserName")
                End If
            Next

            ' For example, rows for bob, bob and sue give "bob;sue" and then {"bob", "sue"}; with
            ' no named rows the result is one empty string.
            UserNames = AllNames.Split(";"c)

            Return UserNames

        Catch ex As Exception
            AppGlobals.errorLog.WriteToErrLog(ex, "clsSettings.UserNameList", Common.eErrorLevel.Low)

            Return Nothing
        End Try
    End Function
End Class
