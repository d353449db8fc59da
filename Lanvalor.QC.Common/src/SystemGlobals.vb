' Shared state and helper routines for a Windows Forms quality-control client that works against
' SQL Server. The public fields hold the database connection, error log, resource lookup, registry
' access and settings, and nearly every routine here reads them. myDb must hold an open connection
' and ErrLog must be set before the database helpers or any catch block run. The enums let screens
' use their own names for shared numeric codes. The rest covers null-tolerant conversions, QA flag
' colours and text that are cached after their first database read, filling combos and checked
' lists from DataTables, week lookups, plain-text alert reports, image shrinking and launching
' external code.
Imports Lanvalor.QC.Common.LocalizationFunctions
Imports Lanvalor.QC.Common.clsDataConfig
Imports Lanvalor.QC.Common.SystemGlobals
Imports System.Text
Imports SpreadsheetLight
Imports System.IO
Imports System.ComponentModel
Imports Lanvalor.QC.Common.clsExportData
Imports RentaRio.Lanvalor.QC.Reporting
Imports System.Security.Cryptography
Imports System.Configuration

Public Module SystemGlobals

    ''' <summary>
    ''' CustomMessageBox uses this as the dialog title when no caption is passed.
    ''' </summary>
    Public ApplicationName As String
    Public blnDebug As Boolean
    Public IsService As Boolean = False
    Public IsWebApp As Boolean = False
    Public myCulture As System.Globalization.CultureInfo
    Public myForms As New clsForms
    ''' <summary>
    ''' Declared WithEvents so that handlers can bind to its events. Its cnn connection runs every
    ''' stored-procedure lookup below, so it must be connected before QA flag, week, offline or sync
    ''' calls.
    ''' </summary>
    Public WithEvents myDb As clsDatabase
    Public myUser As clsUser
    ''' <summary>
    ''' Every catch block in this module writes here. If it is Nothing when an error occurs, the
    ''' catch block throws in turn instead of returning its fallback value.
    ''' </summary>
    Public ErrLog As clsErrorLog
    Public AppPath As String
    ''' <summary>
    ''' SyncEnabled replaces this with a new clsRegistry on each call.
    ''' </summary>
    Public myReg As clsRegistry
    Public myPerformance As clsPerformanceMonitor
    ''' <summary>
    ''' GetCaption and QAFlagText create this with clsResources(0) when it is Nothing.
    ''' FormatControls uses it without that check, so it must already be set before labels with a
    ''' Tag are formatted.
    ''' </summary>
    Public myResources As clsResources
    Public myImages As New SystemClasses.clsImages
    ''' <summary>
    ''' CustomMessageBox reads its "FontSize" entry to size the dialog font.
    ''' </summary>
    Public QMSSettings As ApplicationSettingsBase
    Public RegSettings As Boolean = False
    Public RegKey As String = Nothing
    ''' <summary>
    ''' EncryptText and DecryptText both use enc with encPassword. Text encrypted under one password
    ''' value cannot be read back after encPassword changes.
    ''' </summary>
    Public enc As New TMGDevelopment.Security.CryptoText.Encoder
    Public DBenc As New TMGDevelopment.Security.CryptoText.Encoder
    Public encPassword As String = "ENCRYPTION_PASSWORD_PLACEHOLDER"

    ''' <summary>
    ''' Stored formats use the values 0 to 7, and names from 100 up never equal a stored value.
    ''' Aliases share numbers, so Enum.GetName or ToString of a shared value gives back only one of
    ''' its names. In a Select Case, a second alias of a value already listed in an earlier Case is
    ''' never reached.
    ''' </summary>
    Public Enum eAssessmentFormat
        Standard = 0
        Facility = 1
        ShelfLife = 2
        Label = 3
        ActiveQualityChain = 4
        MultipleReportPerChild = 5
        MultipleReportPerTopLevel = 6
        AQCMultiSummary = 7     'ActiveQualityChain specific
        ' Names the callers use for the formats above.
        LabelCheck = Label
        ShelfLifeCheck = ShelfLife
        AQCMultiCheck = AQCMultiSummary
        MultiCheck = MultipleReportPerChild
        Multi = MultipleReportPerChild
        MultiCheckList = MultipleReportPerChild
        MultiCheck_Sample = MultipleReportPerChild
        MultiCheck_SamplingCount = MultipleReportPerChild
        MultiCheck_SamplingCount_Reject = MultipleReportPerChild
        MultiCheckSummary = MultipleReportPerTopLevel
        MultiCheckIncludeInSummary = MultipleReportPerTopLevel
        Multi_Sample_MultiCheck = MultipleReportPerTopLevel
        ' Formats no assessment type stores: they never match a stored format.
        ApprovedSupplier = 100
        Assessment = 101
        Audio = 102
        Barcode = 103
        BatchCheck = 104
        BatchIDCheck = 105
        Boolean_Discrepancy = 106
        CURCheck = 107
        CollatedCheck = 108
        Complaint = 109
        EndMatch = 110
        FitCheck = 111
        FullAssessment = 112
        Grid = 113
        GrowerWaybillCheck = 114
        HorizontalQuestionGrid = 115
        HorizontalQuestionItemGrid = 116
        MeasuredSeal = 117
        MultiAudit = 118
        MultiCheck2 = 119
        MultiCheck3 = 120
        MultiCheck4 = 121
        MultiChoice = 122
        MultiGuided = 123
        MultiPlusCriticalChild = 124
        MultiPlusMinMax = 125
        MultiQuestion = 126
        MultiScore = 127
        MultiVariant = 128
        Multi_MultiCheck = 129
        Multiform = 130
        OutOfSpec = 131
        PlanningCheckList = 132
        RSC = 133
        Risks = 134
        SAG = 135
        ShortForm = 136
        SimplifiedQuestionGrid = 137
        SingleCheck = 138
        SingleSelection_DropdownList = 139
        SingleSelection_MenuTabs = 140
        SpreadSheet = 141
        SummaryCheck = 142
        SummaryLabelCheckAssessment = 143
        SummaryShelfLifeAssessment = 144
        Supplemental = 145
        Supplemental_Extension = 146
        TableCheck = 147
        Traditional = 148
        Transparency_Soil = 149
        UniversalWaybillCheck = 150
        WEB = 151
        WaterfallCheck = 152
        WaybillCheck = 153
    End Enum

    ''' <summary>
    ''' Response is the same value as Assessment (1), so the two cannot be told apart once stored.
    ''' </summary>
    Public Enum eCorrectiveActionSource
        Assessment = 1
        AssessmentQuestion = 2
        CorrectiveAction = 3
        AdHoc = 4
        Response = Assessment
    End Enum

    ''' <summary>
    ''' The five distinct values are 1 to 5. Each "e"-prefixed name and the other aliases equal one
    ''' of them, so saving an attachment under an alias stores the base source.
    ''' </summary>
    Public Enum eAttachmentSource
        AssessmentResponse = 1
        CorrectiveAction = 2
        Guidance = 3
        SpecificationHeader = 4
        CompanyLogo = 5
        eAssessment = AssessmentResponse
        ResponseAttachment = AssessmentResponse
        eCorrectiveAction = CorrectiveAction
        GuardRailGuidance = Guidance
    End Enum

    ''' <summary>
    ''' The numbers rise with severity: Unknown 0, Green 1, Amber 2, Red 3. Every "no answer" name
    ''' is 0. WorstFlag and BestFlag test these values directly instead of comparing the numbers,
    ''' and the colour and text lookups treat any value other than 1 to 3 as no flag.
    ''' </summary>
    Public Enum eQAFlag
        Unknown = 0
        Green = 1
        Amber = 2
        Red = 3
        ' Names the callers use for the flags above.
        None = Unknown
        Blank = Unknown
        NA = Unknown
        NoColour = Unknown
        NotCompleted = Unknown
        NotEntered = Unknown
        _NoResponse = Unknown
        ErrorType = Unknown
        Pass = Green
        Yellow = Amber
        CAPRequired = Amber
        UnacceptableMinor = Amber
        Fail = Red
        Failed = Red
        Critical = Red
        UnacceptableMajor = Red
        Skilled_CriticalFinding = Red
        ' Marks a check removed from a multi-check grid; never stored.
        Deleted = -1
    End Enum

    ''' <summary>
    ''' RecordStatus of a row; the spec download list also gives Download and Modified.
    ''' </summary>
    Public Enum eRecordStatus
        ''' <summary>
        ''' Each value is copied from the shared RecordStatus enumeration so that both stay equal.
        ''' Download, Modified and Disallowed are only aliases of Inserted, Updated and Void.
        ''' </summary>
        Inserted = RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators.RecordStatus.Inserted
        Updated = RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators.RecordStatus.Updated
        Exported = RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators.RecordStatus.Exported
        Void = RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators.RecordStatus.Void
        Deleted = RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators.RecordStatus.Deleted
        Download = Inserted
        Modified = Updated
        Disallowed = Void
    End Enum

    ''' <summary>
    ''' Question data types (DataTypeID) as the check screens name them.
    ''' </summary>
    Public Enum eDataTypes
        ''' <summary>
        ''' Each name except Document takes its number from the shared DataType enumeration, so
        ''' stored DataTypeID values agree with it. Document (100) has no counterpart there.
        ''' </summary>
        Alphanumeric = Enumerators.DataType.ShortText
        TrueFalse = Enumerators.DataType.YesNo
        [Date] = Enumerators.DataType.DateOnly
        DateTime = Enumerators.DataType.DateTime
        Time = Enumerators.DataType.TimeOnly
        Numeric = Enumerators.DataType.LongText
        [Integer] = Enumerators.DataType.NumericInteger
        [Decimal] = Enumerators.DataType.NumericDecimal
        List = Enumerators.DataType.CustomLookup
        Image = Enumerators.DataType.Image
        Document = 100
    End Enum

    ''' <summary>
    ''' Question data types as the QAS screens and the check screens name them.
    ''' </summary>
    Public Enum eDataType
        ''' <summary>
        ''' All six names fall on just two values, SystemLookup and CustomLookup. Code that receives
        ''' the number cannot tell, for example, QC_Combo from Lookup.
        ''' </summary>
        Lookup = Enumerators.DataType.SystemLookup
        CustomLookup = Enumerators.DataType.CustomLookup
        QC_Combo = Enumerators.DataType.SystemLookup
        QC_Combo_Conditional = Enumerators.DataType.CustomLookup
        MultiChoice = Enumerators.DataType.CustomLookup
        MultiChoiceList = Enumerators.DataType.CustomLookup
    End Enum

    ''' <summary>
    ''' QuestionLevelID of a question.
    ''' </summary>
    Public Enum eQuestionLevel
        ''' <summary>
        ''' Both values come from eAssessmentQuestionLevel, so the two enums always agree.
        ''' </summary>
        parentQuestion = eAssessmentQuestionLevel.Parent_Question
        subQuestion = eAssessmentQuestionLevel.Sub_Question
    End Enum

    ''' <summary>
    ''' ScoreCalculationID of a sampled question.
    ''' </summary>
    Public Enum eScoreCalculationTypes
        Value = 1
        PercentageOfSample = 2
    End Enum

    ''' <summary>
    ''' Supplier lookups (DataLookupID).
    ''' </summary>
    Public Enum eSupplierLookup
        ''' <summary>
        ''' Taken from the data lookup enumeration, so the ID passed to clsDataLookup stays the
        ''' same.
        ''' </summary>
        Supplier = clsDataLookup.eDataLookupID.Supplier
    End Enum

    ''' <summary>
    ''' How offline specifications are kept (SYNC_OfflineSpec_DownloadList @SpecStorageMode).
    ''' </summary>
    Public Enum eSpecStorageMode
        None = 0
    End Enum


    ''' <summary>
    ''' Cached colour strings for Green, Amber and Red, where an empty value means "not loaded yet".
    ''' QAFlagColour and QAFlagForeColour fill all three of their set on first use, and nothing in
    ''' this module clears them. A colour changed in the database is therefore only seen in a new
    ''' process.
    ''' </summary>
    Private QAFlag1_Background As String = ""
    Private QAFlag2_Background As String = ""
    Private QAFlag3_Background As String = ""
    Private QAFlag1_Foreground As String = ""
    Private QAFlag2_Foreground As String = ""
    Private QAFlag3_Foreground As String = ""


#Region "QAFlags"

    ''' <summary>
    ''' Returns the more severe flag in the order Red, Amber, Green. When neither argument is one of
    ''' those three, the first argument comes back unchanged. For example, WorstFlag(Green, Unknown)
    ''' is Green, and WorstFlag(Unknown, Deleted) is Unknown, so an unanswered item never worsens a
    ''' result.
    ''' </summary>
    Public Function WorstFlag(flag As eQAFlag, flagToCompare As eQAFlag) As eQAFlag
        If {flag, flagToCompare}.Contains(eQAFlag.Red) Then
            Return eQAFlag.Red
        ElseIf {flag, flagToCompare}.Contains(eQAFlag.Amber) Then
            Return eQAFlag.Amber
        ElseIf {flag, flagToCompare}.Contains(eQAFlag.Green) Then
            Return eQAFlag.Green
        Else
            Return flag
        End If
    End Function

    ''' <summary>
    ''' Mirror of WorstFlag that prefers Green, then Amber, then Red. When neither argument is one
    ''' of those three, the first argument is returned, so BestFlag(Deleted, Unknown) is Deleted.
    ''' </summary>
    Public Function BestFlag(flag As eQAFlag, flagToCompare As eQAFlag) As eQAFlag
        If {flag, flagToCompare}.Contains(eQAFlag.Green) Then
            Return eQAFlag.Green
        ElseIf {flag, flagToCompare}.Contains(eQAFlag.Amber) Then
            Return eQAFlag.Amber
        ElseIf {flag, flagToCompare}.Contains(eQAFlag.Red) Then
            Return eQAFlag.Red
        Else
            Return flag
        End If
    End Function

#End Region


#Region "Chart image"

    ''' <summary>
    ''' Writes the chart into a memory stream, PNG unless another format is given, and decodes an
    ''' Image from it. The stream stays open because an image made by Image.FromStream needs its
    ''' stream for as long as the image lives.
    ''' </summary>
    Public Function ImageViaStream(ByVal this As Infragistics.Win.UltraWinChart.UltraChart, Optional imageformat As System.Drawing.Imaging.ImageFormat = Nothing) As Object

        If imageformat Is Nothing Then
            imageformat = System.Drawing.Imaging.ImageFormat.Png
        End If

        Dim stream As New MemoryStream()

        this.SaveTo(stream, imageformat)

        Return System.Drawing.Image.FromStream(stream)

    End Function

