Imports System.Reflection
Imports TMGDevelopment.Security.CryptoText
Imports System.Globalization

''' <summary>
''' Module members are shared across the whole application. clsGridSettings reads mySettings and
''' ErrLog directly, so both must be assigned before any grid settings object is constructed.
''' Otherwise its first call to mySettings fails and the failure cannot be logged either.
''' </summary>
Public Module SystemGlobals

    'specifies application path
    Public AppPath As String
    'db connections
    Public WithEvents PMdb As clsDatabase
    'set to true if we are running in debug mode (ie, a specific vb command line has been used to run it).
    Public blnDebug As Boolean
    'error log
    Public ErrLog As clsErrorLog
    'settings
    Public mySettings As clsSettings
    'captions
    Public myCaptions As clsCaptions
    'My loaded modules
    Public myModules As clsLoadedModules

    'last stockcode chosen from the treeview or whatever
    Public gStockCodeID, gSupplierID, gConsignmentID, gSalesOrderID, gProductionID As Integer

    'This shouldn't change throughout the running of the session.
    Public gCurrentCulture As System.Globalization.CultureInfo

    'Store the current workstation ID in the registry. Used when logging errors.
    Public gMachineID As String

    'Holds the unique ID given to this current running session. Used when logging errors.
    Public SessionID As Integer

    'holds any startup action to take
    Public gStartupAction As String
    'holds any startup data
    Public gStartupData As String

    Public enc As New Encoder
    Public encPassword As String = "ENCRYPTION_PASSWORD_PLACEHOLDER"

    'flag that will be used to determine if this should be an icon in the system tray
    Public IsService As Boolean = False
 
 
    'Hold an array of open forms
    Public Forms As New MyFormCollection

End Module
