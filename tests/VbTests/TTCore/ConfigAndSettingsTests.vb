Imports System.IO
Imports Lanvalor.TT.Common
Imports Xunit

Namespace TTCore

    ''' <summary>
    ''' Options: clsConfig reads APP_Config rows; clsSettings reads and writes AppSettings.xml beside the program.
    ''' </summary>
    Public Class ConfigAndSettingsTests

        ''' <summary>
        ''' Tests that clsConfig reads APP_Config values by option id and that clsSettings keeps
        ''' name and value pairs in AppSettings.xml. They also cover terminal-server mode, where
        ''' each user has their own values beside the shared ones. All tests share the one database
        ''' and settings file, so each puts back what it changed in its Finally block.
        ''' </summary>
        <Fact>
        Public Sub ConfigReadsAnOptionAndZeroWhenUnset()
            TTDatabase.Open()
            Dim conf As New clsConfig
            TTDatabase.Scalar("UPDATE APP_Config SET OptionValue = '3' WHERE OptionID = " & CInt(clsConfig.eOptionID.StockQuantityDecimals))
            ' DispatchSingleOrder is cleared to show that an option with a NULL value reads as 0.
            TTDatabase.Scalar("UPDATE APP_Config SET OptionValue = NULL WHERE OptionID = " & CInt(clsConfig.eOptionID.DispatchSingleOrder))
            Try
                ' Read under one of the other names the modules use for the option.
                Assert.Equal("3", CStr(conf.GetSetting(clsConfig.eOptionID.intStockQuantityDecimals)))
                Assert.Equal(0, CInt(conf.GetSetting(clsConfig.eOptionID.DispatchSingleOrder)))
                ' 9999 matches no option row, and the missing row reads as 0 as well.
                Assert.Equal(0, CInt(conf.GetSetting(CType(9999, clsConfig.eOptionID))))
            Finally
                ' Leaves StockQuantityDecimals unset for later tests.
                TTDatabase.Scalar("UPDATE APP_Config SET OptionValue = NULL WHERE OptionID = " & CInt(clsConfig.eOptionID.StockQuantityDecimals))
            End Try
        End Sub

        <Fact>
        Public Sub SettingsAreKeptInTheFileOnlyOnceSaved()
            TTDatabase.Open()
            Dim strValue As String = Guid.NewGuid.ToString
            Dim settings As New clsSettings
            ' The expected path joins AppPath straight to the file name, so AppPath carries its
            ' own trailing separator.
            Assert.Equal(SystemGlobals.AppPath & "AppSettings.xml", settings.XmlFile)
            Assert.Null(settings.Item("TestOption"))

            settings.Item("TestOption") = strValue
            Assert.Equal(strValue, settings("TestOption"))
            ' A new instance reads the file again, so a value set but not saved is seen only by
            ' the instance that set it.
            Assert.Null((New clsSettings).Item("TestOption"))

            settings.SaveNow()
            ' After SaveNow a fresh instance reads the value from the file; DatabaseName shows the
            ' file also holds the database the session opened with.
            Assert.Equal(strValue, (New clsSettings).Item("TestOption"))
            Assert.Equal(TTDatabase.DatabaseName, (New clsSettings).Item("DatabaseName"))
        End Sub

        <Fact>
        Public Sub TerminalServerModeKeepsEachUsersOwnRows()
            TTDatabase.Open()
            ' T&T Office is no service (a screen test may have left the flag set).
            SystemGlobals.IsService = False
            Dim shared1 As New clsSettings
            shared1("TSMode") = True
            shared1("TestShared") = "everyone"
            shared1.SaveNow()
            Try
                ' Built after TSMode was saved, this instance works per user and has a user name,
                ' so the shared TestShared value is hidden from it.
                Dim mine As New clsSettings
                Assert.True(mine.TerminalServerMode)
                Assert.False(String.IsNullOrEmpty(mine.UserName))
                Assert.Null(mine("TestShared"))
                mine("TestShared") = "mine"
                mine.SaveNow()

                Assert.Equal("mine", (New clsSettings).Item("TestShared"))
                Dim shared2 As New clsSettings
                ' Clearing UserName makes this instance read the shared values, where TestShared
                ' is still "everyone".
                shared2.UserName = Nothing
                Assert.Equal("everyone", shared2("TestShared"))
                ' The saved per-user value puts the current user in the list of users who have
                ' their own rows.
                Assert.Contains(mine.UserName, shared2.UserNameList())
            Finally
                Dim restore As New clsSettings
                ' TSMode is switched off in the shared values, with UserName cleared, so later
                ' tests read the file without per-user rows.
                restore.UserName = Nothing
                restore("TSMode") = False
                restore.SaveNow()
            End Try
        End Sub

    End Class

End Namespace