#End Region

    ''' <summary>
    ''' Many routines here call this with False in their Finally blocks, so the wait cursor is
    ''' cleared even when they fail.
    ''' </summary>
    Public Sub Hourglass(bShow As Boolean)
        If bShow Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Walks the container recursively. Editable text boxes and NumericUpDown controls get focus
    ''' handlers, UltraComboEditors get edit-mode handlers, tabs, tool strips and grids get the
    ''' Verdana font at the configured size, and tagged labels get localized text. It recurses only
    ''' into split containers, splitter panels, table layout panels, tab controls and tab pages, so
    ''' controls inside other containers such as a Panel are left alone.
    ''' </summary>
    Public Sub FormatControls(ByVal pContainer As Control)

        Dim ctrl As Control
        Dim fntCtrl As New Font("Verdana", My.Settings.FontSize)
        Dim fntToolStrip As Font

        ' At sizes above 11 the tabs and tool strips share the plain control font. At smaller
        ' sizes they get a bold font of the same size, so 10 gives bold Verdana 10 and 12 gives
        ' regular Verdana 12.
        If My.Settings.FontSize > 11 Then
            fntToolStrip = fntCtrl
        Else
            fntToolStrip = New Font("Verdana", My.Settings.FontSize, FontStyle.Bold)
        End If

        For Each ctrl In pContainer.Controls
            If TypeOf ctrl Is TextBox Then
                'Using a selection behaviour more like Delphi's tEditBox. Selects all the text in the control when it gains focus.
                'handle textbox-type controls
                Dim txtCtrl As TextBox
                txtCtrl = CType(ctrl, TextBox)
                If Not txtCtrl.ReadOnly Then
                    AddHandler txtCtrl.GotFocus, AddressOf ctrl_GotFocus
                    AddHandler txtCtrl.LostFocus, AddressOf ctrl_LostFocus
                End If

            ElseIf TypeOf ctrl Is NumericUpDown Then
                AddHandler ctrl.GotFocus, AddressOf ctrl_GotFocus
                AddHandler ctrl.LostFocus, AddressOf ctrl_LostFocus
                'handle combo-type controls
            ElseIf TypeOf ctrl Is Infragistics.Win.UltraWinEditors.UltraComboEditor Then
                Dim cboCtrl As Infragistics.Win.UltraWinEditors.UltraComboEditor
                cboCtrl = CType(ctrl, Infragistics.Win.UltraWinEditors.UltraComboEditor)
                AddHandler cboCtrl.BeforeEnterEditMode, AddressOf cbo_BeforeEnterEditMode
                AddHandler cboCtrl.AfterExitEditMode, AddressOf cbo_AfterExitEditMode

            ElseIf TypeOf ctrl Is SplitContainer Or TypeOf ctrl Is SplitterPanel Or TypeOf ctrl Is TableLayoutPanel Then
                'loop through the splitcontainer in case we need conainer controls inside it
                FormatControls(ctrl)
            ElseIf TypeOf ctrl Is TabControl Then
                ctrl.Font = fntToolStrip
                FormatControls(ctrl)
            ElseIf TypeOf ctrl Is TabPage Then
                ctrl.Font = fntCtrl
                ctrl.BackColor = SystemColors.Control  'ugly hack to get around displaying correct colour on Vista and XP
                FormatControls(ctrl)
            ElseIf TypeOf ctrl Is ToolStrip Then
                ctrl.Font = fntToolStrip
            ElseIf TypeOf ctrl Is Infragistics.Win.UltraWinGrid.UltraGrid Then
                ctrl.Font = fntCtrl

            ElseIf TypeOf ctrl Is Label Then
                ' The Tag holds a resource key. The label keeps its designer text when the lookup
                ' gives null or empty.
                If ctrl.Tag <> "" Then
                    Dim strValue As String
                    strValue = myResources.LookupResource(ctrl.Tag)
                    If Not IsNull(strValue) Then
                        ctrl.Text = strValue
                    End If
                End If

            End If
        Next

    End Sub


    ''' <summary>
    ''' NumericUpDown also arrives here, but only text boxes select their whole text on entry.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is TextBox Then
            CType(sender, TextBox).SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Shared by text boxes and NumericUpDown controls. Leaving the control always restores the
    ''' standard window background.
    ''' </summary>
    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, Control).BackColor = SystemColors.Window
    End Sub

#Region "MD5"

    ''' <summary>
    ''' A missing file gives an empty string instead of an exception. An existing file is read fully
    ''' into memory before hashing.
    ''' </summary>
    Public Function MD5FileSum(filename As String) As String
        Dim fileFI As New System.IO.FileInfo(filename)
        If Not fileFI.Exists Then
            Return String.Empty
        End If

        Return MD5Sum(File.ReadAllBytes(fileFI.FullName))
    End Function

    ''' <summary>
    ''' Gives the hash as lowercase hex with the dashes removed: BitConverter's "AB-01" becomes
    ''' "ab01", so a full MD5 hash is 32 characters. Nothing gives an empty string.
    ''' </summary>
    Public Function MD5Sum(bytes() As Byte) As String
        If bytes Is Nothing Then
            Return ("")
        End If

        Dim hash As Byte()
        Dim MyString As String

        Dim md As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
        hash = md.ComputeHash(bytes)
        MyString = BitConverter.ToString(hash).Replace("-", "").ToLower
        Return MyString

    End Function

#End Region

#Region "NullToNothing"

    ''' <summary>
    ''' Uses IsNull, so Nothing, DBNull and anything whose text is empty all become Nothing. Other
    ''' values pass through unchanged.
    ''' </summary>
    Public Function NullToNothing(ByVal val As Object) As Object

        If IsNull(val) Then
            Return Nothing
        Else
            Return val
        End If

    End Function

#End Region

#Region "NothingToDBNull"

    ''' <summary>
    ''' Turns the same null-like inputs that IsNull accepts into DBNull.Value, which is the form SQL
    ''' parameters need for a null.
    ''' </summary>
    Public Function NothingToDBNull(ByVal val As Object) As Object

        If IsNull(val) Then
            Return DBNull.Value
        Else
            Return val
        End If

    End Function

#End Region

#Region "IsNull"

    ''' <summary>
    ''' An object counts as null when it is Nothing, DBNull, or when its ToString() is empty. Text
    ''' made only of spaces is not null. If ToString throws, the error is logged and False is
    ''' returned.
    ''' </summary>
    Public Function IsNull(ByVal val As Object) As Boolean

        Try
            If (val Is Nothing) Then
                Return True
            ElseIf val.Equals(DBNull.Value) Then
                Return True
            ElseIf val.ToString() = "" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals IsNull", eErrorLevel.Low)
            Return False
        End Try

    End Function

