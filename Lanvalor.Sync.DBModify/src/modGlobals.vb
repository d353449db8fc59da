' Module-level variables visible project-wide; both object references start as Nothing until
' assigned.
Imports Lanvalor.QC.Common

Module modGlobals

    Public SyncLog As clsSyncLog
    Public SyncConfig As clsSyncConfig
    ''' <summary>
    ''' Starts False until some other code sets it.
    ''' </summary>
    Public blnAttachmentImport As Boolean = False

End Module
