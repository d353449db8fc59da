' Provides a user control that lets the user build up to two tiers of report filters, each pairing
' a "filter by" category combo with a "filter for" list of values, and passes the result to a
' clsReportFilter. On Load it creates the report object and fills tier 1's category list from a
' cached table. Picking a category fills that tier's value list from a per-category cache and
' refills later tiers so no category is chosen twice. The tier checkboxes decide which tiers
' count: selections are read back capped at MaxSelectableItems and feed FilterText,
' ReportFilterContent and Apply, while assigning ReportFilterContent restores a saved selection
' into the combos.
Imports System.Reflection
Imports System.Collections.Generic
Imports System.Text
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors

''' <summary>
''' Control encapsulating behavior for ReportFilter combination bound to Report Filter Item
''' and Report Filter children entity tables.
''' Allows user selection for filtering Reporting results comprised of Report Name,
''' Filter Name and Report Item children IDs/Names.
''' </summary>
Partial Public Class ctlReportFilter

    Public Enum TextAlignment
        Left
        Right
    End Enum

#Region "Public Properties & Enumerations"

    ''' <summary>
    ''' Created only in the Load handler, so it is Nothing before the control has loaded;
    ''' ReportFilterType, Apply and both fill methods depend on it.
    ''' </summary>
    Private _report As clsReportFilter
    ''' <summary>
    ''' Holds the filter type before _report exists; after Load the type lives on _report, and this
    ''' field is only the baseline the setter compares against.
    ''' </summary>
    Private _filterReportType As ReportFilterType
    ''' <summary>
    ''' Main attribute - scope of what is being filtered, the single source of
    ''' semantic glue to connect a user interface to the Reports that it is designed to filter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ReportFilterType() As ReportFilterType
        Get
            ' Before Load there is no report object, so the value set at design time or by code is
            ' returned from the field instead.
            If _report Is Nothing Then
                Return _filterReportType
            Else
                Return _report.ReportFilterType
            End If
        End Get
        Set(ByVal value As ReportFilterType)
            ' Reacts only to a real change. It drops the cached filter-by table and, once loaded,
            ' refills tier 1, keeping its selection if it is still listed.
            If _filterReportType <> value Then
                _filterReportType = value
                ' Clearing the cached filter-by table forces FillFilterByComboForTier to query
                ' again with the new type rather than reuse rows loaded under the old one.
                _fullDatatableForFilterBy = Nothing
                If Not _report Is Nothing Then
                    _report.ReportFilterType = value
                    ' Passing True keeps tier 1's current category selected when it is still in
                    ' the refilled list; otherwise that method falls back to the first item.
                    FillFilterByComboForTier(1, True)
                End If
            End If
        End Set
    End Property

    Private _reportFilterSpec As clsReportFilterSpec
    ''' <summary>
    ''' State specifications object - main attributes - number of Tiers (or Filters), Max Allowable Available Selections
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ReportFilterSpec() As clsReportFilterSpec
        Get

            'to avoid early initialization of dependent values
            If Me.DesignMode Then Return Nothing

            ' A spec held by assigned content takes precedence, so the content and this control
            ' always report the same spec once content exists.
            If Not _reportFilterContent Is Nothing Then
                Return _reportFilterContent.FilterSpec
            End If

            If _reportFilterSpec Is Nothing Then
                ' Built lazily from the current tier count and filter type, so a spec read before
                ' one is assigned still reflects the control's own settings.
                _reportFilterSpec = New clsReportFilterSpec With {.MaxNumberOfTiers = Me.NumberOfTiers, .ReturnFilterType = Me.ReportFilterType}
            End If
            Return _reportFilterSpec
        End Get
        Set(ByVal value As clsReportFilterSpec)
            If Not DesignMode Then
                _reportFilterSpec = value
                If Not _reportFilterContent Is Nothing Then _reportFilterContent.FilterSpec = value
                If Not value Is Nothing Then
                    ' Assigning through the properties rather than the fields re-runs their
                    ' setters, so tier 1 is refilled and the second tier's controls are shown or
                    ' hidden to match the spec.
                    Me.ReportFilterType = value.ReturnFilterType
                    Me.NumberOfTiers = value.MaxNumberOfTiers
                End If
            End If


        End Set
    End Property

    ''' <summary>
    ''' Filled in Load from SystemGlobals.myUser when a user is present and otherwise left at 0; the
    ''' value is passed to the clsReportFilter constructor.
    ''' </summary>
    Private _UserID As Integer
    ''' <summary>
    ''' For scoping user access or otherwise tracking for non-anonymous
    ''' users, rather than visitors
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property UserID() As Integer
        Get
            Return _UserID
        End Get
        Set(ByVal value As Integer)
            _UserID = value
        End Set
    End Property

    ''' <summary>
    ''' Must be less than the length of returned filter items.
    ''' Beyond this length user will be prompted to restrict with more specificity. - currently
    ''' set quite arbitrarily at the maximum length of the filter returned data items. Could be
    ''' used as a "complex filter criteria criterion matching - search mode"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly _config As New clsConfig
    ''' <summary>
    ''' Nothing until first read; the config lookup then runs once and its outcome is cached for the
    ''' control's lifetime.
    ''' </summary>
    Private _maxSelectableItems As Integer? = Nothing
    Protected ReadOnly Property MaxSelectableItems() As Integer
        Get
            If Me.DesignMode Then Return 50
            If Not _maxSelectableItems.HasValue Then
                Dim configCandidate As Object = _config.GetSetting(clsConfig.eOptionID.ReportFilterMaxSelectableItems)
                ' A setting that is not an Integer, or is 0, counts as missing and falls back to
                ' 50; for example a stored 30 gives a cap of 30, while a missing setting gives 50.
                If TypeOf (configCandidate) Is Integer AndAlso Not configCandidate.Equals(0) Then
                    _maxSelectableItems = CInt(configCandidate)
                Else
                    _maxSelectableItems = 50
                End If
            End If
            Return _maxSelectableItems.GetValueOrDefault(50)
        End Get
    End Property

    ''' <summary>
    ''' Same lazy pattern as _maxSelectableItems, but this cap limits how many rows the tier 1 value
    ''' list shows, not how many can be checked.
    ''' </summary>
    Private _maxVisibleItemsInCheckList As Integer? = Nothing
    Protected ReadOnly Property MaxVisibleItemsInCheckList() As Integer
        Get
            If Me.DesignMode Then Return 100
            If Not _maxVisibleItemsInCheckList.HasValue Then
                Dim configCandidate As Object = _config.GetSetting(clsConfig.eOptionID.ReportFilterMaxItemsInCheckList)
                ' Non-Integer or zero settings fall back to 100 visible rows.
                If TypeOf (configCandidate) Is Integer AndAlso Not configCandidate.Equals(0) Then
                    _maxVisibleItemsInCheckList = CInt(configCandidate)
                Else
                    _maxVisibleItemsInCheckList = 100
                End If
            End If
            Return _maxVisibleItemsInCheckList.GetValueOrDefault(100)
        End Get
    End Property

    Private _numberOfTiers As Integer = 2
    Public Property NumberOfTiers() As Integer
        Get
            Return _numberOfTiers
        End Get
        Set(ByVal value As Integer)
            ' Only the second tier's controls exist, so any value of 2 or more shows them and 1 or
            ' less hides them; the tier-1 controls are never touched here.
            uxFilterTierTwo.Visible = (value >= 2)
            lblFilterBy2.Visible = (value >= 2)
            lblFilterFor2.Visible = (value >= 2)
            uxFilterBy2.Visible = (value >= 2)
            uxFilterFor2.Visible = (value >= 2)
            _numberOfTiers = value
        End Set
    End Property

    Private _checkBoxStyle As Infragistics.Win.CheckStyle = Infragistics.Win.CheckStyle.CheckBox
    Public Property CheckBoxStyle() As Infragistics.Win.CheckStyle
        Get
            Return _checkBoxStyle
        End Get
        Set(ByVal value As Infragistics.Win.CheckStyle)
            ' Applied only to the tier 1 value list; the selection readers pick between checked
            ' items and the single selected item from each list's own CheckBoxStyle.
            uxFilterFor.CheckedListSettings.CheckBoxStyle = value
            _checkBoxStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Set by FillFilterForComboForTier and read by SetupUIState to decide whether the search box
    ''' is enabled.
    ''' </summary>
    Private _shouldShowSearch As Boolean = False

    ''' <summary>
    ''' True only if Filter Specification has at least one tier and that tier has at least one Item specified.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsFilterSpecified() As Boolean
        Get
            If Me.DesignMode Then Return False
            For i As Integer = 1 To NumberOfTiers
                ' Counts text selections as well as identifiers, so a tier whose checked items all
                ' have string values still counts as specified.
                If IdentifersForSelectedItemsInTier(i).Count > 0 Or TextForSelectedItemsInTier(i).Count > 0 Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Total number of selected identifiers over all tiers.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TotalNumberOfFiltersSpecified() As Integer
        Get
            If Me.DesignMode Then Return 0
            Dim total As Integer = 0
            For i As Integer = 1 To NumberOfTiers
                ' Only integer identifiers are summed; a tier selected purely by string values
                ' adds nothing to this total.
                total += IdentifersForSelectedItemsInTier(i).Count
            Next
            Return total
        End Get
    End Property

    Private ReadOnly Property UIFilterCheckBoxFromTier() As Dictionary(Of Integer, CheckBox)
        Get
            ' A new dictionary is built on every access, and only keys 1 and 2 exist, so any tier
            ' number outside that range throws KeyNotFoundException in every caller that indexes
            ' it.
            Return New Dictionary(Of Integer, CheckBox) From {{1, Me.uxFilterTierOne}, {2, Me.uxFilterTierTwo}}
        End Get
    End Property

    Private ReadOnly Property UIFilterByComboFromTier() As Dictionary(Of Integer, Infragistics.Win.UltraWinEditors.UltraComboEditor)
        Get
            Return New Dictionary(Of Integer, Infragistics.Win.UltraWinEditors.UltraComboEditor) From {{1, Me.uxFilterBy}, {2, Me.uxFilterBy2}}
        End Get
    End Property

    Private ReadOnly Property UIFilterForControlFromTier() As Dictionary(Of Integer, Infragistics.Win.UltraWinEditors.UltraComboEditor)
        Get
            ' Maps a tier to its "filter for" value list, whose items supply the identifiers and
            ' texts read back by the selection methods.
            Return New Dictionary(Of Integer, Infragistics.Win.UltraWinEditors.UltraComboEditor) From {{1, Me.uxFilterFor}, {2, Me.uxFilterFor2}}
        End Get
    End Property

    Private Property _reportFilterContent As clsReportFilterContent
    Public Property ReportFilterContent() As clsReportFilterContent
        Get
            If Me.DesignMode Then Return Nothing
            ' The returned object is the stored instance refilled on each read, so a reference a
            ' caller kept from an earlier read changes with later reads.
            If (Me._reportFilterContent Is Nothing) Then Me._reportFilterContent = New clsReportFilterContent
            If Not Me._reportFilterSpec Is Nothing Then Me._reportFilterContent.FilterSpec = Me._reportFilterSpec

            'clone filter items - expensive but isolated
            Me._reportFilterContent.Items.Clear()
            ' Loops over the spec's tier count rather than NumberOfTiers, so the two must agree or
            ' the tier lookups throw for a missing key.
            For Tier As Integer = 1 To Me._reportFilterContent.FilterSpec.MaxNumberOfTiers
                Dim currentFilterId As Integer = ReportFilterForTier(Tier)
                Dim ids As List(Of Integer) = IdentifersForSelectedItemsInTier(Tier)
                Dim texts As List(Of String) = TextForSelectedItemsInTier(Tier)
                ' Tiers with nothing selected are left out, so Items can hold fewer entries than
                ' there are tiers.
                If ids.Count > 0 Or texts.Count > 0 Then
                    Me._reportFilterContent.Items.Add(New clsReportFilterDetail With {.ReportFilterId = CType(currentFilterId, eReportFilterID), .IDs = ids, .Texts = texts})
                End If
            Next

            'clone filter text as well
            Me._reportFilterContent.FilterText = Me.FilterText
            Return Me._reportFilterContent
        End Get
        Set(ByVal value As clsReportFilterContent)
            If Not Me.DesignMode Then
                Me._reportFilterContent = value
                If Me._reportFilterContent Is Nothing Then
                    ' Assigning Nothing unchecks tier 1, which switches off the whole filter and
                    ' raises the tier checkbox handler to refresh the UI.
                    Me.IsAssigned = False
                    Return
                End If

                Dim MaxNumberOfTiers As Integer = Me._reportFilterContent.FilterSpec.MaxNumberOfTiers
                For tier As Integer = 1 To MaxNumberOfTiers
                    Dim tierContent As clsReportFilterDetail = Me._reportFilterContent.Detail(tier)
                    ' A filter id of 0 marks an unused tier, so its checkbox is cleared and its
                    ' combos are left as they are.
                    If CType(tierContent.ReportFilterId, Integer) = 0 Then
                        Me.UIFilterCheckBoxFromTier(tier).Checked = False
                    Else
                        Me.UIFilterCheckBoxFromTier(tier).Checked = True
                        Dim cbo As UltraComboEditor = Me.UIFilterByComboFromTier(tier)
                        ' The category is selected before the values because that selection raises
                        ' SelectionChanged, which refills this tier's value list; matching values
                        ' against the old list would find nothing.
                        Me.SetValue(cbo, tierContent.ReportFilterId)
                        Dim cboFor As UltraComboEditor = Me.UIFilterForControlFromTier(tier)
                        If tier = 1 And MaxNumberOfTiers = 2 Then
                            'to maintain behavior of cbo "search text"
                            'force original filter behavior for 2-tiers from multiple selections to "OR" relation
                            If tierContent.IDs.Count > 0 Then
                                ' SetValues only checks matching items and never unchecks others,
                                ' so values already checked in the refilled list stay checked.
                                Me.SetValues(cboFor, From x In tierContent.IDs Select CType(x, Object))
                            Else
                                Me.SetValues(cboFor, From x In tierContent.Texts Select CType(x, Object))
                            End If
                        Else
                            If tierContent.IDs.Count > 0 Then
                                ' Outside the two-tier first tier, only the first saved identifier
                                ' or text is restored as the single selected item.
                                Me.SetValue(cboFor, tierContent.IDs.FirstOrDefault)
                            Else
                                Me.SetValue(cboFor, tierContent.Texts.FirstOrDefault)
                            End If
                        End If
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Selects the first item whose data value matches; when none matches the selection is left
    ''' unchanged, and the combo itself is always returned.
    ''' </summary>
    Private Function SetValue(ByVal cbo As Infragistics.Win.UltraWinEditors.UltraComboEditor, ByVal value As Object) As Object
        For Each itm As Infragistics.Win.ValueListItem In cbo.Items
            If ValuesMatch(itm.DataValue, value) Then
                cbo.SelectedItem = itm
                Return cbo
            End If
        Next
        Return cbo
    End Function

    Private Function ValuesMatch(ByVal a As Object, ByVal b As Object) As Boolean
        Try
            ' Uses Visual Basic late-bound equality, so values of different types may be converted
            ' before they are compared; a conversion that fails counts as no match instead of
            ' throwing.
            Return a = b
        Catch ex As InvalidCastException
            Return False
        End Try
    End Function

    Private Function SetValues(ByVal cbo As Infragistics.Win.UltraWinEditors.UltraComboEditor, ByVal values As IEnumerable(Of Object)) As Object
        ' Contains compares with Equals, so unlike ValuesMatch an Integer 5 and a String "5" do
        ' not match here.
        Dim valueLkp As List(Of Object) = values.ToList
        For Each itm As Infragistics.Win.ValueListItem In cbo.Items
            If valueLkp.Contains(itm.DataValue) Then
                itm.CheckState = CheckState.Checked
            End If
        Next
        Return cbo
    End Function


    ''' <summary>
    ''' Can user toggle between Expansion/Contraction
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _isUserExpandable As Boolean = True
    Public Property IsUserExpandable() As Boolean
        Get
            Return _isUserExpandable
        End Get
        Set(ByVal value As Boolean)
            ' Enabling shows whichever toggle label undoes the current state: contract when
            ' expanded, expand when contracted.
            If (value) Then
                If IsExpanded Then
                    lblContract.Visible = True
                Else
                    lblExpand.Visible = True
                End If
            Else
                lblExpand.Visible = False
                lblContract.Visible = False
            End If
            If Not value And (IsExpanded) Then
                lblContract.Visible = False
            End If
            _isUserExpandable = value
        End Set
    End Property

    ''' <summary>
    ''' Current expansion state as opposed to desired state
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsExpanded() As Boolean
        Get
            ' Contract gives rows 1 and up a fixed height of 0 and Expand makes every row
            ' AutoSize, so row 1's size type alone tells the two states apart.
            Return tlpCombos.RowStyles(1).SizeType = SizeType.AutoSize
        End Get
        Set(ByVal value As Boolean)
            ' Requests are ignored while the user may not toggle, so code cannot expand or
            ' contract a non-expandable control through this property.
            If _isUserExpandable Then
                If value Then
                    Expand()
                Else
                    Contract()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the specified column size type and width parameters
    ''' </summary>
    ''' <param name="column"></param>
    ''' <param name="sizeType"></param>
    ''' <param name="width"></param>
    ''' <remarks></remarks>
    Public Sub SetColumnSizeTypeAndWidth(ByVal column As Integer, ByVal sizeType As SizeType, ByVal width As Single)
        If Not DesignMode Then
            ' The column index is not checked, so it must be an existing column of tlpCombos.
            tlpCombos.ColumnStyles(column).SizeType = sizeType
            tlpCombos.ColumnStyles(column).Width = width
        End If
    End Sub

    ''' <summary>
    ''' Width of left column in pixels
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LeftColumnWidth() As Single
        Get
            ' Returns -1 to signal AutoSize; for example an Absolute column of 120 returns 120.
            If tlpCombos.ColumnStyles(0).SizeType = SizeType.AutoSize Then Return -1 Else Return tlpCombos.ColumnStyles(0).Width
        End Get
        Set(ByVal value As Single)
            If Not DesignMode Then
                ' Any negative value switches the column to AutoSize, mirroring the getter's -1;
                ' for example 150 gives a fixed 150-pixel column.
                If value < 0 Then
                    tlpCombos.ColumnStyles(0).SizeType = SizeType.AutoSize
                Else
                    tlpCombos.ColumnStyles(0).SizeType = SizeType.Absolute
                    tlpCombos.ColumnStyles(0).Width = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Width of center column in pixels
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CenterColumnWidth() As Single
        Get
            ' Same convention as LeftColumnWidth, applied to column 1.
            If tlpCombos.ColumnStyles(1).SizeType = SizeType.AutoSize Then Return -1 Else Return tlpCombos.ColumnStyles(1).Width
        End Get
        Set(ByVal value As Single)
            If Not DesignMode Then
                If value < 0 Then
                    tlpCombos.ColumnStyles(1).SizeType = SizeType.AutoSize
                Else
                    tlpCombos.ColumnStyles(1).SizeType = SizeType.Absolute
                    tlpCombos.ColumnStyles(1).Width = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' TextAlignment of left column text: labels, checkbox
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LeftColumnAlign() As System.Windows.Forms.AnchorStyles
        Get
            ' Reads the anchor of the control in the top-left cell, taken as representative of the
            ' whole column.
            Return tlpCombos.GetControlFromPosition(0, 0).Anchor
        End Get
        Set(ByVal value As System.Windows.Forms.AnchorStyles)
            ' Expects a control in column 0 of every row of tlpCombos.
            For i As Integer = 0 To tlpCombos.RowCount - 1
                tlpCombos.GetControlFromPosition(0, i).Anchor = value
            Next
        End Set
    End Property

    ''' <summary>
    ''' For Clear, No Data and results, checked==show
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsAssigned() As Boolean
        Get
            ' Tier 1's checkbox is the master switch: while it is unchecked every tier reads as
            ' empty, and SetupUIState disables the tier 2 controls.
            Return Me.UIFilterCheckBoxFromTier(1).Checked
        End Get
        Set(ByVal value As Boolean)
            ' Changing the value raises the tier CheckedChanged handler, which expands the layout,
            ' caps checked items and refreshes the UI.
            Me.UIFilterCheckBoxFromTier(1).Checked = value
        End Set
    End Property