#End Region

#Region "NullToZero"

    ''' <summary>
    ''' Returns a Single. Nothing, DBNull and non-numeric values become 0, and numeric text is
    ''' converted. Callers that wrap this in CInt for IDs get exact whole numbers only up to
    ''' 16,777,216, since a Single holds about seven significant digits.
    ''' </summary>
    Public Function NullToZero(ByVal val As Object) As Single

        Try
            If (val Is Nothing) Then
                Return CSng(0)
            ElseIf val.Equals(DBNull.Value) Then
                Return CSng(0)
            ElseIf IsNumeric(val) Then
                Return CSng(val)
            Else
                Return 0
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals NullToZero", eErrorLevel.Low)
            Return 0
        End Try

    End Function

#End Region

#Region "ZeroLenToNull"

    ''' <summary>
    ''' Nothing, empty and whitespace-only strings become DBNull.Value. Any other string is returned
    ''' untrimmed, so "  ab " stays "  ab ".
    ''' </summary>
    Public Function ZeroLenToNull(ByVal str As String) As Object

        Try
            If Len(Trim(str)) = 0 Or str = "" Or IsNull(str) Then
                Return DBNull.Value
            Else
                Return str
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals ZeroLenToNull", eErrorLevel.Low)
            Return DBNull.Value
        End Try

    End Function

#End Region

#Region "ConvBoolean"

    ''' <summary>
    ''' Nothing and DBNull are False. Numbers go through CInt, which rounds half to even, so 0.4 and
    ''' 0.5 are False while 0.6 and 1.5 are True. Other text is parsed with Boolean.TryParse, so
    ''' "true" or "FALSE" are read but "yes" gives False.
    ''' </summary>
    Public Function ConvBoolean(ByVal obj As Object) As Boolean

        If obj Is Nothing Then Return False
        If obj Is DBNull.Value Then Return False
        If TypeOf (obj) Is Boolean Then
            Return CBool(obj)
        Else
            If TypeOf (obj) Is Boolean? Then Return CBool(obj)
        End If
        If IsNumeric(obj) Then
            Return CInt(obj) <> 0
        Else
            Dim result As Boolean
            If Boolean.TryParse(obj.ToString(), result) Then Return result
        End If
        Return False

    End Function

#End Region

