Imports System.Data.SqlClient
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.clsDataLookup
Imports Lanvalor.QC.Mobile.SharedFunctions
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports System.Windows.Forms.Control
Imports Infragistics.Win

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

    'Flag to indicate whether the user is allowed to filter the list of outstanding checks - will be set from menu

    ''' <summary>
    ''' _buttonAppearance must exist before this runs. Buttons that share it all take the green,
    ''' white and bold styling.
    ''' </summary>
    Private Sub SetAppearanceAttributesForButtons()
        'Lanvalor Button styling
        _buttonAppearance.ThemedElementAlpha = Alpha.Opaque
        _buttonAppearance.BackColor = _lanvalorGreen
        _buttonAppearance.ForeColor = Color.White
        _buttonAppearance.FontData.Bold = DefaultableBoolean.True
    End Sub

    Private Sub frmAssessment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            SystemGlobals.Hourglass(True)

            ' Stays True for the whole setup so handlers fired during load can tell they are
            ' not user edits. The Finally block clears it even when setup fails.
            _isLoading = True
            SetCaptions()
            SetAppearanceAttributesForButtons()

            Dim smallFont As Font = New Font("Verdana", 8.25)
            txtQuestionGuidance.Font = smallFont
            txtMultiCheckGuidance.Font = smallFont


            ' The timer is reset so the LogEvent timings below measure this screen's load.
            If Not SystemGlobals.myPerformance Is Nothing Then SystemGlobals.myPerformance.ResetStartTime()

            ' CustomAction is read as comma-separated "Name=value" pairs, e.g.
            ' "AssessmentTypeID=4,ResponseID=120". Split always returns at least one entry, so
            ' an empty CustomAction gives one empty entry that matches neither prefix.
            Dim parms() As String = SystemGlobals.myForms.CustomAction.ToString.Split(",".ToCharArray)
            Dim rid As Integer = 0  'RootResponseID to load (if being called from menu)
            If parms.Length > 0 Then
                For parm As Integer = 0 To parms.Length - 1
                    If parms(parm).StartsWith("AssessmentTypeID=") Then
                        ' 17 is the length of "AssessmentTypeID=", so "AssessmentTypeID=4"
                        ' yields "4". The value is passed through NullToZero before it is
                        ' stored.
                        _response.AssessmentTypeID = SystemGlobals.NullToZero(parms(parm).Substring(17))
                    End If
                    If parms(parm).StartsWith("ResponseID=") Then

                        ' 11 is the length of "ResponseID=". The passed ID is mapped to its
                        ' root response. rid stays 0 when no ResponseID is given, which later
                        ' starts a new check instead of reopening one.
                        rid = GetRootResponseId(SystemGlobals.NullToZero(parms(parm).Substring(11)))
                    End If
                Next
            End If

            'If called with no/invalid assessment type set to default to GMP
            If _response.AssessmentTypeID = 0 Then _response.AssessmentTypeID = 1

            Dim menu As New clsMenu
            ' Screen permissions are loaded for the menu of this assessment type. They must be
            ' in place before ScreenAdd and ScreenEdit are read further down for the toolbar
            ' buttons and grid read-only settings.
            SystemGlobals.myUser.LoadScreenPermissions(menu.GetMenuID(_response.AssessmentTypeID))


            'Flag to indicate whether the user is allowed to filter the list of previous checks - will be set from menu
            _canFilterByAssessment = _response.CanFilterPreviousChecks
            ' The outstanding-only filter is only ever made visible here, never hidden.
            _canFilterOutstanding = _response.CanFilterOutstandingChecks
            If _canFilterOutstanding Then
                chkShowOutstandingOnly.Visible = True
            End If

            'Flag to indicate whether the user is allowed to copy the header from previous check of the same type
            'Can only be true if HEADER exists for the assessment type
            If _response.GetResponseHeaderCopyAllowed(_response.AssessmentTypeID) > 0 Then
                _response.HeaderQuestionsCopy = True
            Else
                _response.HeaderQuestionsCopy = False
            End If

            ' remove the tabs which will not be in use here
            Select Case _response.GetAssessmentFormat
                ' Each format keeps only the tabs it uses. Tabs not removed in a case stay
                ' visible, so a new tab needs handling in every case.
                Case 3  'Standard + Items format with no comment tabs
                    tbcAssessment.TabPages.Remove(tabAssessment)
                    tbcAssessment.TabPages.Remove(tabShelfLife)
                    tbcAssessment.TabPages.Remove(tabComments)
                    tbcAssessment.TabPages.Remove(tabMultiCheck)
                Case 2  'Standard format
                    tbcAssessment.TabPages.Remove(tabAssessment)
                    tbcAssessment.TabPages.Remove(tabLabelCheck)
                    tbcAssessment.TabPages.Remove(tabMultiCheck)
                    ShowCommentsTab()
                    ' ShowCommentsTab decides whether the comments tab remains. The overall
                    ' flag controls are hidden only when it does.
                    If tbcAssessment.TabPages.Contains(tabComments) Then
                        lblQAFlag_Overall.Visible = False
                        radGreen_Overall.Visible = False
                        radAmber_Overall.Visible = False
                        radRed_Overall.Visible = False
                        lblShelfLifeComments.Visible = False
                        txtShelfLifeComments.Visible = False
                    End If
                ' Formats 5, 6 and 7 keep the multi-check tab, with its count taken from the
                ' NumMultiChecks setting.
                Case 5  'Rating format
                    txtNumMultiChecks.Text = SystemGlobals.NullToZero(_config.GetSetting(clsConfig.eOptionID.NumMultiChecks))
                    tbcAssessment.TabPages.Remove(tabAssessment)
                    tbcAssessment.TabPages.Remove(tabLabelCheck)
                    tbcAssessment.TabPages.Remove(tabShelfLife)
                    ShowCommentsTab()
                Case 6, 7  'MultiCheck + Rating format
                    txtNumMultiChecks.Text = SystemGlobals.NullToZero(_config.GetSetting(clsConfig.eOptionID.NumMultiChecks))
                    tbcAssessment.TabPages.Remove(tabAssessment)
                    tbcAssessment.TabPages.Remove(tabLabelCheck)
                    tbcAssessment.TabPages.Remove(tabShelfLife)
                    ShowCommentsTab()

                ' This covers formats 0, 1, 4 and any unlisted value. They keep the assessment
                ' tab, and format 1 also loses the spec tab.
                Case Else
                    tbcAssessment.TabPages.Remove(tabLabelCheck)
                    tbcAssessment.TabPages.Remove(tabShelfLife)
                    tbcAssessment.TabPages.Remove(tabMultiCheck)
                    ShowCommentsTab()
                    If _response.GetAssessmentFormat = 1 Then    'Standard + Items format
                        tbcAssessment.TabPages.Remove(tabSpec)
                    End If
            End Select

            Dim level As Integer = SystemGlobals.myUser.UserLevel

            ' Level 0 users may override the red/amber/green flag only when the
            ' UserCanSetScoreFlag setting allows it. Any other level always may.
            If level = 0 Then
                _allowRagOverride = _config.GetBooleanSetting(clsConfig.eOptionID.UserCanSetScoreFlag)
            Else
                _allowRagOverride = True
            End If

            ' The resource text carries an {ASSESSMENTTYPE} placeholder, which is filled with
            ' the type name.
            tabHeader.Text = SystemGlobals.myResources.LookupResource("CAP_HeaderText").Replace("{ASSESSMENTTYPE}", _response.GetAssessmentTypeName)

            'Show the assessment selector at the top for these formats
            Select Case _response.GetAssessmentFormat
                ' These formats use the selector above the grid, so the lower selector, its
                ' start button and btnGetAssessments are hidden.
                Case 1, 4, 7
                    lblAssessment.Visible = True
                    cboAssessmentTop.Visible = True
                    btnStartAssessmentTop.Visible = True
                    btnGetAssessments.Visible = False
                    cboAssessment.Visible = False
                    btnStartAssessment.Visible = False
            End Select

            ''''''''''''''''''''''''''''''''''''
            'Configure Header Grid
            ''''''''''''''''''''''''''''''''''''
            WinGridSettings.FormatWinGrid(gridHeader, True, True)
            ' Adding and saving follow the permissions loaded for this type's menu.
            tbtnNew.Enabled = SystemGlobals.myUser.ScreenAdd
            tbtnSave.Enabled = SystemGlobals.myUser.ScreenEdit
            tbtnSave.Enabled = SystemGlobals.myUser.ScreenEdit
            'If the user's userlevel/permissions are READ ONLY then make this grid read only
            If Not SystemGlobals.myUser.ScreenEdit Then
                gridHeader.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
            End If

            btnAssessmentGuidance.Height = btnGetAssessments.Height
            btnAssessmentProcedure.Height = btnGetAssessments.Height
            splAssessment.Panel1Collapsed = True
            ' CInt throws if FontSize is missing or not numeric. The Catch below then skips
            ' the rest of setup, including loading or starting a check.
            splAssessment.SplitterWidth = CInt(SystemGlobals.QMSSettings("FontSize"))

            ''''''''''''''''''''''''''''''''''''
            'Configure Assessment Grid
            ''''''''''''''''''''''''''''''''''''
            WinGridSettings.FormatWinGrid(gridAssessment, True, True)
            'If the user's userlevel/permissions are READ ONLY then make this grid read only
            If Not SystemGlobals.myUser.ScreenEdit Then
                gridAssessment.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
            End If

            'Set RAG selectors for sub-items
            radQA_CheckedChanged(radQAGreen, e)
            radQAGreen.Text = SystemGlobals.QAFlagText(SystemGlobals.eQAFlag.Green)
            radQA_CheckedChanged(radQAAmber, e)
            radQAAmber.Text = SystemGlobals.QAFlagText(SystemGlobals.eQAFlag.Amber)
            radQA_CheckedChanged(radQARed, e)
            radQARed.Text = SystemGlobals.QAFlagText(SystemGlobals.eQAFlag.Red)


            lblComments.Height = txtQAScore.Height
            lblQAScore.Height = txtQAScore.Height
            ' Set score/quality flag overall
            Select Case _config.GetIntegerSetting(clsConfig.eOptionID.ScoringApproach, 0)
                'Hide Score but keep RAG for the overall assessment when score is calculated or when the score is just blanked and RAG rolled up manually
                Case clsConfig.eRatingOption.CalculatedBlank, clsConfig.eRatingOption.SelectBlank
                    lblQAScore.Visible = False
                    txtQAScore.Visible = False

                Case clsConfig.eRatingOption.SelectScore
                    ' The score box is read-only for level 0 users and editable for every
                    ' other level.
                    txtQAScore.ReadOnly = SystemGlobals.myUser.UserLevel = 0

                Case Else
                    'Display overall score and RAG

            End Select

            btnNext.Height = radQAGreen.Height

            ''''''''''''''''''''''''''''''''''''
            'Configure Label Level Check Grid
            ''''''''''''''''''''''''''''''''''''
            WinGridSettings.FormatWinGrid(gridLabelCheck, True, True)
            'If the user's userlevel/permissions are READ ONLY then make this grid read only
            If Not SystemGlobals.myUser.ScreenEdit Then
                gridLabelCheck.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
            End If

            ''''''''''''''''''''''''''''''''''''
            'Configure Shelf Life Level Check Grid
            ''''''''''''''''''''''''''''''''''''

            WinGridSettings.FormatWinGrid(gridShelfLife, True, True)
            'If the user's userlevel/permissions are READ ONLY then make this grid read only
            If Not SystemGlobals.myUser.ScreenEdit Then
                gridShelfLife.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
            End If


            ' set RAG selectors for sub-items
            radQA_CheckedChanged(radShelfLifeGreen, e)
            radShelfLifeGreen.Text = SystemGlobals.QAFlagText(SystemGlobals.eQAFlag.Green)
            radQA_CheckedChanged(radShelfLifeAmber, e)
            radShelfLifeAmber.Text = SystemGlobals.QAFlagText(SystemGlobals.eQAFlag.Amber)
            radQA_CheckedChanged(radShelfLifeRed, e)
            radShelfLifeRed.Text = SystemGlobals.QAFlagText(SystemGlobals.eQAFlag.Red)


            lblShelfLifeComments.Height = txtQAScore.Height


            ''''''''''''''''''''''''''''''''''''
            'Configure MultiCheck
            ''''''''''''''''''''''''''''''''''''

            WinGridSettings.FormatWinGrid(gridMultiCheck, True, True)
            'If the user's userlevel/permissions are READ ONLY then make this grid read only
            If Not SystemGlobals.myUser.ScreenEdit Then
                gridMultiCheck.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
            End If

            Dim sync As New clsSyncConfig
            ' Without sync the mode is forced to None, whatever the sync configuration holds.
            _specStorageMode = CInt(SystemGlobals.NullToZero(sync.GetConfigSetting("Sync_SpecStorage")))
            If Not SystemGlobals.SyncEnabled() Then _specStorageMode = SystemGlobals.eSpecStorageMode.None
            _specLocation = SystemGlobals.ConvString(sync.GetConfigSetting("Sync_SpecLocation"))
            ' Spec files fall back to the temp folder when the configured path does not exist,
            ' including when it is empty.
            If Not My.Computer.FileSystem.DirectoryExists(_specLocation) Then _specLocation = My.Computer.FileSystem.SpecialDirectories.Temp


            ''''''''''''''''''''''''''''''''''''
            'Bottom Grid containing the overall QA Flag, Score and comments
            ''''''''''''''''''''''''''''''''''''
            WinGridSettings.FormatWinGrid(gridFooter, True, True)
            'If the user's userlevel/permissions are READ ONLY then make this grid read only
            If Not SystemGlobals.myUser.ScreenEdit Then
                gridFooter.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
            End If

            ' set RAG selectors for sub-items
            radQA_CheckedChanged(radGreen_Overall, e)
            radGreen_Overall.Text = SystemGlobals.QAFlagText(SystemGlobals.eQAFlag.Green)
            radQA_CheckedChanged(radAmber_Overall, e)
            radAmber_Overall.Text = SystemGlobals.QAFlagText(SystemGlobals.eQAFlag.Amber)
            radQA_CheckedChanged(radRed_Overall, e)
            radRed_Overall.Text = SystemGlobals.QAFlagText(SystemGlobals.eQAFlag.Red)

            ' Set score/quality flag overall
            Select Case _config.GetIntegerSetting(clsConfig.eOptionID.ScoringApproach, 0)
                'Hide Score but keep RAG for the overall assessment when score is calculated or when the score is just blanked and RAG rolled up manually
                Case clsConfig.eRatingOption.CalculatedBlank, clsConfig.eRatingOption.SelectBlank
                    lblScore_Overall.Visible = False
                    txtScore_Overall.Visible = False

                Case clsConfig.eRatingOption.SelectScore
                    txtScore_Overall.ReadOnly = SystemGlobals.myUser.UserLevel = 0

                Case Else
                    'Display overall score and RAG
            End Select

            'Show ACTION if assessment is of format STD_Item
            If _response.ShowAssessmentAction Then
                cboAction.Visible = True
                lblAction.Visible = True
                SystemGlobals.FillUltraComboCmd(cboAction, ResultOfCommandDT(_lookup.GetQAActionCommand(0)), "", Nothing, Nothing)
            End If


            ''''''''''''''''''''
            'LookupGrid control
            ''''''''''''''''''''

            WinGridSettings.FormatWinGrid(gridPrevious, False, False)

            ' set size of controls from this point methods
            lblDateFrom.Height = dtpDateFrom.Height
            lblDateTo.Height = dtpDateTo.Height
            btnFillPreviousGrid.Height = dtpDateTo.Height

            lblDateFrom.Width = btnFillPreviousGrid.Width
            dtpDateFrom.Width = btnFillPreviousGrid.Width
            lblDateTo.Width = btnFillPreviousGrid.Width
            dtpDateTo.Width = btnFillPreviousGrid.Width

            ' set date range values
            dtpDateFrom.Value = Date.Today.AddDays(-2)
            dtpDateTo.Value = Date.Today


            'Set up Spell Check
            If SystemGlobals.QMSSettings("SpellCheckEnabled") = True Then
                mySpellChecker = New clsSpellChecker(spellChecker)
                AddHandler txtComments.MouseDown, AddressOf mySpellChecker.TextBox_MouseDown_SpellCheck
                AddHandler txtLabelCheckComments.MouseDown, AddressOf mySpellChecker.TextBox_MouseDown_SpellCheck
                AddHandler txtShelfLifeComments.MouseDown, AddressOf mySpellChecker.TextBox_MouseDown_SpellCheck
                AddHandler txtComments_Overall.MouseDown, AddressOf mySpellChecker.TextBox_MouseDown_SpellCheck

                tbtnSpellCheck.Visible = True
            Else
                spellChecker.Mode = Infragistics.Win.UltraWinSpellChecker.SpellCheckingMode.Disabled
                tbtnSpellCheck.Visible = False
            End If
            If Not SystemGlobals.myPerformance Is Nothing Then SystemGlobals.myPerformance.LogEvent("ASSESSMENT: Screen formatted", False)

            ' get the guidance
            _guidance = _lookup.GetGuidanceDataTable(clsDataLookup.eGuidanceSource.Assessment, 0)
            ' The format is cached here for later use. Everything above asks _response for it
            ' directly.
            _assessmentFormat = _response.GetAssessmentFormat
            If Not SystemGlobals.myPerformance Is Nothing Then SystemGlobals.myPerformance.LogEvent("ASSESSMENT: Guidance loaded", _guidance.Rows.Count, DataFunctions.GetDataTableSize(_guidance), False)

            'If a RootResponseID was passed in as a parameter then load the check immediately
            If rid > 0 Then
                _response.ResponseID = rid
                BindAssessment()
                If Not SystemGlobals.myPerformance Is Nothing Then SystemGlobals.myPerformance.LogEvent("ASSESSMENT: Check ID " & rid & " loaded", True)
            Else
                'Start a new assessment
                NewAssessment(True)
                If Not SystemGlobals.myPerformance Is Nothing Then SystemGlobals.myPerformance.LogEvent("ASSESSMENT: Screen loaded", True)
            End If

            ' The prompt text is set after the check is bound or started and is shown in upper
            ' case.
            cboAssessment.NullText = SystemGlobals.myResources.LookupResource("CAP_SelectanAssessment").ToUpper

        Catch ex As Exception
            ' Errors are only logged, so the screen stays open in whatever state setup
            ' reached.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment Load", eErrorLevel.Error, "", False, 0)
        Finally
            ' Always restores the cursor, whether setup finished or failed.
            SystemGlobals.Hourglass(False)
            _isLoading = False
        End Try
    End Sub


    Private Sub tbtnClose_Click(sender As Object, e As EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

End Class
