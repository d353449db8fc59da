Imports System.Data.SqlClient
Imports System.Resources

''' <summary>
''' State shared by the Data Analyser screens. The host program (T&amp;T Office frmMain) hands over
''' its open connection, the signed-in user and the database captions before it opens a screen;
''' the helpers stay Friend so that a file importing both DataAnalyser and Lanvalor.TT.Common sees
''' no second Hourglass or IsNull.
''' </summary>
Public Module SystemGlobals

    'db connection, shared with the host program
    Public cnn As SqlConnection
    'signed-in user and whether he sees every saved search
    Public gUserID As Integer
    Public blnAdmin As Boolean

    Friend MyApp As String = "Data Analyser"
    'working SQL text of the screens
    Friend SQL As String

    'captions: the screens' own and the database field names
    Friend myCaptions As clsCaptions
    Friend myDBCaptions As clsCaptions
    'user settings (CommandTimeout)
    Friend mySettings As clsSettings
    'multi-value picker of the OR criteria
    Friend gMultiSelect As clsMultiSelect

    ''' <summary>
    ''' The host's database captions (keys are database field and source names).
    ''' </summary>
    Public Sub SetDBCaptions(ByVal rm As ResourceManager)
        myDBCaptions = New clsCaptions(rm)
    End Sub

    ''' <summary>
    ''' Creates whatever the host did not hand over. Called by every screen's Load.
    ''' </summary>
    Friend Sub InitialiseClass()
        If myCaptions Is Nothing Then myCaptions = New clsCaptions(New ResourceManager("DataAnalyser.Captions", GetType(SystemGlobals).Assembly))
        If myDBCaptions Is Nothing Then myDBCaptions = New clsCaptions(Nothing)
        If mySettings Is Nothing Then mySettings = New clsSettings
        If gMultiSelect Is Nothing Then gMultiSelect = New clsMultiSelect
    End Sub

    Friend Sub Hourglass(ByVal bShow As Boolean)
        If bShow Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Friend Function IsNull(ByVal val As Object) As Boolean
        Return val Is Nothing OrElse val Is DBNull.Value
    End Function

    ''' <summary>
    ''' A date as a T-SQL literal, e.g. '2008-02-26T00:00:00'.
    ''' </summary>
    Friend Function SQLDate(ByVal dDate As Date) As String
        Return "'" & dDate.ToString("yyyy-MM-dd'T'HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
    End Function

    ''' <summary>
    ''' Edit mask of a date in the current culture's short pattern: dd/MM/yyyy gives ##/##/####.
    ''' </summary>
    Friend Function DateMask() As String
        Dim sMask As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        If sMask.Split("d"c).Length - 1 = 1 Then sMask = Replace(sMask, "d", "##") Else sMask = Replace(sMask, "d", "#")
        If sMask.Split("M"c).Length - 1 = 1 Then sMask = Replace(sMask, "M", "##") Else sMask = Replace(sMask, "M", "#")
        Return Replace(sMask, "y", "#")
    End Function

    ''' <summary>
    ''' Excel column letters of a 1-based column number: 1 gives A, 27 gives AA.
    ''' </summary>
    Friend Function GetExcelColName(ByVal iCol As Integer) As String
        Dim sName As String = ""
        Do While iCol > 0
            sName = Chr(65 + (iCol - 1) Mod 26) & sName
            iCol = (iCol - 1) \ 26
        Loop
        Return sName
    End Function

    Friend Sub FormatGrid(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByVal blnCanEdit As Boolean = False, _
                          Optional ByVal blnCanAdd As Boolean = False, Optional ByVal AlternateBackColor As Boolean = True)
        With flex
            .AllowEditing = blnCanEdit
            .AllowAddNew = blnCanAdd
            If blnCanEdit Then
                .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
            Else
                .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
            End If
            If AlternateBackColor Then .Styles.Alternate.BackColor = Color.FromArgb(216, 231, 252)
            .Styles.Fixed.Font = New Font("Verdana", .Font.Size, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            'rows of the main fields of a source (APP_DictionaryItems.Major)
            If .Styles("MajorRow") Is Nothing Then .Styles.Add("MajorRow").Font = New Font("Verdana", .Font.Size, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        End With
    End Sub

    ''' <summary>
    ''' Appends the error to DataAnalyser.log beside the DLL; a failure to write is ignored.
    ''' </summary>
    Friend Sub WriteToErrLog(ByVal ex As Exception, ByVal sSource As String)
        Try
            Dim sFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SystemGlobals).Assembly.Location), "DataAnalyser.log")
            IO.File.AppendAllText(sFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & sSource & vbTab & If(ex Is Nothing, "", ex.ToString) & vbCrLf)
        Catch
        End Try
    End Sub

End Module