#Region "ConvInteger"

    ''' <summary>
    ''' Nothing, DBNull and non-numeric values give defaultIfNull. Numeric values are rounded half
    ''' to even by CInt, so 2.5 becomes 2 and 3.5 becomes 4. A value outside the Integer range
    ''' throws OverflowException, because there is no catch.
    ''' </summary>
    Public Function ConvInteger(ByVal obj As Object, Optional defaultIfNull As Integer = 0) As Integer

        If obj Is Nothing Then Return defaultIfNull
        If obj Is DBNull.Value Then Return defaultIfNull
        If IsNumeric(obj) Then
            Return CInt(obj)
        Else
            Return defaultIfNull
        End If

    End Function

#End Region

#Region "ConvLong"

    ''' <summary>
    ''' Same rules as ConvInteger with a fixed default of 0, using CLng so that the Long range
    ''' applies.
    ''' </summary>
    Public Function ConvLong(ByVal obj As Object) As Long

        If obj Is Nothing Then Return 0
        If obj Is DBNull.Value Then Return 0
        If IsNumeric(obj) Then
            Return CLng(obj)
        Else
            Return 0
        End If

    End Function

#End Region

#Region "ConvString"

    ''' <summary>
    ''' DBNull and Nothing become empty. Any value that CStr cannot convert also returns empty
    ''' instead of throwing.
    ''' </summary>
    Public Function ConvString(ByVal Obj As Object) As String

        Try
            If Obj Is DBNull.Value Then
                Return ""
            Else
                If Obj Is Nothing Then
                    Return ""
                Else
                    Return CStr(Obj)
                End If
            End If
        Catch ex As Exception
            Return ""
        End Try

    End Function

#End Region

#Region "GetDefaultValue"

    ''' <summary>
    ''' Value types give their zeroed instance (0, False, Date.MinValue). Reference types give
    ''' Nothing.
    ''' </summary>
    Public Function GetDefaultValue(ByVal t As Type) As Object

        If (t.IsValueType) Then
            Return Activator.CreateInstance(t)
        Else
            Return Nothing
        End If

    End Function

#End Region

#Region "IsNumericType"
    ''' <summary>
    ''' Tests the type's default value with IsNumeric, so Integer gives True. String and Integer?
    ''' give False, because their default is Nothing.
    ''' </summary>
    Public Function IsNumericType(ByVal t As Type) As Boolean

        Return IsNumeric(GetDefaultValue(t))

    End Function

#End Region

#Region "GetCaption"

    ''' <summary>
    ''' The database resource wins. When it is empty, the embedded project resource is tried, and
    ''' that returns Nothing for an unknown key, so callers can get Nothing back.
    ''' </summary>
    Public Function GetCaption(ByVal Lookup As String) As String

        If myResources Is Nothing Then myResources = New clsResources(0)
        Dim strResource As String
        strResource = myResources.LookupResource(Lookup)
        If strResource = "" Then
            strResource = My.Resources.ResourceManager.GetString(Lookup)
        End If
        Return strResource

    End Function

    ''' <summary>
    ''' Looks up by area and name in the database resources only, with no fallback to the embedded
    ''' resources.
    ''' </summary>
    Public Function GetCaption(ByVal resourceAreaName As String, ByVal resourceName As String) As String

        If myResources Is Nothing Then myResources = New clsResources(0)
        Return myResources.LookupResource(resourceAreaName, resourceName)

    End Function

    ''' <summary>
    ''' Builds the key from "DB_" plus the column name with its spaces removed. "Stock Code" looks
    ''' up "DB_StockCode", and if neither resource source has it, "Stock Code" itself is returned.
    ''' </summary>
    Public Function GetDBCaption(ByVal pColName As String) As String

        Dim strResource As String
        strResource = GetCaption("DB_" & Replace(pColName, " ", ""))
        If strResource = "" Then
            strResource = pColName
        End If
        Return strResource

    End Function

#End Region


#Region "FillUltraComboCmd"

    Private Sub cbo_BeforeEnterEditMode(sender As Object, e As CancelEventArgs)
        Dim cbo As Infragistics.Win.UltraWinEditors.UltraComboEditor
        cbo = sender
    End Sub

    ''' <summary>
    ''' Restores the standard window background on the combo once editing ends.
    ''' </summary>
    Private Sub cbo_AfterExitEditMode(sender As Object, e As EventArgs)
        Dim cbo As Infragistics.Win.UltraWinEditors.UltraComboEditor
        cbo = sender
        cbo.Appearance.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Clearing the selection and the text together leaves the combo blank even when its item list
    ''' is kept. The Begin/EndUpdate pair stops a repaint for each change.
    ''' </summary>
    Public Sub ClearUltraCombo(ByVal cbo As Infragistics.Win.UltraWinEditors.UltraComboEditor,
                Optional ClearList As Boolean = False)

        cbo.BeginUpdate()
        cbo.SelectedIndex = -1
        cbo.Text = ""
        If ClearList Then cbo.Items.Clear()
        cbo.EndUpdate()

    End Sub


    ''' <summary>
    ''' With a one-column table, each row's text is both the value and the display text. With two or
    ''' more columns, column 0 is the value and column 1 the display text, and further columns are
    ''' ignored. Rows whose display text is in ExcludeText are skipped. The optional first item has
    ''' the value 0. The selection goes to the row whose value equals SelID, otherwise to the first
    ''' item when one was given, otherwise to the only item when exactly one was added.
    ''' </summary>
    Public Sub FillUltraComboCmd(
                ByVal cbo As Infragistics.Win.UltraWinEditors.UltraComboEditor,
                ByVal dt As DataTable,
                Optional strFirstItem As String = "",
                Optional SelID As Object = Nothing,
                Optional ExcludeText As List(Of String) = Nothing)

        Dim col As Infragistics.Win.ValueListItem = Nothing
        Dim vlItem As Infragistics.Win.ValueListItem
        Dim intCols As Integer

        Try
            ClearUltraCombo(cbo, True) 'sets updating to false
            If dt Is Nothing Then
                Exit Sub
            End If

            cbo.BeginUpdate()

            cbo.LimitToList = True
            cbo.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend

            If strFirstItem <> "" Then
                vlItem = New Infragistics.Win.ValueListItem(0, strFirstItem)
                cbo.Items.Add(vlItem)
            End If

            ' With no exclusion list, only rows with blank or null display text are skipped.
            If ExcludeText Is Nothing Then
                'add a list with an empty string so we just revert the functionality to normal
                ExcludeText = New List(Of String)(New String() {""})
            End If


            intCols = dt.Columns.Count

            For Each dr As DataRow In dt.Rows
                If intCols = 1 Then
                    If Not ExcludeText.Contains(ConvString(dr(0))) Then
                        vlItem = New Infragistics.Win.ValueListItem(ConvString(dr(0)))
                        cbo.Items.Add(vlItem)
                    End If
                Else
                    If Not ExcludeText.Contains(ConvString(dr(1))) Then
                        vlItem = New Infragistics.Win.ValueListItem(dr(0), ConvString(dr(1)))
                        If dr(0) = SelID Then
                            col = vlItem
                        End If
                        cbo.Items.Add(vlItem)
                    End If
                End If
            Next

            cbo.EndUpdate()

            If Not (col Is Nothing) Then
                cbo.SelectedItem = col
            Else
                If strFirstItem <> "" Then
                    If cbo.Items.All.Count > 0 Then cbo.SelectedIndex = 0
                Else
                    If cbo.Items.All.Count = 1 Then cbo.SelectedIndex = 0
                End If
            End If

        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "SystemGlobals FillUltraComboCmd SqlException", eErrorLevel.Low)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals FillUltraComboCmd", eErrorLevel.Low)
        Finally
            ' Closes the update block even when an exception left it open, so the combo repaints
            ' again.
            If cbo.IsUpdating Then
                cbo.EndUpdate()
            End If
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' A Nothing command leads to a null table, so the combo is only cleared. The table is disposed
    ''' after filling because the combo items already hold their own values.
    ''' </summary>
    Public Sub FillUltraComboCmd(
                ByVal cbo As Infragistics.Win.UltraWinEditors.UltraComboEditor,
                ByVal cmd As SqlClient.SqlCommand,
                Optional strFirstItem As String = "",
                Optional SelID As Object = Nothing)

        Dim dt As DataTable = Nothing

        Try
            If cmd IsNot Nothing Then
                dt = OpenDataTable(cmd)
            End If
            FillUltraComboCmd(cbo:=cbo, dt:=dt, strFirstItem:=strFirstItem, SelID:=SelID)
        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "SystemGlobals FillUltraComboCmd SqlException", eErrorLevel.Low)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals FillUltraComboCmd", eErrorLevel.Low)
        Finally
            If dt IsNot Nothing Then dt.Dispose()
            Hourglass(False)
        End Try

    End Sub

#End Region


#Region "FillCheckedListBox"
    ''' <summary>
    ''' Column 0 must convert to an Integer ID and column 1 is the display text. With
    ''' RememberPreviousValues, the IDs checked before the refresh are checked again when they come
    ''' back. blnSelectAll then checks every item regardless. A failing row, or a Nothing table,
    ''' leaves the list holding only the rows added so far, and the error is logged. The same
    ''' control is returned.
    ''' </summary>
    Public Function FillCheckedListBox(ByVal this As CheckedListBox, ByVal dt As DataTable,
                    Optional ByVal blnSelectAll As Boolean = False, Optional RememberPreviousValues As Boolean = False) As Object

        Dim lvItem As SystemClasses.ListViewItemID
        Dim intCount As Integer
        Dim prevID As New List(Of Integer)
        Dim checklist As CheckedListBox

        Try
            checklist = this
            checklist.BeginUpdate()


            ' Must be read before Items.Clear, which drops the current checks.
            If RememberPreviousValues Then prevID = CheckedItemIDs(this)

            checklist.Items.Clear()
            'reset selected index without losing text
            checklist.SelectedIndex = -1

            For Each dr As DataRow In dt.Rows
                lvItem = New SystemClasses.ListViewItemID
                lvItem.ID = CInt(dr(0))
                lvItem.Text = CType(dr(1), String)

                If RememberPreviousValues Then
                    checklist.Items.Add(lvItem, prevID.Contains(lvItem.ID))
                Else
                    checklist.Items.Add(lvItem)

                End If

            Next

            If blnSelectAll Then
                For intCount = 0 To checklist.Items.Count - 1
                    checklist.SetItemChecked(intCount, True)
                Next
            End If

            checklist.EndUpdate()
            checklist = Nothing

        Catch ex As System.Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "SystemGlobals FillCheckedListBoxCmd SqlException", eErrorLevel.Low)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals FillCheckedListBoxCmd", eErrorLevel.Low)
        Finally
            this.EndUpdate()
            Hourglass(False)
        End Try

        Return this
    End Function

    ''' <summary>
    ''' Runs the command through OpenDataTable and fills the list from the result with the same
    ''' options.
    ''' </summary>
    Public Function FillCheckedListBoxCmd(ByVal clb As CheckedListBox, ByVal cmd As SqlClient.SqlCommand, Optional ByVal blnSelectAll As Boolean = False, Optional RememberPreviousValues As Boolean = False) As Object

        Dim dt As DataTable
        dt = OpenDataTable(cmd)
        Return FillCheckedListBox(this:=clb, dt:=dt, blnSelectAll:=blnSelectAll, RememberPreviousValues:=RememberPreviousValues)

    End Function

    ''' <summary>
    ''' Every checked item must be a ListViewItemID, as FillCheckedListBox adds them. Any other item
    ''' type makes the loop throw.
    ''' </summary>
    Public Function CheckedItemIDs(ByVal this As CheckedListBox) As List(Of Integer)
        Dim lstIDs As New List(Of Integer)
        For Each lvItem As SystemClasses.ListViewItemID In this.CheckedItems
            lstIDs.Add(lvItem.ID)
        Next
        Return lstIDs
    End Function


