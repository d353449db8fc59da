Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Data.SqlClient
Imports Lanvalor.QC.Common

''' <summary>
''' Runs at the commit stage of an install: the Committed handler checks that the local GL_QC SQL
''' Server instance answers on master, restores the LanvalorQC_Mobile database from an embedded
''' script when it cannot be opened, then runs login and recovery-model scripts and saves the
''' connection settings to the registry. Each step opens its own connection from one shared
''' SqlConnectionStringBuilder, switching InitialCatalog between master and LanvalorQC_Mobile, so
''' the catalog in use depends on the order of the steps. Failures are written to the event log
''' rather than thrown, and a folder-permission grant runs afterwards whatever happened to the
''' database work.
''' </summary>
<RunInstaller(True)>
Public Class clsDBInstaller
	Inherits System.Configuration.Install.Installer

	'Installer overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Finally makes sure base disposal still happens if disposing the component container
		' throws.
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Component Designer
	Private components As IContainer

	'NOTE: The following procedure is required by the Component Designer
	'It can be modified using the Component Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		components = New ComponentModel.Container
	End Sub

	Public Sub New()
		MyBase.New

		'This call is required by the Component Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call.

	End Sub

#Region " Commit Method "
	''' <summary>
	''' Runs after the base Commit has finished; because every exception is caught and logged here,
	''' a database or permission failure never fails the installation itself.
	''' </summary>
	Private Sub clsDBInstaller_Committed(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.Committed
		Dim cnnString As SqlConnectionStringBuilder
		Dim cnn As SqlConnection
		Dim blnSuccess As Boolean
		Dim Script As clsSQLScript
		Dim strScript As String
		Dim s As List(Of String)
		Dim strEntry As String
		Dim blnMobileDB As Boolean
		Dim Ips As ProcessStartInfo

		' The error log is created before the Try so that every catch block below can write to it.
		SystemGlobals.ErrLog = New clsErrorLog

		Try
			'Check the GL_QC instance is available.
			SystemGlobals.ErrLog.SetupEventLog("LanvalorDBModify")

			'Check the master database is available
			cnnString = New SqlConnectionStringBuilder
			cnnString.DataSource = ".\GL_QC"
			cnnString.InitialCatalog = "master"
			cnnString.IntegratedSecurity = False
			cnnString.UserID = "sa"
			cnnString.Password = "<SA_PASSWORD>"
			cnnString.ConnectTimeout = 10
			cnn = New SqlConnection(cnnString.ConnectionString)
			' Probe only: success means the instance and master accept the sa login within the
			' 10-second timeout; otherwise the rest of the database block is skipped.
			blnSuccess = False
			Try
				cnn.Open()
				If cnn.State = ConnectionState.Open Then
					blnSuccess = True
					cnn.Close()
				End If
			Catch ex As Exception
				SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsDBInstaller_Committed (Connect to master db):" & vbCrLf & ex.Message, EventLogEntryType.Error)
			End Try
			If blnSuccess Then
				'Check availability of LanvalorQC_Mobile
				cnnString.InitialCatalog = "LanvalorQC_Mobile"
				cnn = New SqlConnection(cnnString.ConnectionString)
				blnMobileDB = False
				Try
					cnn.Open()
					If cnn.State = ConnectionState.Open Then
						blnMobileDB = True
						cnn.Close()
					End If
				Catch ex As Exception
					SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsDBInstaller_Committed (Connect to LanvalorQC_Mobile db):" & vbCrLf & ex.Message, EventLogEntryType.Error)
				End Try
				' Any open failure, not only a missing database, leads to the restore script.
				If Not blnMobileDB Then
					'LanvalorQC_Mobile not available so restore database
					cnnString.InitialCatalog = "master"
					cnn = New SqlConnection(cnnString.ConnectionString)
					cnn.Open()

					Script = New clsSQLScript
					Script.sqlConn = cnn

					strScript = My.Resources.InstallerScripts.RestoreMobileDB.ToString
					' The restore script names the install folder through an <INSTALLDIR>
					' placeholder, replaced here with the folder the installer assembly runs from.
					strScript = strScript.Replace("<INSTALLDIR>", My.Application.Info.DirectoryPath)

					' Chunks run one at a time; the first that reports failure closes the
					' connection, and Exit Try leaves the outer Try, skipping logins, registry and
					' recovery model but not the folder permissions.
					s = Script.BreakIntoChunks(strScript)
					For Each strEntry In s
						If Not Script.ExecuteScript(strEntry) Then
							cnn.Close()
							Exit Try
						End If
					Next
					SystemGlobals.ErrLog.WriteToEventLog("LanvalorQC_Mobile database created", EventLogEntryType.Information)
					cnn.Close()

					' Re-probe after the restore; blnMobileDB becomes True only if the restored
					' database can now be opened.
					cnnString.InitialCatalog = "LanvalorQC_Mobile"
					cnn = New SqlConnection(cnnString.ConnectionString)
					Try
						cnn.Open()
						If cnn.State = ConnectionState.Open Then
							blnMobileDB = True
							cnn.Close()
						End If
					Catch ex As Exception
						SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsDBInstaller_Committed (Connect to LanvalorQC_Mobile db 2):" & vbCrLf & ex.Message, EventLogEntryType.Error)
					End Try
				Else
					SystemGlobals.ErrLog.WriteToEventLog("LanvalorQC_Mobile database already exists", EventLogEntryType.Information)
				End If

				If blnMobileDB Then
					' In either branch cnn now targets LanvalorQC_Mobile and is closed, and a
					' closed SqlConnection can be reopened.
					cnn.Open()

					Script = New clsSQLScript
					Script.sqlConn = cnn

					'INSTALL LOGINS
					'Perform these only on the Client PC.
					s = Script.BreakIntoChunks(My.Resources.InstallerScripts.CreateLogins.ToString)
					' Results are not checked here, so a failing login chunk does not stop later
					' chunks or the registry writes.
					For Each strEntry In s
						Script.ExecuteScript(strEntry)
					Next

					'Update registry
					SystemGlobals.myReg = New clsRegistry
					SystemGlobals.myReg.SetValue("ServerName", cnnString.DataSource, True)
					' InitialCatalog is still LanvalorQC_Mobile at this point, so that is the
					' database name saved; the password is stored encrypted rather than as held in
					' the builder.
					SystemGlobals.myReg.SetValue("DatabaseName", cnnString.InitialCatalog, True)
					SystemGlobals.myReg.SetValue("AuthenticationMode", CInt(eADAuthenticationMode.SQLSecurity), True)
					SystemGlobals.myReg.SetValue("DBUserName", cnnString.UserID, True)
					SystemGlobals.myReg.SetValue("DBPassword", SystemGlobals.enc.EncryptW(SystemGlobals.encPassword, cnnString.Password), True)
					SystemGlobals.myReg.SetValue("ConnectionTimeout", 10, True)
					SystemGlobals.myReg.SetValue("ServerInitialised", True, True)
					SystemGlobals.ErrLog.WriteToEventLog("LanvalorQC_Mobile logins created", EventLogEntryType.Information)
					cnn.Close()

					' The recovery-model script runs against master, so the catalog is switched
					' back and the same script object is given the new connection.
					cnnString.InitialCatalog = "master"
					cnn = New SqlConnection(cnnString.ConnectionString)
					cnn.Open()
					Script.sqlConn = cnn

					s = Script.BreakIntoChunks(My.Resources.InstallerScripts.SetRecoveryModel.ToString)
					For Each strEntry In s
						Script.ExecuteScript(strEntry)
					Next
					cnn.Close()
					SystemGlobals.ErrLog.WriteToEventLog("LanvalorQC_Mobile recovery model set", EventLogEntryType.Information)

				End If
			End If

		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsDBInstaller_Committed:" & vbCrLf & ex.Message, EventLogEntryType.Error)
		End Try

		Try

			'Set permissions for modification.
			If My.Computer.Info.OSVersion.StartsWith("6.") Then
				'Windows Vista, 7, etc.
				Ips = New ProcessStartInfo
				Ips.FileName = "icacls.exe"
				' The Users group gets full control inherited by files (OI) and subfolders (CI),
				' /c continues past errors, and the path is quoted to allow spaces.
				Ips.Arguments = """" & My.Application.Info.DirectoryPath & """ /c /grant Users:(OI)(CI)F"

				' Process.Start does not wait for icacls, so the log entry below is written
				' whatever its outcome.
				Process.Start(Ips)
				SystemGlobals.ErrLog.WriteToEventLog("Folder permissions set for: " & My.Application.Info.DirectoryPath, EventLogEntryType.Information)
			End If
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsDBInstaller_Committed (Set Folder Permissions):" & vbCrLf & ex.Message, EventLogEntryType.Error)
		End Try

	End Sub

	Public Overrides Sub Install(ByVal savedState As System.Collections.IDictionary)
		System.Console.WriteLine("clsDBInstaller Install process started")
		MyBase.Install(savedState)
	End Sub

	''' <summary>
	''' The base Commit raises the Committed event, which is what runs the handler above.
	''' </summary>
	Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
		System.Console.WriteLine("clsDBInstaller Commit process started")
		MyBase.Commit(savedState)
	End Sub

	Public Overrides Sub Rollback(ByVal savedState As System.Collections.IDictionary)
		System.Console.WriteLine("clsDBInstaller Rollback process started")
		MyBase.Rollback(savedState)
	End Sub

#End Region


End Class
