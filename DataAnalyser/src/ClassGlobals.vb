Imports System.Resources

''' <summary>
''' Types shared by the Data Analyser screens.
''' </summary>
Public Module ClassGlobals

    ''' <summary>
    ''' APP_DictionaryItems.DataType: 1 yes/no, 3 whole number, 5 decimal, 6 money, 8 date,
    ''' 10 text picked from a list, 12 calculated text (the codes frmSearch's editors and grid use).
    ''' </summary>
    Friend Enum cData
        xBoolean = 1
        xInteger = 3
        xDouble = 5
        xCurrency = 6
        xDate = 8
        xList = 10
        xCalculation = 12
    End Enum

    ''' <summary>
    ''' Columns of frmSearch.flexSelect, in the order BuildDictionary lays them out.
    ''' </summary>
    Friend Enum SelectOption
        FieldName = 0
        Include = 1
        TableFieldName = 2
        Criteria = 3
        Filter = 4
        FieldDataType = 5
        ListType = 6
        ListSQL = 7
        AggregateType = 8
        SortType = 9
        SortOrder = 10
    End Enum

    ''' <summary>
    ''' A list entry that carries the ID of its row; the list shows its Text.
    ''' </summary>
    Friend Class ComboBoxItem
        Public Text As String
        Public ID As Integer

        Public Sub New(ByVal pText As String, ByVal pID As Integer)
            Text = pText
            ID = pID
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' Captions from a resource file. A number n reads the resource C_00nn.
    ''' </summary>
    Friend Class clsCaptions
        Private rm As ResourceManager

        Public Sub New(ByVal pRM As ResourceManager)
            rm = pRM
        End Sub

        ''' <summary>
        ''' A key without caption gives the key itself. blnFieldName tells that the key is a
        ''' database field name, which may well have no caption, so its absence is not logged.
        ''' </summary>
        Public Function ReadCaption(ByVal ResName As Object, Optional ByVal blnFieldName As Boolean = False) As String
            Dim sName As String = CStr(ResName)
            Dim sCaption As String = Nothing
            If IsNumeric(sName) Then sName = "C_" & Format(CInt(sName), "0000")
            Try
                If rm IsNot Nothing Then sCaption = rm.GetString(sName)
            Catch ex As Exception
                WriteToErrLog(ex, "DataAnalyser clsCaptions ReadCaption " & sName)
            End Try
            If String.IsNullOrEmpty(sCaption) Then
                If Not blnFieldName And rm IsNot Nothing Then WriteToErrLog(Nothing, "DataAnalyser clsCaptions ReadCaption: " & sName & " not found!")
                sCaption = CStr(ResName)
            End If
            Return sCaption
        End Function
    End Class

    ''' <summary>
    ''' The user's Data Analyser settings, kept in the registry under
    ''' HKEY_CURRENT_USER\Software\RentaRio Software Limited\CropWalker DMS\DataAnalyser.
    ''' An unset value reads as "".
    ''' </summary>
    Friend Class clsSettings
        Private Const KeyPath As String = "Software\RentaRio Software Limited\CropWalker DMS\DataAnalyser"

        Default Public Property Item(ByVal sName As String) As String
            Get
                Try
                    Using rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(KeyPath, False)
                        If rk Is Nothing Then Return ""
                        Return CStr(rk.GetValue(sName, ""))
                    End Using
                Catch ex As Exception
                    WriteToErrLog(ex, "DataAnalyser clsSettings Get " & sName)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                Try
                    Using rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(KeyPath)
                        rk.SetValue(sName, value)
                    End Using
                Catch ex As Exception
                    WriteToErrLog(ex, "DataAnalyser clsSettings Set " & sName)
                End Try
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Ticks several values of a list: SelectSQL gives the values (first column), SelectList
    ''' holds the ticked ones joined by ";".
    ''' </summary>
    Friend Class clsMultiSelect
        Public SelectSQL As String
        Public SelectList As String

        ''' <summary>
        ''' Shows frmMultiSelect and returns the ticked values; Cancel returns SelectList unchanged.
        ''' </summary>
        Public Function GetSelection() As String
            Using frm As New frmMultiSelect
                frm.ShowDialog()
            End Using
            Return SelectList
        End Function
    End Class

End Module