#End Region


    ''' <summary>
    ''' On first use, all three background colours are loaded from the database. Empty results fall
    ''' back to ForestGreen, Orange and Red. The strings are read with ColorTranslator.FromHtml, so
    ''' both "#RRGGBB" and named colours work. Unknown or other flags give Gray. An exception is
    ''' logged, and the function then returns an empty Color.
    ''' </summary>
    Public Function QAFlagColour(intQAFlagID As eQAFlag) As System.Drawing.Color

        Try
            If QAFlag1_Background = "" Then
                QAFlag1_Background = GetQAFlagBackgroundColour(eQAFlag.Green)
                If QAFlag1_Background = "" Then
                    QAFlag1_Background = "ForestGreen"
                End If
            End If
            If QAFlag2_Background = "" Then
                QAFlag2_Background = GetQAFlagBackgroundColour(eQAFlag.Amber)
                If QAFlag2_Background = "" Then QAFlag2_Background = "Orange"
            End If
            If QAFlag3_Background = "" Then
                QAFlag3_Background = GetQAFlagBackgroundColour(eQAFlag.Red)
                If QAFlag3_Background = "" Then
                    QAFlag3_Background = "Red"
                End If
            End If

            Select Case intQAFlagID
                Case eQAFlag.Green
                    Return System.Drawing.ColorTranslator.FromHtml(QAFlag1_Background)
                Case eQAFlag.Amber
                    Return System.Drawing.ColorTranslator.FromHtml(QAFlag2_Background)
                Case eQAFlag.Red
                    Return System.Drawing.ColorTranslator.FromHtml(QAFlag3_Background)
                Case Else
                    Return Color.Gray
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals QAFlagColour", eErrorLevel.Low)

        End Try

    End Function

    ''' <summary>
    ''' Returns the stored colour string for the flag, or empty when the query fails or finds
    ''' nothing. QAFlagColour then falls back to its own default.
    ''' </summary>
    Public Function GetQAFlagBackgroundColour(intQAFlagID As eQAFlag) As String
        Dim strColour As String = ""

        Try

            Dim cmd As SqlClient.SqlCommand
            cmd = New SqlClient.SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_QAFlag_GetQAFlagBackColour"}
            cmd.Parameters.AddWithValue("@QAFlagID", CInt(intQAFlagID))
            strColour = ConvString(cmd.ExecuteScalar())

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals QAFlagBackgroundColour", eErrorLevel.Low, "", True)
        End Try

        Return strColour
    End Function

    ''' <summary>
    ''' Same caching as QAFlagColour, using the foreground query. Each flag falls back to White, and
    ''' flags other than Green, Amber and Red give Gray.
    ''' </summary>
    Public Function QAFlagForeColour(intQAFlagID As eQAFlag) As System.Drawing.Color

        Try

            If QAFlag1_Foreground = "" Then
                QAFlag1_Foreground = GetQAFlagForegroundColour(eQAFlag.Green)
                If QAFlag1_Foreground = "" Then QAFlag1_Foreground = "White"
            End If
            If QAFlag2_Foreground = "" Then
                QAFlag2_Foreground = GetQAFlagForegroundColour(eQAFlag.Amber)
                If QAFlag2_Foreground = "" Then QAFlag2_Foreground = "White"
            End If
            If QAFlag3_Foreground = "" Then
                QAFlag3_Foreground = GetQAFlagForegroundColour(eQAFlag.Red)
                If QAFlag3_Foreground = "" Then QAFlag3_Foreground = "White"
            End If

            Select Case intQAFlagID
                Case eQAFlag.Green
                    Return System.Drawing.ColorTranslator.FromHtml(QAFlag1_Foreground)
                Case eQAFlag.Amber
                    Return System.Drawing.ColorTranslator.FromHtml(QAFlag2_Foreground)
                Case eQAFlag.Red
                    Return System.Drawing.ColorTranslator.FromHtml(QAFlag3_Foreground)
                Case Else
                    Return Color.Gray
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals QAFlagForeColour", eErrorLevel.Low)
        End Try

    End Function

    ''' <summary>
    ''' Foreground counterpart of GetQAFlagBackgroundColour: it gives empty on failure or a null
    ''' result.
    ''' </summary>
    Public Function GetQAFlagForegroundColour(intQAFlagID As eQAFlag) As String
        Dim strColour As String = ""

        Try
            Dim cmd As SqlClient.SqlCommand
            cmd = New SqlClient.SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_QAFlag_GetQAFlagForeColour"}
            cmd.Parameters.AddWithValue("@QAFlagID", CInt(intQAFlagID))
            strColour = ConvString(cmd.ExecuteScalar())
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals QAFlagForegroundColour", eErrorLevel.Low, "", True)
        End Try

        Return strColour
    End Function

    ''' <summary>
    ''' Tries the localized resource first for Green, Amber and Red. For other flags the text stays
    ''' empty, so the database name is tried next. If that is also empty, the "CAP_None" caption is
    ''' used. An exception is logged and whatever text was found so far is returned.
    ''' </summary>
    Public Function QAFlagText(intQAFlagID As eQAFlag) As String
        Dim strText As String = ""

        Try
            If myResources Is Nothing Then myResources = New clsResources(0)

            Select Case intQAFlagID
                Case eQAFlag.Green
                    strText = myResources.LookupResource("QA_Green")
                Case eQAFlag.Amber
                    strText = myResources.LookupResource("QA_Amber")
                Case eQAFlag.Red
                    strText = myResources.LookupResource("QA_Red")
            End Select

            If IsNull(strText) Then
                Dim cmd As SqlClient.SqlCommand
                cmd = New SqlClient.SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_QAFlag_GetQAFlag"}
                cmd.Parameters.AddWithValue("@QAFlagID", CInt(intQAFlagID))
                strText = ConvString(cmd.ExecuteScalar())
            End If

            If IsNull(strText) Then
                strText = myResources.LookupResource("CAP_None")
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals QAFlagText", eErrorLevel.Low)
        End Try

        Return strText
    End Function

    ''' <summary>
    ''' A null result or a failure gives 0, since intAction starts at 0 and NullToZero maps DBNull
    ''' to 0.
    ''' </summary>
    Public Function QAFlagDefaultAction(intQAFlagID As eQAFlag) As Integer
        Dim intAction As Integer

        Try

            Dim cmd As SqlClient.SqlCommand
            cmd = New SqlClient.SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_QAFlag_GetQAAction"}
            cmd.Parameters.AddWithValue("@QAFlagID", CInt(intQAFlagID))
            intAction = CInt(NullToZero(cmd.ExecuteScalar()))

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals QAFlagDefaultAction", eErrorLevel.Low)
        End Try

        Return intAction
    End Function

    ''' <summary>
    ''' Checks every start position, so overlapping matches count: "aaa" contains "aa" twice. A
    ''' search longer than the text skips the loop and gives 0. Nothing in either argument throws,
    ''' because Length is read without a check.
    ''' </summary>
    Public Function CountInString(ByVal pString As String, ByVal pSearch As String) As Integer

        If pString.Length = 0 Then Return 0
        If pSearch.Length = 0 Then Return 0

        Dim intCount As Integer = 0
        Dim intIndex As Integer

        For intIndex = 0 To pString.Length - pSearch.Length
            If pString.Substring(intIndex, pSearch.Length) = pSearch Then
                intCount += 1
            End If
        Next

        Return intCount

    End Function

    Public Function CustomMessageBox(strText As String, Optional strCaption As String = Nothing, Optional buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional icon As MessageBoxIcon = MessageBoxIcon.Information, Optional defButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, Optional formHeight As Integer = 0, Optional iAcceptDefaultAfterSeconds As Integer = 0) As DialogResult

        Try

            Dim strMessage As Object
            ' Removes everything from the first "<" through the last ">", markup included, so
            ' "Saved <b>ok</b> now" is shown as "Saved  now".
            If strText.Contains("<") Then
                strMessage = strText.Remove(strText.IndexOf("<"), strText.LastIndexOf(">") - strText.IndexOf("<") + 1)
            Else
                strMessage = strText
            End If

            ' The Using block disposes both the font and the form once ShowDialog returns. Any
            ' exception is logged and the function falls through to return DialogResult.None.
            Using font As New Font("Verdana", CSng(QMSSettings("FontSize"))), frmDynamicMessageBox As New frmMessageBox
            frmDynamicMessageBox.Font = font

            ' Only a Nothing caption falls back to the application name. An empty caption is kept
            ' as it is.
            frmDynamicMessageBox.Title = If(strCaption, ApplicationName)
            frmDynamicMessageBox.Message = CType(strMessage, String)
            frmDynamicMessageBox.ButtonDisplay = buttons
            frmDynamicMessageBox.IconDisplay = icon
            frmDynamicMessageBox.ButtonDefault = defButton
            frmDynamicMessageBox.StartPosition = FormStartPosition.CenterScreen
            frmDynamicMessageBox.TopMost = True

            ' Values of zero or below leave the form's own auto-accept behaviour unchanged.
            If iAcceptDefaultAfterSeconds > 0 Then
                frmDynamicMessageBox.AcceptDefaultAfterSeconds = iAcceptDefaultAfterSeconds
            End If

            If formHeight > 0 Then
                frmDynamicMessageBox.Height = formHeight
            End If

            Return frmDynamicMessageBox.ShowDialog(myForms.AppMDIForm)
            End Using

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals CustomMessageBox", eErrorLevel.Low)
        End Try

    End Function