#End Region

#Region "Read-only Identifiers & Text data"
    ''' <summary>
    ''' Checks checkboxes, then value lists, then category combos, and returns 0 for a control that
    ''' belongs to no tier.
    ''' </summary>
    Protected Function TierFromControl(ctl As Control) As Integer
        For Each kvp As KeyValuePair(Of Integer, CheckBox) In Me.UIFilterCheckBoxFromTier
            If kvp.Value Is ctl Then Return (kvp.Key)
        Next
        For Each kvp As KeyValuePair(Of Integer, UltraComboEditor) In Me.UIFilterForControlFromTier
            If kvp.Value Is ctl Then Return (kvp.Key)
        Next
        For Each kvp As KeyValuePair(Of Integer, UltraComboEditor) In Me.UIFilterByComboFromTier
            If kvp.Value Is ctl Then Return (kvp.Key)
        Next
        Return (0)
    End Function

    ''' <summary>
    ''' Selected identifiers for the combo control for the tier
    ''' </summary>
    ''' <param name="tier"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IdentifersForSelectedItemsInTier(ByVal tier As Integer) As List(Of Integer)
        Dim selectedIds As List(Of Integer) = New List(Of Integer)
        ' An unchecked tier yields an empty list whatever is selected in its combos.
        If Me.UIFilterCheckBoxFromTier(tier).Checked Then
            Dim cbo As UltraComboEditor = Me.UIFilterForControlFromTier(tier)
            If cbo.CheckedListSettings.CheckBoxStyle = CheckStyle.CheckBox Then
                ' Only checked items with Integer data values are kept, so string-valued items are
                ' left out of this list.
                selectedIds.AddRange((From itm In cbo.Items.Cast(Of Object)
                                              Where (itm.CheckState = CheckState.Checked And TypeOf (itm.DataValue) Is Integer)
                                              Select CType(itm.DataValue, Integer)))
            Else
                If Not cbo.SelectedItem Is Nothing AndAlso TypeOf cbo.SelectedItem.DataValue Is Integer Then selectedIds.Add(CType(cbo.SelectedItem.DataValue, Integer))
            End If
            ' Keeps the first items in list order; for example 60 checked items with a cap of 50
            ' return the first 50.
            If selectedIds.Count > MaxSelectableItems Then selectedIds = selectedIds.Take(MaxSelectableItems).ToList()
        End If
        Return selectedIds
    End Function

    ''' <summary>
    ''' Selection Text for the combo control for the tier
    ''' </summary>
    ''' <param name="tier"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TextForSelectedItemsInTier(ByVal tier As Integer) As List(Of String)
        Dim selectedTexts As List(Of String) = New List(Of String)
        If Me.UIFilterCheckBoxFromTier(tier).Checked Then
            Dim cbo As UltraComboEditor = Me.UIFilterForControlFromTier(tier)
            If cbo.CheckedListSettings.CheckBoxStyle = CheckStyle.CheckBox Then
                For Each itm As Infragistics.Win.ValueListItem In cbo.Items
                    If itm.CheckState = CheckState.Checked Then
                        ' String data values are used as they are; any other value contributes its
                        ' display text, so an integer item appears in both this list and the
                        ' identifier list.
                        If TypeOf (itm.DataValue) Is String Then
                            selectedTexts.Add(CType(itm.DataValue, String))
                        Else
                            selectedTexts.Add(itm.DisplayText)
                        End If
                    End If
                Next
            Else
                If Not cbo.SelectedItem Is Nothing Then
                    If TypeOf cbo.SelectedItem.DataValue Is String Then
                        selectedTexts.Add(CType(cbo.SelectedItem.DataValue, String))
                    Else
                        selectedTexts.Add(cbo.SelectedItem.DisplayText)
                    End If
                End If
            End If
            ' Same cap as the identifier list, so the two stay aligned when every item is
            ' integer-valued.
            If selectedTexts.Count > MaxSelectableItems Then selectedTexts = selectedTexts.Take(MaxSelectableItems).ToList()
        End If
        Return selectedTexts
    End Function

    Public ReadOnly Property FilterText() As String
        Get
            If Me.DesignMode Then Return "No filter selected"
            Dim sb As StringBuilder = New StringBuilder
            ' Only tier 1 drives the description; tier 2 is appended only after tier 1 has
            ' produced text.
            If Me.uxFilterTierOne.Checked AndAlso Not Me.uxFilterBy.SelectedItem Is Nothing Then
                Dim totalItems As Integer = Me.TextForSelectedItemsInTier(1).Count
                If totalItems > 0 Then
                    If totalItems = 1 Then
                        sb.Append(Me.TextForSelectedItemsInTier(1).FirstOrDefault)
                    Else
                        ' With several items the text becomes a count plus the category's display
                        ' text and a plural suffix; for example three items under a category shown
                        ' as "Site" give "3 Sites".
                        sb.Append(totalItems)
                        sb.Append(" ")
                        sb.Append(Me.uxFilterBy.SelectedItem.DisplayText)
                        ' This filter-by value alone takes "es" as its plural suffix; every other
                        ' value takes "s".
                        If Me.uxFilterBy.Value = 19 Then 'ugly consequence of locale-neutral label ids for filterby combo
                            sb.Append("es")
                        Else
                            sb.Append("s")
                        End If
                    End If
                    ' Tier 2 adds only its first selected text, joined with " / ", and requires
                    ' selections in both tier 2 combos.
                    If Me.uxFilterTierTwo.Checked AndAlso Not Me.uxFilterBy2.SelectedItem Is Nothing _
                      AndAlso Not Me.uxFilterFor2.SelectedItem Is Nothing Then
                        sb.Append(" / ")
                        sb.Append(Me.TextForSelectedItemsInTier(2).FirstOrDefault)
                    End If
                End If
            End If
            If sb.Length = 0 Then
                ' An empty builder, from an unchecked tier 1 or no selection, yields the localized
                ' no-filter caption.
                Return SystemGlobals.myResources.LookupResource("CAP_Nofilterapplied")
            Else
                Return sb.ToString
            End If
        End Get
    End Property

    Public ReadOnly Property ShortFilterText() As String
        Get
            If Me.DesignMode Then Return "No filters selected"
            Dim filterCount As Integer = Me.TotalNumberOfFiltersSpecified
            ' Only a single identifier returns the full description; any other count gives a count
            ' phrase, such as "3 filters applied" for 3.
            If filterCount = 1 Then Return Me.FilterText
            Return String.Format("{0} filters applied", filterCount)
        End Get
    End Property

    Public Function ReportFilterForTier(ByVal tier As Integer) As Integer
        Try
            ' Returns the selected category's id; no selection or a data value that cannot be
            ' converted to Integer both give 0.
            If Not Me.UIFilterByComboFromTier(tier).SelectedItem Is Nothing Then
                Return CType(Me.UIFilterByComboFromTier(tier).SelectedItem.DataValue, Integer)
            End If
        Catch ex As Exception
            Return 0
        End Try
        Return 0
    End Function


