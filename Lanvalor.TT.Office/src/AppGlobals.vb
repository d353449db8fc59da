' Starts the desktop application. It loads settings and the error log, reads command-line switches
' and loads captions for the chosen culture. It then opens the database connection and runs the
' login, and only if that succeeds, the main form. The order matters because each stage uses what
' the one before set up: the first Try can only report failures with a message box, while the
' second logs through ErrLog, and both user captions and the login need the open connection.
Option Explicit On

Imports Lanvalor.TT.Common

Module AppGlobals


    Public Sub Main(ByVal CMDArgs() As String)
        Hourglass(True)
        Dim blnSuppressSplash As Boolean

        Try
            Application.EnableVisualStyles()

            'initialise settings object, whose declaration is held in clsCommon
            mySettings = New clsSettings

            ' Set other options to defaults
            If mySettings.OptionValue("ApplicationName") = Nothing Then mySettings.OptionValue("ApplicationName") = "Lanvalor T&T Office"

            SystemGlobals.MyApp = My.Application.Info.Description
            SystemGlobals.AppPath = Common.SystemGlobals.AppPath

            'set up ErrLog
            ErrLog = New clsErrorLog
            ' On a first run the option is absent, so it is only stored as True and the log is
            ' kept; clearing starts from the next startup.
            If mySettings.OptionValue("ClearErrorLogOnStartup") = Nothing Then
                mySettings.OptionValue("ClearErrorLogOnStartup") = True
            ElseIf CType(mySettings.OptionValue("ClearErrorLogOnStartup"), Boolean) Then
                ErrLog.Clear()
            End If

        Catch ex As Exception
            MsgBox("Error starting application!" & vbNewLine & ex.Message, MsgBoxStyle.Critical, SystemGlobals.MyApp)
            Exit Sub
        End Try

        Try 'Login

            'Declare variables
            blnSuppressSplash = False 'suppress splash screen at startup, default to not display

            'Read in command line arguments (if a debug arg is present, display additional
            'diagnostic information.
            Dim strArg As String
            Dim strCulture As String = ""

            ' Switches match case-insensitively and take the text after the first separator:
            ' "/CULTURE,fr-FR" gives "fr-FR" and "/ACTION=Open" gives "Open"; with no separator
            ' InStr returns 0, so Mid starts at 1 and the whole argument is kept.
            For Each strArg In CMDArgs
                If UCase(strArg) = "/DEBUG" Then
                    blnDebug = True
                ElseIf UCase(strArg) = "/SETUP" Then
                    blnSuppressSplash = True
                ElseIf UCase(strArg).StartsWith("/CULTURE") Then
                    strCulture = Mid(strArg, InStr(strArg, ",") + 1)
                ElseIf UCase(strArg).StartsWith("/ACTION") Then
                    gStartupAction = Mid(strArg, InStr(strArg, "=") + 1)
                ElseIf UCase(strArg).StartsWith("/DATA") Then
                    gStartupData = Mid(strArg, InStr(strArg, "=") + 1)
                End If
            Next

            'Load Captions
            SetCurrentCulture(strCulture)
            myCaptions = New clsCaptions("", Nothing)

            mySettings.Close()

            Application.DoEvents()

            ' The /SETUP switch reaches the database object here as blnSuppressSplash.
            PMdb = New clsDatabase(blnSuppressSplash)

            'set application name and version
            PMdb.AppName = "Lanvalor T&T Office"
            PMdb.AppVersion = SystemGlobals.myVersion.ToString

            ErrLog.LogToDB = True

            If PMdb.OpenConnection(True) Then
                myCaptions.LoadUserCaptions()

                mySettings = New clsSettings

                If LoginFunctions.PMLogin() Then
                    ' Application.Run blocks until the main form closes, so the hourglass reset
                    ' below runs only after the session ends or when login fails.
                    Application.Run(New frmMain)
                Else
                    'Login failed
                    Application.Exit()
                End If
            Else
                'Db not open
                Application.Exit()
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals Main", eErrorLevel.Low, "", False)
            Exit Sub
        End Try
        Hourglass(False)
    End Sub


End Module