#Region "Encryption"
    ''' <summary>
    ''' Decryption only works for text produced by EncryptText with the same encPassword.
    ''' </summary>
    Public Function DecryptText(strEncryptedText As String) As String
        Return enc.DecryptW(encPassword, strEncryptedText)
    End Function

    Public Function EncryptText(strText As String) As String
        Return enc.EncryptW(encPassword, strText)
    End Function
#End Region

    ''' <summary>
    ''' Trims, upper-cases and strips spaces, dots and commas, then keeps at most intLeftChars
    ''' characters when that is positive. "  ab. c,d " becomes "ABCD", or "ABC" with intLeftChars 3.
    ''' Tabs and other punctuation are kept.
    ''' </summary>
    Public Function FormatCheckText(strText As String, Optional intLeftChars As Integer = 0) As String

        strText = strText.Trim.ToUpper
        strText = strText.Replace(" ", "")
        strText = strText.Replace(".", "")
        strText = strText.Replace(",", "")
        If intLeftChars > 0 And strText.Length > intLeftChars Then
            strText = strText.Substring(0, intLeftChars)
        End If
        Return strText

    End Function

    Public Function GetUserDomain() As String

        If TypeOf My.User.CurrentPrincipal Is System.Security.Principal.WindowsPrincipal Then
            Return Split(My.User.Name, "\")(0)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Starts the program and blocks until it exits, then returns True whatever its exit code.
    ''' Start failures are logged and give False.
    ''' </summary>
    Public Function ExecuteCommand(pCommandLine As String) As Boolean

        Try

            Hourglass(True)

            Dim pExtProcess As New System.Diagnostics.Process
            Dim strFile As String = pCommandLine
            Dim strArgs As String = ""

            ' When the line contains a quote, it must start with the quoted file path. For "\"C:\x
            ' y\a.exe\" -p", the closing quote sits at 12 in the text after the first character,
            ' so the file is C:\x y\a.exe and the arguments are " -p".
            If strFile.Contains(Chr(34)) Then
                Dim strUnquoted As String = strFile.Substring(1)
                'the next character after end of the closing quotes is the space we should look for, 
                'start searching from 2nd character to allow for arguments with no space before quotes
                Dim intClosingQuote As Integer = strUnquoted.IndexOf(ControlChars.Quote)
                Dim strFNWithArgs As String = strUnquoted.Substring(0, intClosingQuote)
                If intClosingQuote + 2 < strFile.Length Then strArgs = strFile.Substring(intClosingQuote + 2)
                strFile = strFNWithArgs
            End If

            pExtProcess.StartInfo.FileName = strFile
            pExtProcess.StartInfo.Arguments = strArgs
            pExtProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            pExtProcess.Start()
            pExtProcess.WaitForExit()
            Return True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals ExecuteCommand", eErrorLevel.High)
            Return False
        Finally
            Hourglass(False)
        End Try

    End Function

    ''' <summary>
    ''' Loads the assembly from the application folder and looks for the first type whose short Name
    ''' matches. It invokes every public method with that name with no instance, so the method must
    ''' be Shared or belong to a module. With overloads, each is invoked in turn and objReturn keeps
    ''' the last result. An overload that does not fit params throws and ends the call.
    ''' </summary>
    Public Sub RunModuleCode(
            ByVal pAssemblyName As String,
            ByVal pModuleName As String,
            ByVal pSubName As String,
                Optional ByVal params() As Object = Nothing,
                Optional ByRef objReturn As Object = Nothing)

        Try

            Dim mainDll As String = IO.Path.Combine(My.Application.Info.DirectoryPath, pAssemblyName)

            'Find the assembly in your executable
            If File.Exists(mainDll) Then

                For Each t As Type In System.Reflection.Assembly.LoadFrom(mainDll).GetTypes()
                    If t.Name = pModuleName Then
                        Try
                            Dim mi As System.Reflection.MethodInfo
                            For Each mi In t.GetMethods()
                                If mi.Name = pSubName Then
                                    objReturn = mi.Invoke(Nothing, params)
                                End If
                            Next
                            ' Stops after the first type with a matching name, even when no method
                            ' on it matched.
                            Exit For
                            'Has to raise an TargetInvocationException instead of the MissingMethodException
                            'because the I'm invoking .Net Reflection to raise the error
                        Catch ex As System.Reflection.TargetInvocationException
                            ErrLog.WriteToErrLog(ex, "RunModuleCode TargetInvocationException", eErrorLevel.High)
                            Exit Sub
                        Catch ex As Exception
                            ErrLog.WriteToErrLog(ex, "RunModuleCode", eErrorLevel.High)
                            Exit Sub
                        End Try
                    End If
                Next
            Else
                ErrLog.WriteToErrLog(Nothing, "SystemGlobals RunModuleCode", eErrorLevel.High, mainDll & " not found!")
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "RunModuleCode", eErrorLevel.High)
        End Try

    End Sub


    ''' <summary>
    ''' The two-day hotsheet query serves only as a check: the view opens only when it returns rows.
    ''' The form is then given the same two-day window and docked inside the main MDI form.
    ''' </summary>
    Public Sub LaunchHotsheetView()
        Try


            Dim lookup As New clsHotsheetView

            Dim dt As DataTable
            dt = OpenDataTable(lookup.GetHotsheetCommand(2))

            If dt.Rows.Count > 0 Then
                Dim frm As New frmViewHotsheet
                frm.ChangeDays = 2
                frm.MdiParent = myForms.AppMDIForm
                frm.Show()
                frm.Dock = DockStyle.Fill
            End If

            dt.Dispose()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals LaunchHotsheetView", eErrorLevel.High)
        End Try
    End Sub


