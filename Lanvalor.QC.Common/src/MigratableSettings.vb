' Copies database connection settings from an earlier install's user.config into My.Settings.
' MigrateFromPreviousSettings asks FindFromPreviousSettings, which walks LocalApplicationData for
' matching user.config files. It keeps only files that parse fully and report ServerInitialised
' True, then picks the one whose parent folder name is the highest Version. Each value is pulled
' out by a regex over the raw XML text and HTML-decoded.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class MigratableSettings

    ''' <summary>
    ''' These fields mirror the My.Settings keys of the same names and are copied across one to one.
    ''' </summary>
    Public AuthenticationMode As Integer
    Public ServerName As String
    Public DatabaseName As String
    Public DBUserName As String
    Public DBPassword As String
    Public ConnectionTimeout As Integer
    Public ServerInitialised As Boolean
    ''' <summary>
    ''' If no qualifying config is found, My.Settings is left untouched. Save is never called here.
    ''' </summary>
    Public Shared Sub MigrateFromPreviousSettings()

        Dim olderSettings As MigratableSettings = FindFromPreviousSettings()

        If olderSettings IsNot Nothing Then

            My.Settings.AuthenticationMode = olderSettings.AuthenticationMode
            My.Settings.ServerName = olderSettings.ServerName
            My.Settings.DatabaseName = olderSettings.DatabaseName
            My.Settings.DBUserName = olderSettings.DBUserName
            My.Settings.DBPassword = olderSettings.DBPassword
            My.Settings.ConnectionTimeout = olderSettings.ConnectionTimeout
            My.Settings.ServerInitialised = olderSettings.ServerInitialised

        End If

    End Sub

    ''' <summary>
    ''' A missing key yields an empty string, so Integer.Parse or Boolean.Parse throws. The search
    ''' filter catches that and skips the file.
    ''' </summary>
    Private Shared Function ReadSettingsFromConfigFile(content As String) As MigratableSettings
        Return New MigratableSettings() With
        {
                .AuthenticationMode = Integer.Parse(ExtractValueFromConfig("AuthenticationMode", content)),
                .ServerName = ExtractValueFromConfig("ServerName", content),
                .DatabaseName = ExtractValueFromConfig("DatabaseName", content),
                .DBUserName = ExtractValueFromConfig("DBUserName", content),
                .DBPassword = ExtractValueFromConfig("DBPassword", content),
                .ConnectionTimeout = Integer.Parse(ExtractValueFromConfig("ConnectionTimeout", content)),
                .ServerInitialised = Boolean.Parse(ExtractValueFromConfig("ServerInitialised", content))
            }
    End Function

    Private Shared Function FindFromPreviousSettings() As MigratableSettings
        Dim foundSettings As MigratableSettings = Nothing
        Dim path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        path = System.IO.Path.Combine(path, "RentaRio_Software_Limi")
        Dim pathDirectory As New DirectoryInfo(path)
        ' Any exception while reading or parsing a candidate excludes it. Only files whose
        ' ServerInitialised is True are kept.
        Dim configs As List(Of FileInfo) =
        SearchDirectory(pathDirectory, "Lanvalor.QC.Mobile.*", "user.config",
                        Function(fi As FileInfo)
                            Try
                                Dim ss As MigratableSettings = ReadSettingsFromConfigFile(IO.File.ReadAllText(fi.FullName))
                                Return ss.ServerInitialised
                            Catch ex As Exception
                                Return False
                            End Try
                        End Function)

        If configs.Count < 1 Then
            Return foundSettings
        End If

        Dim latestConfig As FileInfo =
        configs.OrderByDescending(Function(fi As FileInfo)
                                      Dim fileVersion As Version
                                      Try
                                          fileVersion = New Version(fi.Directory.Name)
                                      Catch ex As Exception
                                          fileVersion = New Version()
                                      End Try
                                      Return fileVersion
                                  End Function).FirstOrDefault()

        ' The chosen file is read and parsed again, since the filter kept only the FileInfo.
        foundSettings = ReadSettingsFromConfigFile(IO.File.ReadAllText(latestConfig.FullName))

        Return foundSettings

    End Function

    Private Shared Function ExtractValueFromConfig(key As String, content As String) As String
        ' The key is joined into the pattern unescaped, so it must contain no regex
        ' metacharacters. Without Singleline, "." stops at line breaks, so a value spanning lines
        ' does not match. The lazy group takes text only up to the first closing value tag.
        Dim re As New Regex("\s*?<setting name=""" & key & """ serializeAs=""String"">\s*?<value>(.*?)</value>\s*?</setting>", RegexOptions.Multiline)
        Dim m As Match = re.Match(content)
        If m.Success Then
            ' Decoding turns escapes such as &amp; back into the literal characters.
            Return System.Net.WebUtility.HtmlDecode(m.Groups(1).Value)
        End If
        Return String.Empty

    End Function

    ''' <summary>
    ''' Only immediate subfolders matching startDirectoryPattern are entered. Inside each, files
    ''' matching filePattern are searched at any depth and kept when act returns True. A missing
    ''' start folder gives an empty list.
    ''' </summary>
    Private Shared Function SearchDirectory(startDirectory As DirectoryInfo, startDirectoryPattern As String, filePattern As String, act As Func(Of FileInfo, Boolean)) As List(Of FileInfo)
        Dim searchResults As New List(Of FileInfo)

        If startDirectory.Exists = False Then
            Return searchResults
        Else
            For Each sd As DirectoryInfo In startDirectory.GetDirectories(startDirectoryPattern)
                SearchDirectory(sd, filePattern, Sub(fi As FileInfo)
                                                     If act(fi) Then

                                                         searchResults.Add(fi)
                                                     End If
                                                 End Sub)
            Next
            Return searchResults
        End If
    End Function

    ''' <summary>
    ''' Depth-first: files in the current folder are handled before recursing into each subfolder.
    ''' </summary>
    Private Shared Sub SearchDirectory(startDirectory As DirectoryInfo, filePattern As String, act As Action(Of FileInfo))

        For Each fi As FileInfo In startDirectory.GetFiles(filePattern)
            act(fi)
        Next

        For Each d As DirectoryInfo In startDirectory.GetDirectories()
            SearchDirectory(d, filePattern, act)
        Next
    End Sub


End Class