#End Region

#Region " Main Public functional property: Apply "
    ''' <summary>
    ''' Sets the parameters of the Report, enabling/disabling specialized access based on filter types
    ''' </summary>
    ''' <param name="dateFrom"></param>
    ''' <param name="dateTo"></param>
    ''' <param name="assessmentTypes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Apply(ByVal dateFrom As Date, ByVal dateTo As Date, ByVal assessmentTypes As IEnumerable(Of Integer)) As Boolean
        Try

            'Determine Access parameters of underlying Report - 
            'depends on both the main filter type and the specifics of the sub-type filter content
            If IsFilterSpecified Then
                ' Both tiers are always passed; an unused tier 2 contributes a category of 0 and
                ' empty lists from the readers.
                Return _report.ApplyFilter(dateFrom, dateTo, assessmentTypes.ToList, _
                    ReportFilterForTier(1), IdentifersForSelectedItemsInTier(1), TextForSelectedItemsInTier(1), _
                    ReportFilterForTier(2), IdentifersForSelectedItemsInTier(2), TextForSelectedItemsInTier(2), _
                    Nothing, ReportFilterType.Unspecified, Nothing, False)
            ElseIf assessmentTypes.Count > 0 Then
                'no filter items, only the assessment types
                Return _report.ApplyFilter(dateFrom, dateTo, assessmentTypes.ToList, _
                     Nothing, (New Integer() {0}).ToList, (New String() {""}).ToList, _
                     Nothing, Nothing, Nothing, Nothing, ReportFilterType.Unspecified, Nothing, False)
            Else
                'reset base access returned data
                Return _report.ApplyFilter(Now, Now, (New Integer() {0}).ToList, _
                    0, (New Integer() {0}).ToList, (New String() {""}).ToList, _
                    Nothing, Nothing, Nothing, Nothing, ReportFilterType.Unspecified, Nothing, False)
            End If
        Catch ex As Exception
            ' Any failure, including a call made before Load has created _report, is logged and
            ' reported as False instead of being thrown.
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodInfo.GetCurrentMethod.Name, eErrorLevel.Medium, "", False, 0)
            Return False
        End Try
    End Function