#Region "Daily/weekly emails"

    ''' <summary>
    ''' Returns Nothing when no rows come back, so callers can skip sending. Otherwise it builds
    ''' plain text with a singular or plural heading and one block per assessment. The expiry date,
    ''' SKU, description, supplier and comments lines appear only when the value is present. The SKU
    ''' is upper-cased, and the query must return every column named here.
    ''' </summary>
    Public Function AutomatedReport_TempSpecsSignedOff(userID As Integer, dateFrom As Date, dateTo As Date) As String

        Try

            '1) get list of signed off specs for active users from date to monday

            '2) get list of created specs for active users from date to monday
            '3) format report with list of sign-offs and created specs, if at least one sign-off
            Dim lkup As New clsDataLookup(userID)

            Dim cmd As SqlClient.SqlCommand = lkup.GetCommand("RPT_Assessment_TempSignedOffAlert")
            cmd.Parameters("@DateFrom").Value = dateFrom
            cmd.Parameters("@DateTo").Value = dateTo

            Dim dt As DataTable = OpenDataTable(cmd)


            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing

            Dim sb As New StringBuilder

            If dt.Rows.Count = 1 Then
                sb.AppendLine("The following assessment has been signed-off:")
            Else
                sb.AppendLine("The following assessments have been signed-off:")
            End If

            sb.AppendLine()

            For Each r As DataRow In dt.Rows
                ' DBNull becomes Nothing before the assignment, so a missing expiry gives an empty
                ' Date?, which IsNull then reports as null.
                Dim expDate As Date? = NullToNothing(r("ExpiryDate"))
                sb.AppendLine("Assessment    : " & ConvString(r("AssessmentName")))
                sb.AppendLine("Version       : " & ConvString(r("Version")))
                If Not IsNull(expDate) Then
                    sb.AppendLine("Expires       : " & expDate.Value.ToString("d"))
                End If
                If Not IsNull(r("StockCode")) Then
                    sb.AppendLine("SKU           : " & UCase(ConvString(r("StockCode"))))
                End If
                If Not IsNull(r("Description")) Then
                    sb.AppendLine("Description   : " & ConvString(r("Description")))
                End If
                If Not IsNull(r("Supplier")) Then
                    sb.AppendLine("Supplier      : " & ConvString(r("Supplier")))
                End If
                sb.AppendLine("Signed-off by : " & ConvString(r("SignedOffBy")))
                If Not IsNull(r("Comments")) Then
                    sb.AppendLine("Comments      : " & ConvString(r("Comments")))
                End If
                sb.AppendLine()
            Next

            Return sb.ToString

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals AutomatedReport_NewAssessment", eErrorLevel.Medium)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns Nothing when no rows come back. Each value is converted to String on the way into
    ''' AppendLine, so a null in any of the four columns raises an error and the whole report comes
    ''' back as Nothing. The Updated date uses the default Date-to-String conversion.
    ''' </summary>
    Public Function AutomatedReport_NewAssessment(userID As Integer, dateFrom As Date, dateTo As Date) As String

        Try

            '1) get list of new assessments for active users (that are allowed to receive alerts for the assessment)
            '2) format report with list of new assessments        
            Dim lkup As New clsDataLookup(userID)

            Dim cmd As SqlClient.SqlCommand = lkup.GetCommand("RPT_Assessment_NewAlert")
            cmd.Parameters("@DateFrom").Value = dateFrom
            cmd.Parameters("@DateTo").Value = dateTo

            Dim dt As DataTable = OpenDataTable(cmd)


            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing

            Dim sb As New StringBuilder
            sb.AppendLine("The following assessments have been activated:")
            sb.AppendLine()

            For Each r As DataRow In dt.Rows
                sb.Append("Assessment : ")
                sb.AppendLine(r("AssessmentName"))
                sb.Append("Version : ")
                sb.AppendLine(r("Version"))
                sb.Append("Assessment type : ")
                sb.AppendLine(r("AssessmentType"))
                sb.Append("Updated : ")
                sb.AppendLine(r("Updated"))
                sb.AppendLine()
            Next

            Return sb.ToString

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "SystemGlobals AutomatedReport_NewAssessment", eErrorLevel.Medium)
            Return Nothing
        End Try

    End Function

#End Region

    ''' <summary>
    ''' dateFrom is passed through StartOfDate and dateTo through EndOfDate before the export. The
    ''' empty ID array is passed straight to ExportToExcel.
    ''' </summary>
    Public Sub CreateExcelReport(userID As Integer, dateFrom As Date, dateTo As Date, reportFile As String, exportTypeID As Integer)

        dateFrom = StartOfDate(dateFrom)
        dateTo = EndOfDate(dateTo)

        Dim myExport As New clsExportData(userID, exportTypeID)

        myExport.ExportToExcel(reportFile, exportTypeID, New Integer() {}, dateFrom, dateTo)

    End Sub

#Region "Date and week lookups"

    ''' <summary>
    ''' A result that is not a date gives the default Date (year 1). An exception is logged and also
    ''' ends in the default Date.
    ''' </summary>
    Public Function GetWeekStart(intWeek As Integer, intYear As Integer) As Date

        Try

            Dim cmd As SqlClient.SqlCommand
            cmd = New SqlClient.SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_GetWeekStart"}
            cmd.Parameters.AddWithValue("@Week", intWeek)
            cmd.Parameters.AddWithValue("@Year", intYear)
            Dim objDate As Object
            objDate = cmd.ExecuteScalar()
            If IsDate(objDate) Then
                Return CDate(objDate)
            Else
                Return CDate(Nothing)
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals GetWeekStart", eErrorLevel.Medium)
        End Try

    End Function

    ''' <summary>
    ''' Fixes the year for weeks that cross a year boundary: a December date in week 1 is looked up
    ''' in the next year, and a January date in week 52 or later is looked up in the previous one.
    ''' Because GetWeekNo gives 1 on failure, a December date then resolves to the next year's first
    ''' week.
    ''' </summary>
    Public Function GetWeekStartDate(pDate As Date) As Date

        Try
            Dim intWeek As Integer
            Dim intYear As Integer
            intWeek = GetWeekNo(pDate)
            If intWeek = 1 And pDate.Month = 12 Then
                intYear = pDate.Year + 1
            ElseIf intWeek >= 52 And pDate.Month = 1 Then
                intYear = pDate.Year - 1
            Else
                intYear = pDate.Year
            End If
            Return GetWeekStart(intWeek, intYear)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals GetWeekStartDate", eErrorLevel.Medium)
        End Try

    End Function


    ''' <summary>
    ''' A query failure or a null result (which cannot be cast to Integer) is logged and gives week
    ''' 1.
    ''' </summary>
    Public Function GetWeekNo(pDate As Date) As Integer

        Try

            Dim cmd As SqlClient.SqlCommand
            cmd = New SqlClient.SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_GetWeekNo"}
            cmd.Parameters.AddWithValue("@Date", pDate)
            Return CType(cmd.ExecuteScalar(), Integer)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals GetWeekNo", eErrorLevel.Low)
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' Same fallback as GetWeekNo: a failure is logged and gives 1.
    ''' </summary>
    Public Function GetYearNo(pDate As Date) As Integer

        Try

            Dim cmd As SqlClient.SqlCommand
            cmd = New SqlClient.SqlCommand With {.Connection = myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "QRY_GetYearNo"}
            cmd.Parameters.AddWithValue("@Date", pDate)
            Return CType(cmd.ExecuteScalar(), Integer)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals GetYearNo", eErrorLevel.Low)
            Return 1
        End Try


    End Function

#End Region

#Region "Sync_Assessment"

    ''' <summary>
    ''' Makes no database call. It throws when myDb or its connection is Nothing.
    ''' </summary>
    Public Function IsOffline() As Boolean

        ' This is a case-sensitive substring test on the whole connection string, for example
        ' "Initial Catalog=LanvalorQC_Mobile".
        If myDb.cnn.ConnectionString.Contains("=LanvalorQC_Mobile") Then Return True

        Return False

    End Function

    ''' <summary>
    ''' True only when SYNC_ClientGuid gives a positive first ClientID and the registry does not
    ''' mark this machine as a Client type. SQL error 208 (missing table) means sync was never set
    ''' up and is not logged. Exceptions other than SqlException are not caught here.
    ''' </summary>
    Public Function SyncEnabled() As Boolean

        Dim lngClientId As Integer
        Dim sqlCmd As String
        Dim cmd As SqlClient.SqlCommand

        Try

            SyncEnabled = False

            sqlCmd = "SELECT ClientID FROM SYNC_ClientGuid"
            cmd = New SqlClient.SqlCommand(sqlCmd, myDb.cnn)

            lngClientId = CInt(NullToZero(cmd.ExecuteScalar))

            myReg = New clsRegistry
            If NullToZero(myReg.GetValue("Sync_ClientType")) = clsRegistry.eClientType.Client Then
                'Don't sync a client to the cloud if the server to sync to is local
                Exit Function
            End If

            If lngClientId > 0 Then SyncEnabled = True


        Catch ex As SqlClient.SqlException
            Select Case ex.Number
                Case 208
                    'table doesn't exist
                Case Else
                    ErrLog.WriteToErrLog(ex, "modGlobals SyncEnabled", eErrorLevel.Medium, "", True)
            End Select
            Return False
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Prepares a response for a formula. A numeric value has its commas turned into dots, so a
    ''' culture that prints 2.5 as "2,5" yields "2.5". Any other value is wrapped in double quotes,
    ''' so abc becomes "abc".
    ''' </summary>
    Public Function FormulaReplaceText(ByVal objResponse As Object) As Object

        If IsNumeric(objResponse) Then
            objResponse = objResponse.ToString.Replace(",", ".")
            Return objResponse
        Else

            Return Chr(34) & objResponse.ToString & Chr(34)
        End If

    End Function

    ''' <summary>
    ''' Shrinks the image only when the MaxAttachmentSize setting (in KB) is above zero and the
    ''' input is larger than it. Both sides are scaled by the ratio of the limit to the input size,
    ''' and the result is saved in the original format. A 500 KB limit and a 2,000,000-byte input
    ''' give a ratio of 0.256, so 4000x3000 becomes 1024x768. The output size is not checked
    ''' afterwards. False means nothing was written to output.
    ''' </summary>
    Public Function ResizeImage(input As IO.Stream, output As IO.Stream) As Boolean

        Dim bln As Boolean = False

        Try

            Dim lngFileSize As Long = input.Length

            Dim c As New clsConfig
            Dim lngMaxFileSize As Integer = CInt(NullToZero(c.GetSetting(clsConfig.eOptionID.MaxAttachmentSize)))

            If lngMaxFileSize > 0 Then
                If input.Length > lngMaxFileSize * 1024 Then
                    Dim bmpImage As New Bitmap(input)

                    ' Calculate the percentage size the image will be in comparison to it's original size
                    Dim fltPercentageRatio As Single = CSng((1024 * lngMaxFileSize) / lngFileSize)

                    ' Setup the image to be resized, this will contain the JPEG to be created
                    Dim bmpResized As New Bitmap(CInt(bmpImage.Width * fltPercentageRatio), CInt(bmpImage.Height * fltPercentageRatio))
                    ' Used to resize the original image
                    Dim imgResize As Graphics = Graphics.FromImage(bmpResized)
                    ' We need a raw format in order to create a JPEG since a JPEG is just RAW image data
                    imgResize.DrawImage(bmpImage, 0, 0, bmpResized.Width + 1, bmpResized.Height + 1)
                    ' Save the new image in its original format to the stream
                    bmpResized.Save(output, bmpImage.RawFormat)
                    bln = True
                    bmpImage.Dispose()
                    bmpResized.Dispose()
                    imgResize.Dispose()
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals ResizeImage", eErrorLevel.High)

        End Try

        Return bln

    End Function

    ''' <summary>
    ''' Same size test and scaling as the stream overload, but only for .jpg, .jpeg, .gif, .bmp and
    ''' .png (compared in lower case). The result is saved to strFileName_New as JPEG, GIF, BMP or
    ''' PNG according to the extension. False means no new file was written.
    ''' </summary>
    Public Function ResizeImage(strFileName_Original As String, strFileName_New As String) As Boolean
        Dim bln As Boolean = False

        Try

            Dim fi As New IO.FileInfo(strFileName_Original)
            Dim c As New clsConfig
            Dim lngMaxFileSize As Integer = CInt(NullToZero(c.GetSetting(clsConfig.eOptionID.MaxAttachmentSize)))

            If lngMaxFileSize > 0 Then
                If fi.Length > lngMaxFileSize * 1024 Then
                    If {".jpg", ".jpeg", ".gif", ".bmp", ".png"}.Contains(fi.Extension.ToLower) Then
                        Dim ImageFormat As System.Drawing.Imaging.ImageFormat = System.Drawing.Imaging.ImageFormat.Jpeg
                        Select Case fi.Extension.ToLower
                            Case ".gif"
                                ImageFormat = System.Drawing.Imaging.ImageFormat.Gif
                            Case ".bmp"
                                ImageFormat = System.Drawing.Imaging.ImageFormat.Bmp
                            Case ".png"
                                ImageFormat = System.Drawing.Imaging.ImageFormat.Png
                            Case Else
                        End Select

                        Using bmpImage As New Bitmap(fi.FullName)

                        ' Calculate the percentage size the image will be in comparison to it's original size
                        Dim fltPercentageRatio As Single = CSng((1024 * lngMaxFileSize) / fi.Length)

                        ' Setup the image to be resized, this will contain the JPEG to be created
                        Using bmpResized As New Bitmap(CInt(bmpImage.Width * fltPercentageRatio), CInt(bmpImage.Height * fltPercentageRatio))
                        ' Used to resize the original image
                        Using imgResize As Graphics = Graphics.FromImage(bmpResized)
                        ' We need a raw format in order to create a JPEG since a JPEG is just RAW image data
                        imgResize.DrawImage(bmpImage, 0, 0, bmpResized.Width + 1, bmpResized.Height + 1)
                        ' Save the new image to a file
                        bmpResized.Save(strFileName_New, ImageFormat)
                        bln = True
                        bmpImage.Dispose()
                        bmpResized.Dispose()
                        imgResize.Dispose()
                        End Using
                        End Using
                        End Using
                    End If

                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals ResizeImage", eErrorLevel.High)

        End Try

        Return bln
    End Function

    ''' <summary>
    ''' 1 to 26 give "A" to "Z". From 27 up, the result is a letter plus a digit: 27 gives "A1", 28
    ''' gives "B1" and 52 gives "Z1". 53 or more, and 0 or below, fail the Substring call, which is
    ''' logged and gives Nothing.
    ''' </summary>
    Public Function ConvertNumberToAlpha(intNumber As Integer) As String

        'QUICK and dirty way to create likely Excel column names
        'If we needed anything more complex libraries exist to do it.
        Try
            Const strAlphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

            If intNumber > strAlphabet.Length Then
                Dim intOffset As Integer = intNumber - strAlphabet.Length
                Return strAlphabet.Substring(intOffset - 1, 1) & CInt((intNumber - intOffset) / strAlphabet.Length).ToString
            Else
                Return strAlphabet.Substring(intNumber - 1, 1)
            End If


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals ConvertNumberToAlpha", eErrorLevel.Low)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Type 2 starts from "-nnnnn.n", and any other type starts from "#.#". One more "n" or "#" is
    ''' added for each decimal place above one in the DecimalPlaces setting, so 3 gives "-nnnnn.nnn"
    ''' or "#.###". A setting of 0 or 1, or a config error, keeps a single decimal place.
    ''' </summary>
    Public Function NumberDecimalFormat(Optional bytType As Byte = 2) As String
        Dim strDecimalFormat As String

        Select Case bytType
            Case 2
                strDecimalFormat = "-nnnnn.n"
            Case Else
                strDecimalFormat = "#.#"
        End Select


        Try
            Dim c As New clsConfig
            Dim bytDecimals As Integer = CInt(NullToZero(c.GetSetting(clsConfig.eOptionID.DecimalPlaces)))
            If bytDecimals > 1 Then
                Dim intCount As Integer
                For intCount = 2 To bytDecimals
                    Select Case bytType
                        Case 2
                            strDecimalFormat &= "n"
                        Case Else
                            strDecimalFormat &= "#"
                    End Select
                Next
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modGlobals NumberDecimalFormat", eErrorLevel.Low)
        End Try

        Return strDecimalFormat

    End Function


End Module