#End Region

#Region "Protected Methods"

    Private _isAlreadyLoaded As Boolean = False
    Private Sub ctlReportFilter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load can fire more than once, for example when the control is re-parented; the flag
        ' keeps the report object and lists from being rebuilt.
        If Not _isAlreadyLoaded Then
            Try
                lblContract.Visible = Me.IsUserExpandable
                ' In the designer nothing past the label state runs, so no report object or
                ' database access is set up.
                If Me.DesignMode Then Exit Sub
                If Not SystemGlobals.myUser Is Nothing Then
                    Me.UserID = SystemGlobals.myUser.UserID
                End If

                ' The report must exist before FillFilterByComboForTier, which builds its query
                ' command from it.
                _report = New clsReportFilter(Me.UserID, Me.ReportFilterType)
                ' Created before tier 1 gets a selection, because selecting index 0 raises
                ' SelectionChanged, and that handler reads and fills this cache.
                _fullDatatablesForContent = New Dictionary(Of Integer, DataTable)

                'fill initial combo selection list for filter names which must be
                'restricted to a condition which has to hit the database
                'every time. Hitting the database once to populate
                'a list is ok but every time the user adjusts the selection
                'every refresh of the list to get just what s/he wants may be a major
                'performance hindrance. The lookup table lists are small though so
                're-caching those should be ok.
                FillFilterByComboForTier(1)

                'select initial item to set up UI
                If UIFilterByComboFromTier(1).Items.Count > 0 Then
                    UIFilterByComboFromTier(1).SelectedIndex = 0
                End If

                ' The control always starts contracted when the user can expand it.
                If Me.IsExpanded And Me.IsUserExpandable Then Contract()
                SetupUIState()

                ' Runs after SetupUIState, so the description label shows the no-filter caption
                ' until the next state update rewrites it.
                SetCaptions()
                _isAlreadyLoaded = True

            Catch ex As Exception
                ' Resetting the flag lets a later Load retry the whole setup after a failure.
                _isAlreadyLoaded = False
                SystemGlobals.ErrLog.WriteToErrLog(ex, "ctlReportFilter Load", eErrorLevel.Medium, "", False, 0)
            End Try
        End If

    End Sub

    Private Sub SetCaptions()
        lblFilterBy.Text = SystemGlobals.myResources.LookupResource("CAP_FilterBy")
        lblFilterBy2.Text = SystemGlobals.myResources.LookupResource("CAP_FilterBy")
        lblSearch.Text = SystemGlobals.myResources.LookupResource("CAP_Search")
        lblFilterFor.Text = SystemGlobals.myResources.LookupResource("CAP_FilterFor")
        lblFilterFor2.Text = SystemGlobals.myResources.LookupResource("CAP_FilterFor")
        uxFilterTierOne.Text = SystemGlobals.myResources.LookupResource("CAP_FilterData")
        uxFilterTierTwo.Text = SystemGlobals.myResources.LookupResource("CAP_Filter_2nd")
        lblFilterDescription.Text = SystemGlobals.myResources.LookupResource("CAP_Nofilterapplied")
    End Sub

    ''' <summary>
    ''' Enforces MaxSelectableItems on checkbox lists by keeping the first checked items in list
    ''' order and unchecking the rest.
    ''' </summary>
    Private Sub OnlyCheckAllowedRowsForForCombos()
        For Tier As Integer = 1 To NumberOfTiers
            Dim cbo As UltraComboEditor = Me.UIFilterForControlFromTier(Tier)
            If cbo.CheckedListSettings.CheckBoxStyle = CheckStyle.CheckBox Then
                Dim totalCheck As Integer = 0
                Dim checkedBefore As Integer = cbo.CheckedItems.Count
                'using for to benefit from ValueListItem data reference as well
                For Each itm As ValueListItem In cbo.Items
                    If itm.CheckState = CheckState.Checked Then
                        ' For example with a cap of 50 and 55 checked items, items 51 to 55 in
                        ' list order are unchecked.
                        If totalCheck >= MaxSelectableItems Then
                            itm.CheckState = CheckState.Unchecked
                        Else
                            totalCheck += 1
                        End If
                    End If
                Next
                If checkedBefore > MaxSelectableItems Then
                    ' The warning is set only when the cap was exceeded and is never cleared here,
                    ' so it stays after the user drops back under the cap.
                    Me.uxMaxCheckWarning.Text = "You can only check " & MaxSelectableItems & " items"
                End If

            End If
        Next
    End Sub

    Private _fullDatatableForFilterBy As DataTable
    Private Sub FillFilterByComboForTier(ByVal tier As Integer, Optional ByVal rememberMySelection As Boolean = False)
        Dim dt As DataTable
        If _fullDatatableForFilterBy Is Nothing Then
            ' The query always uses the Unspecified type and the table is cached until
            ' ReportFilterType changes, so refills of any tier reuse one result set.
            dt = DataFunctions.OpenDataTable(_report.GetFilterByCommand(ReportFilterType.Unspecified, False))
            _fullDatatableForFilterBy = dt
        Else
            dt = _fullDatatableForFilterBy
        End If

        Dim cbo As UltraComboEditor = Me.UIFilterByComboFromTier(tier)

        Dim selectedValue As Object = Nothing
        ' The selection is captured before FillUltraComboCmd replaces the items, which would
        ' otherwise lose it.
        If rememberMySelection And (Not (cbo.SelectedItem Is Nothing)) Then
            selectedValue = cbo.SelectedItem.DataValue
        End If

        SystemGlobals.FillUltraComboCmd(cbo, dt, "", Nothing, Nothing)

        If Not selectedValue Is Nothing Then
            SetToValueIfItemExists(cbo, selectedValue)
            ' When the remembered category is no longer listed, the first item is selected so the
            ' tier still has a category.
            If cbo.SelectedItem Is Nothing And cbo.Items.Count > 0 Then
                cbo.SelectedIndex = 0
            End If
        End If

        'Remove previous filters
        For i As Integer = 1 To tier - 1
            If Not Me.UIFilterByComboFromTier(i).SelectedItem Is Nothing Then
                Dim itm As Infragistics.Win.ValueListItem = GetItemByValue(cbo, Me.UIFilterByComboFromTier(i).SelectedItem.DataValue)
                cbo.Items.Remove(itm)
            End If
        Next
        ' Later tiers lose their category because their lists depend on what this tier excludes.
        For i As Integer = tier + 1 To NumberOfTiers
            Me.UIFilterByComboFromTier(i).SelectedIndex = -1
        Next
    End Sub

    Private _fullDatatablesForContent As Dictionary(Of Integer, DataTable)
    ''' <summary>
    ''' Fills a tier's value list for its selected category; each category's lookup table is queried
    ''' once and then served from _fullDatatablesForContent.
    ''' </summary>
    Private Sub FillFilterForComboForTier(ByVal tier As Integer)
        Dim uiFilterByCombo As UltraComboEditor = Me.UIFilterByComboFromTier(tier)
        Dim uiFilterForControl As UltraComboEditor = Me.UIFilterForControlFromTier(tier)
        ' With no category selected the value list is emptied and no query is made.
        If uiFilterByCombo.SelectedItem Is Nothing Then
            uiFilterForControl.Items.Clear()
            Return
        End If
        Dim dt As DataTable
        Dim filterId As Object = uiFilterByCombo.SelectedItem.DataValue
        If Me._fullDatatablesForContent.ContainsKey(CInt(filterId)) Then
            dt = Me._fullDatatablesForContent(CInt(filterId))
        Else
            dt = DataFunctions.OpenDataTable(_report.GetFilterLookupCommand(CInt(uiFilterByCombo.SelectedItem.DataValue)))
            Me._fullDatatablesForContent.Add(CInt(filterId), dt)
        End If

        ' Searching and the visible-row limit apply to tier 1 only; tier 2 always gets the full
        ' cached table.
        If (tier = 1) Then
            If (String.IsNullOrEmpty(Me.uxSearchFilterItems.Text)) Then Me.uxResultCount.Text = String.Empty
            If _shouldShowSearch And Not String.IsNullOrEmpty(Me.uxSearchFilterItems.Text) Then
                ' The cached table is kept and the filtered result is a new table, so clearing the
                ' search restores the full list without querying again.
                dt = LocalizationFunctions.SearchFor(dt, Me.uxSearchFilterItems.Text, Nothing, Nothing, True, LocalizationFunctions.SearchMatch.AllWordsMatch, Nothing)
                Dim matchCount As Integer = dt.Rows.Count
                ' The count is taken before the visible limit is applied; for example 1 match
                ' shows "(1 match)" and 3 show "(3 matches)".
                Me.uxResultCount.Text = "(" & matchCount & " match" & IIf(matchCount <> 1, "es", "") & ")"
                If matchCount = 0 Then
                    Me.uxResultCount.ForeColor = Color.Red
                Else
                    Me.uxResultCount.ForeColor = SystemColors.ActiveCaption
                End If
                dt = LocalizationFunctions.TakeCopy(dt, Me.MaxVisibleItemsInCheckList, 0, False)
                If dt.Rows.Count = 0 Then
                    ' this is how we get Empty string - the default list entry, "------"
                    uiFilterForControl.Items.Clear()
                End If
                ' Once a search has run, the box stays enabled even when the search yields few
                ' rows, so the user can change or clear the text.
                Me._shouldShowSearch = True
            Else


                dt = LocalizationFunctions.TakeCopy(dt, Me.MaxVisibleItemsInCheckList, 0, False)
                ' Show search feature only if there are more rows than can be selected
                Me._shouldShowSearch = (dt.Rows.Count > Me.MaxSelectableItems)
            End If
        End If
        SystemGlobals.FillUltraComboCmd(uiFilterForControl, dt, "", Nothing, Nothing)
    End Sub

    Private Sub ValidateAllFilterCheckBoxes()
        ' Starts at tier 2 because tier 1 has no earlier tier to depend on.
        For Weight As Integer = 2 To NumberOfTiers
            ValidateFilterCheckBox(Me.UIFilterCheckBoxFromTier(Weight))
        Next
    End Sub

    Private Sub ValidateFilterCheckBox(ByVal chk As CheckBox)
        ' Unchecking the box below raises CheckedChanged, which reaches this method again through
        ' SetupUIState; the static flag stops that nested call from running.
        Static blnReverting As Boolean = False
        If blnReverting Then Exit Sub
        Try
            blnReverting = True
            Me.uxPreviousCheckIncompleteWarning.Text = ""
            If chk.Checked Then
                Dim tier As Integer = TierFromControl(chk)
                If (tier > 1) Then
                    ' A tier may be checked only when the tier before it has at least one
                    ' identifier or text selected; otherwise its box is unchecked and a warning is
                    ' shown.
                    If (Me.IdentifersForSelectedItemsInTier(tier - 1).Count = 0 And Me.TextForSelectedItemsInTier(tier - 1).Count = 0) Then
                        Me.uxPreviousCheckIncompleteWarning.Text = SystemGlobals.myResources.LookupResource("CAP_MustSelectPreviousFilter")
                        chk.Checked = False
                        Exit Sub
                    End If
                End If
            End If
        Finally
            ' The Finally resets the flag on every path, including the early Exit Sub after
            ' reverting the box.
            blnReverting = False
        End Try

    End Sub
    Private Sub SetupUIState()

        'before enforcing visibility states - 
        ValidateAllFilterCheckBoxes()

        Dim tier01Enabled As Boolean = Me.uxFilterTierOne.Checked
        ' Tier 2 is active only when both boxes are checked, so unchecking tier 1 also disables
        ' tier 2's combos.
        Dim TierAllEnabled As Boolean = tier01Enabled AndAlso Me.uxFilterTierTwo.Checked

        Me.uxFilterBy.Enabled = tier01Enabled
        Me.uxFilterFor.Enabled = tier01Enabled

        Me.uxFilterTierTwo.Enabled = tier01Enabled
        ' The search box needs both a list large enough to search and an active tier 1.
        Me.uxSearchFilterItems.Enabled = _shouldShowSearch And tier01Enabled
        Me.uxFilterBy2.Enabled = TierAllEnabled
        Me.uxFilterFor2.Enabled = TierAllEnabled

        'Formats filter description for current controls state
        Me.lblFilterDescription.Text = Me.FilterText
        SetMultipleControlDisplayText()
    End Sub

    Private Sub uxFilterBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxFilterBy.SelectionChanged, uxFilterBy2.SelectionChanged
        Dim uiCbo As UltraComboEditor = DirectCast(sender, UltraComboEditor)
        Dim Tier As Integer = TierFromControl(uiCbo)
        ' The tier's value list is refilled for the new category and its selection cleared, since
        ' old values belong to the previous category.
        FillFilterForComboForTier(Tier)
        Me.UIFilterForControlFromTier(Tier).SelectedIndex = -1

        'Handle Changing (Even Clearing!) available values from source when selection changed
        For i As Integer = Tier + 1 To NumberOfTiers
            Dim CurrentSelectedValue As Object = Nothing
            If Not Me.UIFilterByComboFromTier(i).SelectedItem Is Nothing Then
                CurrentSelectedValue = Me.UIFilterByComboFromTier(i).SelectedItem.DataValue
            End If
            ' Later tiers are refilled so the category just picked here is removed from their
            ' lists.
            FillFilterByComboForTier(i, False)
            Me.SetToValueIfItemExists(Me.UIFilterByComboFromTier(i), CurrentSelectedValue)
            ' If the later tier's earlier category is gone, its selection and value list are
            ' cleared so no stale values stay selected.
            If Me.UIFilterByComboFromTier(i).SelectedItem Is Nothing OrElse CurrentSelectedValue <> Me.UIFilterByComboFromTier(i).SelectedItem.DataValue Then

                Me.UIFilterByComboFromTier(i).SelectedIndex = -1 'for signaling change in subsequent edits
                Me.UIFilterForControlFromTier(i).Items.Clear()
                Me.UIFilterForControlFromTier(i).SelectedIndex = -1
            End If
        Next

        SetupUIState()
    End Sub

    Private Sub uxSearchFilterItems_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxSearchFilterItems.TextChanged
        ' Only tier 1 has a search box, so only its value list is refilled as the text changes.
        FillFilterForComboForTier(1)
        SetupUIState()
    End Sub

    Private Sub uxFilterTier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxFilterTierOne.CheckedChanged, uxFilterTierTwo.CheckedChanged
        ' Checking or unchecking a tier expands the layout so the affected controls are visible.
        Expand()
        ' Runs before SetupUIState so the description and display text are built from capped
        ' selections.
        OnlyCheckAllowedRowsForForCombos()
        SetupUIState()
    End Sub

    Public Sub SetToValueIfItemExists(ByVal cbo As UltraComboEditor, ByVal value As Object)
        If Not value Is Nothing Then
            For Each itm As ValueListItem In cbo.Items
                ' Requires the same runtime type as well as equal values, so an Integer 5 does not
                ' select an item holding a Long 5; without a match the selection is left as it
                ' was.
                If itm.DataValue.GetType Is value.GetType AndAlso itm.DataValue = value Then
                    cbo.SelectedItem = itm
                    Exit For
                End If
            Next
        End If
    End Sub

    Public Function GetItemByValue(ByVal cbo As UltraComboEditor, ByVal value As Object) As ValueListItem
        ' Uses the same type-and-value match as SetToValueIfItemExists and returns Nothing when no
        ' item matches.
        If value Is Nothing Then Return Nothing
        For Each itm As ValueListItem In cbo.Items
            If itm.DataValue.GetType Is value.GetType AndAlso itm.DataValue = value Then
                Return itm
            End If
        Next
        Return Nothing
    End Function

    Private Sub lblExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblExpand.Click
        Me.Expand()
    End Sub

    Private Sub lblContract_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblContract.Click
        Me.Contract()
    End Sub



    Private Sub Contract()
        Me.lblContract.Visible = False
        ' Starts at row 1 so row 0 keeps its height and the first row stays visible while the
        ' others collapse to 0.
        For i As Integer = 1 To tlpCombos.RowStyles.Count - 1
            With tlpCombos.RowStyles(i)
                .SizeType = SizeType.Absolute
                .Height = 0
            End With
        Next
        If Me.IsUserExpandable Then lblExpand.Visible = True
    End Sub

    Private Sub Expand()
        Me.lblExpand.Visible = False
        ' Every row, row 0 included, is set to AutoSize, which is the state IsExpanded tests for.
        For Each rowStyle As RowStyle In tlpCombos.RowStyles
            rowStyle.SizeType = SizeType.AutoSize
        Next
        If Me.IsUserExpandable Then lblContract.Visible = True
    End Sub

    Private Sub uxFilterFor_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxFilterFor.SelectionChanged, uxFilterFor2.SelectionChanged
        ' Only the description is refreshed here; enabling and the capping of checked items run
        ' from the other handlers.
        Me.lblFilterDescription.Text = Me.FilterText
    End Sub

    ''' <summary>
    ''' Selects all items in the combo control for the tier
    ''' </summary>
    ''' <param name="tier"></param>
    ''' <remarks></remarks>
    Public Sub SelectAllForTier(ByVal tier As Integer)
        Dim cbo As UltraComboEditor = Me.UIFilterForControlFromTier(tier)
        If cbo.CheckedListSettings.CheckBoxStyle = CheckStyle.CheckBox Then
            For Each itm As ValueListItem In cbo.Items
                ' Every item is checked first, then the cap below unchecks the overflow; for
                ' example with 80 items and a cap of 50, the first 50 stay checked.
                If itm.CheckState <> CheckState.Checked Then itm.CheckState = CheckState.Checked
            Next
        End If
        ' Caps every tier, not just the one passed in.
        Me.OnlyCheckAllowedRowsForForCombos()
        SetupUIState()
    End Sub

    ''' <summary>
    ''' Unselects all items in the combo control for the tier
    ''' </summary>
    ''' <param name="tier"></param>
    ''' <remarks></remarks>
    Public Sub UnSelectAllForTier(ByVal tier As Integer)
        Dim cbo As UltraComboEditor = Me.UIFilterForControlFromTier(tier)
        If cbo.CheckedListSettings.CheckBoxStyle = CheckStyle.CheckBox Then
            For Each itm As ValueListItem In cbo.Items
                If itm.CheckState = CheckState.Checked Then itm.CheckState = CheckState.Unchecked
            Next
        End If
        ' With everything unchecked the cap changes nothing; the call keeps the same refresh path
        ' as SelectAllForTier.
        Me.OnlyCheckAllowedRowsForForCombos()
        SetupUIState()
    End Sub

    ''' <summary>
    ''' Shows the single checked item as the selection of each multiple-choice combo, otherwise clears the selection.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetMultipleControlDisplayText()
        For tier As Integer = 1 To Me.NumberOfTiers
            SetMultipleControlDisplayText(tier)
        Next
    End Sub

    Private Sub SetMultipleControlDisplayText(ByVal tier As Integer)
        Dim cbo As UltraComboEditor = Me.UIFilterForControlFromTier(tier)
        If cbo.CheckedListSettings.CheckBoxStyle = CheckStyle.CheckBox Then
            ' A single checked item becomes the selected item so its text shows in the editor;
            ' with none or several checked the selection is cleared.
            If cbo.CheckedItems.Count = 1 Then
                cbo.SelectedItem = DirectCast(cbo.CheckedItems(0), ValueListItem)
            Else
                If cbo.SelectedIndex <> -1 Then cbo.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub tlpCombos_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlpCombos.Resize
        ' Keeping the control's height equal to the layout's lets contracting or expanding the
        ' rows resize the whole control.
        Me.Height = Me.tlpCombos.Height
    End Sub

#End Region

    Public Sub Clear()
        ' Unchecking tier 1 makes every tier read as empty; values checked in the lists stay
        ' checked but are ignored until tier 1 is checked again.
        Me.IsAssigned = False
    End Sub
End Class
