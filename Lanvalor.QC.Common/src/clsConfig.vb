' Reads and writes numbered configuration options held in the database, keeping each value read in
' a per-instance cache so that repeated reads skip the database. The typed getters funnel through
' GetSetting and GetDBSetting: GetDBSetting checks the cache and, on a miss, runs the
' QRY_Config_GetSetting stored procedure and caches its value. GetSetting turns null values and
' errors into the Integer 0, which the string and list getters treat as "no value". UpdateSetting
' writes through SAVE_Config and then overwrites the cached entry. The connection, executor and
' error log come either from SystemGlobals or from objects passed to the constructor, chosen by
' _useGlobals.
Option Explicit On
Imports Lanvalor.QC.Common.datalayer
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports RentaRio.Lanvalor.QC.Infrastructure

Public Class clsConfig

	' hard-coded list of configuration settings
	Public Enum eOptionID
		''' <summary>
		''' Each member's numeric value is the OptionID sent to the stored procedures, and it also
		''' picks the matching "_N" member of eOptionType. Ids 104 and 164 have no member here.
		''' </summary>
		ReportLogoLocation = 1
		AlertSupplierImmediate = 2
		AlertSupplierDaily = 3
		PreviousAssessmentCommand = 4
		ResponseReportCommand = 5
		ResponseActionCommand = 6
		UserScorecardMode = 7
		ResponseReportShowCA = 8
		ResponseReportShowGuidance = 9
		MaxAttachmentSize = 10
		ValidAttachments = 11
		LicenseCompany = 12
		ResponseDetailCommand = 13
		UserScorecardTargetChecks = 14
		HideQAScore = 15
		MaxCheckTime = 16
		UserOverrideRAG = 17
		SupplierProfileDays = 18
		MobileStartupAction = 19
		MobileArchiveDays = 20
		ResponseAlertPendingCommand = 21
		QCSummaryReportCommand = 22
		UseQuantityStandard = 23
		EnableMultiLingual = 24
		EnableSampleSets = 25
		AlertFooterText = 26
		MobileUTCOffset = 27
		ServerUTCOffset = 28
		SupplierEmailSource = 29
		AssessmentCopyGuidance = 30
		MobileAssessmentCommand = 31
		AlertMonitorEmail = 32
		QuestionResponseReportCommand = 33
		MobileQuantityValidation = 34
		EnableReportByPeriod = 35
		SupressBlankResponses = 36
		DefaultReportTime = 37
		QCActionReportCommand = 38
		ValidateUserName = 39
		AdminUserNamePrefix = 40
		DisableUserDays = 41
		DeleteUserDays = 42
		PasswordValidationMode = 43
		EnforcePasswordPolicy = 44
		DecimalPlaces = 45
		PasswordValidDays = 46
		LoginDisclaimerText = 47
		RecentPasswords = 48
		OfficeArchiveDays = 49
		NumberOfRecentPasswords = 50
		GracePeriodDays = 51
		EnableRepeatCheckProcess = 52
		MobileResponseAlert = 53
		UserScorecardTargetAmber = 54
		OverallSummaryStockCodeRed = 55
		OverallSummarySubCommand = 56
		ResponseAQCReportCommand = 57
		ResponseAQCMatchingReportCommand = 58
		CAAlertPendingCommand = 59
		CustomerFilterMode = 60
		PasswordEncryption = 61
		ReportFilterMaxSelectableItems = 62
		ReportFilterMaxItemsInCheckList = 63
		StockCodeGroupLevel = 64
		BaseURL = 65
		CultureCode = 66
		ReissueTokenExpiryTime = 67
		DiskSpaceAlert = 68
		UserNotifyFunction = 69
		SupplierNotifyFunction = 70
		MobileReceivedTolerance = 71
		MobileRejectedTolerance = 72
		MaxNotificationAttachmentSize = 73
		ReportQAFlag = 74
		StockCodeFilterMode = 75
		ReportPreviousDays = 76
		UserTokenExpiryTime = 77
		UseReportWarehouse = 78
		QASDashboardCommand = 79
		QASDashboardSupplierCommand = 80
		QASQuestionAdminCommand = 81
		QASSignOffCommand = 82
		MultiCheckDefault = 83
		SupplierApprovalVisibleColumns = 84
		SupplierApprovalRequiredColumns = 85
		SupplierApprovalMobileAction = 86
		FilterSuppliersByStockCode = 87
		QASSignOffRejectAlertCommand = 88
		WebReportSleepsBeforeSend = 89
		MaximumDataWareHouseChecksAllowed = 90
		MaximumDirectReportChecksAllowed = 91
		EnableWebPerformanceMonitor = 92
		AllowNotificationOptOut = 93
		MaximumUploadCount = 94
		MaximumDownloadCount = 95
		SpecLocation = 96
		AccountManagerEmail = 97
		AlertCopyrightFooterIsHidden = 98
		SessionTimeout = 99

		LoginPageMessage = 100

		DownloadConsignmentDays = 101

		DownloadSpecAttachments = 102

		PreviousBadCheckDuration = 103

		LogiXmlUrl = 105

		LogiXMLDatabaseId = 106

		LogiXMLClientAddressSecurityLevel = 107

		QASStockCodeComboCommand = 108

		ShowQuestionLevelOnReports = 109

		LogiXMLIntakeTypes = 110

		LogiXMLColours = 111

		UseFilestreamForQAS = 112

		UserPermissionStockcodeHierarchyCommand = 113

		IncludeStockCodeInQASName = 114

		QASExpireSuppliers = 115

		AllowPreviousDUDate = 116

		EnableWebChecks = 117

		POSummaryReport = 118

		AdvancedFindFilter = 119

		WaitForAQCApproval = 120

		DisplayQuestionGuidanceFirst = 121

		QASDashboardCustomerCommand = 122

		WebChecksHideOverallScore = 123

		DisableOverallScoreOverride = 124

		EnableIntercom = 125

		WebChecksURL = 126

		WebIntegrationServiceURL = 127

		SyncServiceURL = 128

		HideActionQCCheckReport = 129

		AutoCalculateQuantityAcceptedForAssessmentTypes = 130

		MobilePurchaseOrderArchiveDays = 131

		StockCodeSubGroupFiltering = 132

		IntegrationCSVFileHasQuoteMarkEnclosure = 133

		ExtraAQCMatchCriteria = 134

		UserScorecardTargetHotSheet = 135

		LogiXMLServerName = 136

		PasswordHashingWorkFactor = 137

		DisableInsecureSyncInterface = 138

		ResponseCompanyBase = 139

		FilterCheckAlertsOlderThanDefault = 140

		DisableAuditTrailForSupplierUsers = 141

		HideUserDetailsOnQCCheckReport = 142

		SetAssessmentStatusOnExpiredTemporaryAssessments = 143

		BatchCheckAssessmentTypeId = 144

		BatchCheckCommand = 145

		BatchCheckResponseHeaderCommand = 146

		TableauUserLimit = 147

		ResponseSummaryMaxAttachments = 148

		ResponseSummaryAttachmentsInAlerts = 149

		HideUserSummariesFromReports = 150

		GLQCSingleInstanceUrl = 151

		UseLanvalorStorageSolution = 152

		EnforceEULAAcceptance = 153

		TemperatureUnit = 154

		TableauUserType = 155

		InsightsFeatureSwitch = 156

		BarcodeFormat = 157

		EmailAddressOfItHelpdesk = 158

		HideCompletedPOItems = 159

		ImageSizeInPDFReports = 160

		ImageSizeInPoSummaryExport = 161

		HideGuidanceWhenAssessmentExpires = 162

		SupplierMobileAccess = 163

		ShowTimeCompletedOnCheckReport = 165

		ShowQuantityAcceptedRejectedReplacedOnCheckReport = 166

		UseNewAPIForAssessmentQuestionData = 167

		UseNewAPIForAssessmentQuestionConstraintData = 168

		UseNewAPIForCustomLookupItemData = 169

		NewAPISyncPageSize = 170

		ShowConsignmentsScreen = 171

		HideCompletedIntakeItems = 172

		DownloadIntakeDays = 173

		RedirectToPermissionsScreenAfterSaveNewUser = 174

		SummaryReportHideEmptyChecksByDefault = 175

		HideVariableHeadersFromHeaderTab = 176

		ShowLinkToCheckInAlertEmail = 177

		ShelfLifeReportDisplayDaysAcrossColumns = 178

		SignOffChecks = 179

		AnonymiseDataDays = 180

		ShowShelfLifeAssessmentType = 181

		DisplayPOItemNumberOnFindScreen = 182

		LockHeadersPopulatedFromFindScreen = 183

		AdaptiveGrid_Notes = 184

		AllowFutureReceiptDate = 185

		ComboImageSupplierProfile = 186

		EnableQtyAccepted = 187

		IsCommenting = 188

		PrevMaskScore = 189

		QuantityImprovementNo = 190

		RepeatRate = 191

		SYSTEM_12_EnableResponseAlerting = 192

		ScoringApproach = 193

		SupplierList = 194

		cfgAssessmentHistoryDateRange = 195

		clsResponse_Association_Options = 196

		ufsParamGuidanceDefaultExpand = 197

		ufsParamRoundQuestionResponse = 198

		ufsShowTakeNotes = 199

		ufs_System_MakeSuggestions = 200

		' Names the callers use for the options above.
		StartupAction = MobileStartupAction
		''' <summary>
		''' Each alias has the same numeric value as the option it names. Enum.ToString depends only
		''' on the value, so an alias and its original share one cache key in GetDBSetting and one
		''' type entry in GetSettingType.
		''' </summary>
		HideScores = HideQAScore
		UserCanSetScoreFlag = UserOverrideRAG
		QuantityStandards = UseQuantityStandard
		cfgMultiSampleSets = EnableSampleSets
		cfgScoreDecimals = DecimalPlaces
		NumMultiChecks = MultiCheckDefault
		BreakerReceivingTolerance = MobileReceivedTolerance
		BreakerRejectTolerance = MobileRejectedTolerance
		DiagnosticsMinDiskSpace = DiskSpaceAlert
		DiagnosticsEmailAddress = EmailAddressOfItHelpdesk
		AQC_31_AutocalculateQtyAccepted = AutoCalculateQuantityAcceptedForAssessmentTypes
		BatchCheckAssessmentType = BatchCheckAssessmentTypeId
	End Enum

	' scoring approaches of the ScoringApproach option
	Public Enum eRatingOption
		''' <summary>
		''' Values of the ScoringApproach option (id 193), which eOptionType lists as IsInteger, so
		''' callers compare the integer setting against these members.
		''' </summary>
		CalculatedBlank = 0
		SelectBlank = 1
		SelectScore = 2
	End Enum

	' hard-coded list of data types against configuration Option Ids
	Public Enum OptionDataType
		''' <summary>
		''' No explicit values are given, so members run from 0 (IsString) to 7 (IsDoubleList). The
		''' eOptionType members store these numbers.
		''' </summary>
		IsString
		IsBoolean
		IsInteger
		IsDouble
		IsStringList
		IsBooleanList
		IsIntegerList
		IsDoubleList
	End Enum

	' data type of each configuration option, keyed by "_" & option id
	Public Enum eOptionType
		''' <summary>
		''' GetSettingType builds the member name as "_" plus the option id and parses it with
		''' Enum.Parse. An eOptionID value added without a matching member here makes that parse
		''' throw an ArgumentException, which is what happens today for ids 104 and 164.
		''' </summary>
		_1 = OptionDataType.IsString
		_2 = OptionDataType.IsInteger
		_3 = OptionDataType.IsInteger
		_4 = OptionDataType.IsString
		_5 = OptionDataType.IsString
		_6 = OptionDataType.IsString
		_7 = OptionDataType.IsBoolean
		_8 = OptionDataType.IsBoolean
		_9 = OptionDataType.IsBoolean
		_10 = OptionDataType.IsInteger
		_11 = OptionDataType.IsStringList
		_12 = OptionDataType.IsString
		_13 = OptionDataType.IsString
		_14 = OptionDataType.IsInteger
		_15 = OptionDataType.IsBoolean
		_16 = OptionDataType.IsInteger
		_17 = OptionDataType.IsBoolean
		_18 = OptionDataType.IsInteger
		_19 = OptionDataType.IsString
		_20 = OptionDataType.IsInteger
		_21 = OptionDataType.IsString
		_22 = OptionDataType.IsString
		_23 = OptionDataType.IsBoolean
		_24 = OptionDataType.IsBoolean
		_25 = OptionDataType.IsBoolean
		_26 = OptionDataType.IsString
		_27 = OptionDataType.IsInteger
		_28 = OptionDataType.IsInteger
		_29 = OptionDataType.IsInteger
		_30 = OptionDataType.IsBoolean
		_31 = OptionDataType.IsString
		_32 = OptionDataType.IsStringList
		_33 = OptionDataType.IsString
		_34 = OptionDataType.IsInteger
		_35 = OptionDataType.IsBoolean
		_36 = OptionDataType.IsBoolean
		_37 = OptionDataType.IsBoolean
		_38 = OptionDataType.IsString
		_39 = OptionDataType.IsBoolean
		_40 = OptionDataType.IsString
		_41 = OptionDataType.IsInteger
		_42 = OptionDataType.IsInteger
		_43 = OptionDataType.IsInteger
		_44 = OptionDataType.IsInteger
		_45 = OptionDataType.IsInteger
		_46 = OptionDataType.IsInteger
		_47 = OptionDataType.IsString
		_48 = OptionDataType.IsInteger
		_49 = OptionDataType.IsInteger
		_50 = OptionDataType.IsInteger
		_51 = OptionDataType.IsInteger
		_52 = OptionDataType.IsInteger
		_53 = OptionDataType.IsBoolean
		_54 = OptionDataType.IsInteger
		_55 = OptionDataType.IsBoolean
		_56 = OptionDataType.IsString
		_57 = OptionDataType.IsString
		_58 = OptionDataType.IsString
		_59 = OptionDataType.IsString
		_60 = OptionDataType.IsInteger
		_61 = OptionDataType.IsInteger
		_62 = OptionDataType.IsInteger
		_63 = OptionDataType.IsInteger
		_64 = OptionDataType.IsInteger
		_65 = OptionDataType.IsString
		_66 = OptionDataType.IsString
		_67 = OptionDataType.IsInteger
		_68 = OptionDataType.IsInteger
		_69 = OptionDataType.IsString
		_70 = OptionDataType.IsString
		_71 = OptionDataType.IsInteger
		_72 = OptionDataType.IsInteger
		_73 = OptionDataType.IsInteger
		_74 = OptionDataType.IsBoolean
		_75 = OptionDataType.IsInteger
		_76 = OptionDataType.IsInteger
		_77 = OptionDataType.IsInteger
		_78 = OptionDataType.IsBoolean
		_79 = OptionDataType.IsString
		_80 = OptionDataType.IsString
		_81 = OptionDataType.IsString
		_82 = OptionDataType.IsString
		_83 = OptionDataType.IsInteger
		_84 = OptionDataType.IsStringList
		_85 = OptionDataType.IsString
		_86 = OptionDataType.IsInteger
		_87 = OptionDataType.IsBoolean
		_88 = OptionDataType.IsString
		_89 = OptionDataType.IsBoolean
		_90 = OptionDataType.IsInteger
		_91 = OptionDataType.IsInteger
		_92 = OptionDataType.IsBoolean
		_93 = OptionDataType.IsBoolean
		_94 = OptionDataType.IsInteger
		_95 = OptionDataType.IsInteger
		_96 = OptionDataType.IsString
		_97 = OptionDataType.IsString
		_98 = OptionDataType.IsBoolean
		_99 = OptionDataType.IsInteger
		_100 = OptionDataType.IsString
		_101 = OptionDataType.IsInteger
		_102 = OptionDataType.IsBoolean
		_103 = OptionDataType.IsInteger
		_105 = OptionDataType.IsString
		_106 = OptionDataType.IsString
		_107 = OptionDataType.IsString
		_108 = OptionDataType.IsString
		_109 = OptionDataType.IsInteger
		_110 = OptionDataType.IsStringList
		_111 = OptionDataType.IsStringList
		_112 = OptionDataType.IsBoolean
		_113 = OptionDataType.IsString
		_114 = OptionDataType.IsBoolean
		_115 = OptionDataType.IsBoolean
		_116 = OptionDataType.IsBoolean
		_117 = OptionDataType.IsBoolean
		_118 = OptionDataType.IsString
		_119 = OptionDataType.IsBoolean
		_120 = OptionDataType.IsBoolean
		_121 = OptionDataType.IsBoolean
		_122 = OptionDataType.IsString
		_123 = OptionDataType.IsBoolean
		_124 = OptionDataType.IsBoolean
		_125 = OptionDataType.IsBoolean
		_126 = OptionDataType.IsString
		_127 = OptionDataType.IsString
		_128 = OptionDataType.IsString
		_129 = OptionDataType.IsBoolean
		_130 = OptionDataType.IsIntegerList
		_131 = OptionDataType.IsInteger
		_132 = OptionDataType.IsBoolean
		_133 = OptionDataType.IsBoolean
		_134 = OptionDataType.IsStringList
		_135 = OptionDataType.IsInteger
		_136 = OptionDataType.IsString
		_137 = OptionDataType.IsInteger
		_138 = OptionDataType.IsBoolean
		_139 = OptionDataType.IsInteger
		_140 = OptionDataType.IsInteger
		_141 = OptionDataType.IsBoolean
		_142 = OptionDataType.IsBoolean
		_143 = OptionDataType.IsBoolean
		_144 = OptionDataType.IsInteger
		_145 = OptionDataType.IsString
		_146 = OptionDataType.IsString
		_147 = OptionDataType.IsInteger
		_148 = OptionDataType.IsInteger
		_149 = OptionDataType.IsBoolean
		_150 = OptionDataType.IsBoolean
		_151 = OptionDataType.IsString
		_152 = OptionDataType.IsInteger
		_153 = OptionDataType.IsBoolean
		_154 = OptionDataType.IsString
		_155 = OptionDataType.IsInteger
		_156 = OptionDataType.IsBoolean
		_157 = OptionDataType.IsString
		_158 = OptionDataType.IsString
		_159 = OptionDataType.IsBoolean
		_160 = OptionDataType.IsInteger
		_161 = OptionDataType.IsInteger
		_162 = OptionDataType.IsBoolean
		_163 = OptionDataType.IsBoolean
		_165 = OptionDataType.IsBoolean
		_166 = OptionDataType.IsBoolean
		_167 = OptionDataType.IsBoolean
		_168 = OptionDataType.IsBoolean
		_169 = OptionDataType.IsBoolean
		_170 = OptionDataType.IsInteger
		_171 = OptionDataType.IsBoolean
		_172 = OptionDataType.IsBoolean
		_173 = OptionDataType.IsInteger
		_174 = OptionDataType.IsInteger
		_175 = OptionDataType.IsBoolean
		_176 = OptionDataType.IsBoolean
		_177 = OptionDataType.IsBoolean
		_178 = OptionDataType.IsBoolean
		_179 = OptionDataType.IsBoolean
		_180 = OptionDataType.IsInteger
		_181 = OptionDataType.IsBoolean
		_182 = OptionDataType.IsBoolean
		_183 = OptionDataType.IsBoolean
		_184 = OptionDataType.IsBoolean
		_185 = OptionDataType.IsBoolean
		_186 = OptionDataType.IsInteger
		_187 = OptionDataType.IsInteger
		_188 = OptionDataType.IsInteger
		_189 = OptionDataType.IsInteger
		_190 = OptionDataType.IsInteger
		_191 = OptionDataType.IsInteger
		_192 = OptionDataType.IsInteger
		_193 = OptionDataType.IsInteger
		_194 = OptionDataType.IsInteger
		_195 = OptionDataType.IsInteger
		_196 = OptionDataType.IsInteger
		_197 = OptionDataType.IsInteger
		_198 = OptionDataType.IsInteger
		_199 = OptionDataType.IsBoolean
		_200 = OptionDataType.IsInteger
	End Enum
	
	
	''' <summary>
	''' The cache belongs to this instance and is filled per option on first read. Updates through
	''' UpdateSetting store the saved text for that option.
	''' </summary>
	Private ReadOnly _configSettings As New clsCache(Of Object)("Config", Nothing) ' list of cached values so that we don't have to constantly re-open the database
	''' <summary>
	''' Stays Nothing when the parameterless constructor is used; GetSqlConnection then reads
	''' SystemGlobals instead.
	''' </summary>
	Private ReadOnly _connection As SqlConnection
	''' <summary>
	''' Only read through GetErrorLog; every catch block calls it with ?. so a Nothing log skips
	''' writing rather than throwing.
	''' </summary>
	Private ReadOnly _errorLog As clsErrorLog
	''' <summary>
	''' Built once in the injecting constructor. In global mode GetDatabaseExecute builds a fresh
	''' executor on each call instead.
	''' </summary>
	Private ReadOnly _databaseExecute As clsDatabaseExecute
	''' <summary>
	''' True unless the two-argument constructor clears it; it decides, on every call, where the
	''' three Get helpers take their objects from.
	''' </summary>
	Private ReadOnly _useGlobals As Boolean = True
	
	''' <summary>
	''' Create a new clsConfig - no dependencies are employed and the database should be redirected before creating an instance
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
		' This is basically the original implementation that relied heavily on SystemGlobals
	End Sub

	''' <summary>
	''' Create a new clsConfig - there are dependencies so the database does not need to be redirected before creating an instance
	''' </summary>
	''' <param name="errorLog"></param>
	''' <param name="connection"></param>
	''' <remarks></remarks>
	Public Sub New(errorLog As clsErrorLog, connection As SqlConnection)
		' Clearing the flag first makes every later lookup use the injected objects, never
		' SystemGlobals.
		_useGlobals = False
		_connection = connection
		_errorLog = errorLog
		' With a Nothing connection the ?. passes Nothing as the connection string rather than
		' throwing here; any failure surfaces later, inside the catch blocks of the calls that use
		' it.
		_databaseExecute = New clsDatabaseExecute(_connection?.ConnectionString)
	End Sub
	
	''' <summary>
	''' Gets the current SqlConnection, based on whether we are using SystemGlobals or not
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetSqlConnection() As SqlConnection
		' SystemGlobals.myDb is read on every call, not captured at construction, so a redirected
		' global database is picked up by later reads. The ?. yields Nothing when myDb is not set.
		If _useGlobals Then
			Return SystemGlobals.myDb?.cnn
		Else
			Return _connection
		End If
	End Function
	
	''' <summary>
	''' Gets the current SqlExecute, based on whether we are using SystemGlobals or not
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetDatabaseExecute() As clsDatabaseExecute
		If _useGlobals Then
			' A new executor per call, built from whatever connection string the global database
			' holds at that moment.
			Return New clsDatabaseExecute(SystemGlobals.myDb?.cnn?.ConnectionString)
		Else
			Return _databaseExecute
		End If
	End Function
	
	''' <summary>
	''' Gets the current ErrorLog, based on whether we are using SystemGlobals or not
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetErrorLog() As clsErrorLog
		If _useGlobals Then
			' Returns the global log as it stands at call time; callers guard against Nothing with
			' ?. themselves.
			Return SystemGlobals.ErrLog
		Else
			Return _errorLog
		End If
	End Function

	''' <summary>
	''' Determines the data type of a configuration option based on it's OPTIONID
	''' </summary>
	''' <param name="optionID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetSettingType(optionID As eOptionID) As Type
		' String is the fallback: IsBooleanList and IsDoubleList have no Case below, so they
		' report String. IsDouble is handled but no eOptionType member uses it.
		Dim result As Type = GetType(String)
		Dim Index As Integer = CInt(optionID)
		Dim ValueTypeName As String = "_" & Index
		' Example: HideScores has value 15, so the name is "_15", which parses to IsBoolean and
		' returns GetType(Boolean). An id with no "_N" member throws here, and this method has no
		' Try to catch it.
		Select Case CType([Enum].Parse(GetType(eOptionType), ValueTypeName), OptionDataType)
			Case OptionDataType.IsString
				result = GetType(String)
			Case OptionDataType.IsBoolean
				result = GetType(Boolean)
			Case OptionDataType.IsInteger
				result = GetType(Integer)
			Case OptionDataType.IsDouble
				result = GetType(Double)
			Case OptionDataType.IsStringList
				result = GetType(List(Of String))
			Case OptionDataType.IsIntegerList
				result = GetType(List(Of Integer))
		End Select
		Return result
	End Function

	''' <summary>
	''' Get a boolean option setting from the config table
	''' </summary>
	''' <param name="optionID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetBooleanSetting(optionID As eOptionID) As Boolean
		Try
			' GetSetting returns 0 for a missing, null or failed value, and CBool(0) is False. A
			' stored text that CBool cannot convert raises an exception, and the Catch also turns
			' that into False.
			Return CBool(GetSetting(optionID))
		Catch
			Return False
		End Try
	End Function
	
	''' <summary>
	''' Get an integer option setting from the config table
	''' </summary>
	''' <param name="optionID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetIntegerSetting(optionID As eOptionID, Optional defaultValue As Integer = 0) As Integer
		' Calls GetDBSetting directly, skipping GetSetting's null-to-0 step. A missing or NULL
		' value comes back as Nothing, CStr gives an empty string, TryParse fails and defaultValue
		' is returned. A stored "25" returns 25. When GetDBSetting hits an error it returns the
		' Integer 0, which parses as 0, so the caller gets 0 rather than defaultValue.
		Dim setting As Object = GetDBSetting(optionID)
		Dim result As Integer = 0
		If Integer.TryParse(CStr(setting), result) Then
			Return result
		Else
			Return defaultValue
		End If
	End Function
	
	''' <summary>
	''' Get a string option setting from the config table
	''' </summary>
	''' <param name="OptionId"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetStringSetting(OptionId As eOptionID, Optional defaultValue As String = "") As String
		Dim result As Object = GetSetting(OptionId)
		' The Integer 0 is GetSetting's marker for "no value or error", so only that case returns
		' defaultValue. A stored text "0" is a String, not an Integer, and is returned as "0".
		If TypeOf result Is Integer AndAlso result = 0 Then
			Return defaultValue
		Else
			Return CStr(result)
		End If
	End Function

	''' <summary>
	''' Get a List of string option setting from the config table
	''' </summary>
	''' <param name="optionID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetStringListSetting(optionID As eOptionID) As List(Of String)
		Dim result As Object = GetSetting(optionID)
		' The same Integer 0 marker gives an empty list rather than passing "0" to FromCSV, which
		' would produce a one-item list.
		If TypeOf result Is Integer AndAlso result = 0 Then
			Return New List(Of String)
		Else
			' Values read from the database or written by UpdateSetting reach this line as text,
			' and CStr passes that text to FromCSV unchanged.
			Return FromCSV(CStr(result), True)
		End If
	End Function
	
	''' <summary>
	''' Get a List of integer option setting from the config table
	''' </summary>
	''' <param name="optionID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetIntegerListSetting(optionID As eOptionID) As List(Of Integer)
		Dim result As Object = GetSetting(optionID)
		' Same Integer 0 check as the other list and string getters, so a missing option yields an
		' empty list.
		If TypeOf result Is Integer AndAlso result = 0 Then
			Return New List(Of Integer)
		Else
			' Both "," and ";" act as separators, so "3,5" and "3;5" give the same items.
			Dim settings As List(Of String) = ToList(CStr(result), {",", ";"}, True)
			' Items that do not parse as integers are dropped silently rather than failing the
			' whole list. For example "3,5;x" gives {3, 5}. The literal 0 passed to TryParse only
			' receives the discarded parse result.
			Return settings.Where(Function(s) Integer.TryParse(s, 0)).Select(Function(s) Integer.Parse(s)).ToList
		End If
	End Function
	
	''' <summary>
	''' Get a configuration option setting from the config table
	''' </summary>
	''' <param name="pOptionID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetSetting(pOptionID As eOptionID) As Object
		Try
			Dim SettingValue As Object = GetDBSetting(pOptionID)
			' Turns a database NULL, a missing row and a cached Nothing into the Integer 0 that
			' the string and list getters test for.
			If SystemGlobals.IsNull(SettingValue) Then
				Return 0
			Else
				' should check if it needs to be converted to the correct data type but return the raw value for now as it seems the string to other "correct" data type conversions are always done by the calling procedure/function anyway
				Return SettingValue
			End If
		Catch ex As Exception
			' The error is logged under this method's name, and callers receive the same 0 marker
			' as for a missing value.
			GetErrorLog()?.WriteToErrLog(ex, "clsConfig.GetSetting", eErrorLevel.Medium, "", False, 0)
			Return 0
		End Try
	End Function
	
	''' <summary>
	''' Get a configuration option setting from the config table
	''' </summary>
	''' <param name="optionID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetDBSetting(optionID As eOptionID) As Object
		Try
			' The key is the enum member name, so aliases share their original's entry (see the
			' alias block). UpdateSetting must use the same ToString form or its cache write would
			' miss this lookup.
			Dim Key As String = optionID.ToString
			
			Dim CachedValue As Object = Nothing
			
			'Check the cache
			If _configSettings.TryValue(Key, CachedValue) Then
				Return CachedValue
			End If
			
			' The connection comes from GetSqlConnection, so in global mode it is whatever
			' SystemGlobals holds at this moment. Using disposes the command, not the connection.
			Using aSQLComm As SqlCommand = New SqlCommand("QRY_Config_GetSetting", GetSqlConnection()) With {.CommandType = CommandType.StoredProcedure}
				aSQLComm.Parameters.AddWithValue("@OptionID", CInt(optionID))
				' Only the first row and its OptionValue column are used; any further rows are
				' ignored.
				Dim dt As DataTable = OpenDataTable(aSQLComm)
				
				'Get Value from the database
				If dt.Rows.Count > 0 Then
					Dim row As DataRow = dt.Rows(0)
					
					' A NULL is stored in the cache as Nothing rather than DBNull, so
					' GetIntegerSetting's CStr and GetSetting's null test both see Nothing whether
					' the value came from the database or the cache.
					If row("OptionValue").Equals(DBNull.Value) Then
						_configSettings(Key) = Nothing
						Return Nothing
					Else
						' The raw column value is cached and returned with no conversion; the
						' typed getters do the conversion.
						_configSettings(Key) = row("OptionValue")
						Return row("OptionValue")
					End If
				Else
					' No row is treated like a NULL value: Nothing goes into the cache and is
					' returned.
					_configSettings(Key) = Nothing
					Return Nothing
				End If
			End Using
		Catch ex As Exception
			' Returns the Integer 0, not Nothing, and writes nothing to the cache, so the next
			' read tries the database again. The log entry carries the name GetSetting, not
			' GetDBSetting.
			GetErrorLog()?.WriteToErrLog(ex, "clsConfig.GetSetting", eErrorLevel.Medium, "", False, 0)
			Return 0
		End Try
	End Function

	''' <summary>
	''' Update a configuration option setting in the config table
	''' </summary>
	''' <param name="pOptionID"></param>
	''' <param name="NewValue"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function UpdateSetting(pOptionID As eOptionID, NewValue As Object) As Boolean
		Try
			'_configsettings is a cache! Needs a total reload on update
			
			GetDatabaseExecute().NonQuery("SAVE_Config", New With {.OptionID = CInt(pOptionID), .OptionValue = NewValue.ToString}, 0)
			' The cache now holds the text form, e.g. True becomes "True". Later reads on this
			' instance get a String, which GetBooleanSetting and GetIntegerSetting still convert.
			' Other instances keep their own cached copies.
			_configSettings(pOptionID.ToString) = NewValue.ToString
			Return True
		Catch ex As Exception
			GetErrorLog()?.WriteToErrLog(ex, "clsConfig.UpdateSetting", eErrorLevel.Medium, "", False, 0)
			Return False
		End Try
	End Function

	''' <summary>
	''' Returns the build date from the RPT_Warehouse_GetBuildDate stored procedure only when the
	''' warehouse option is on and the system is online; otherwise it returns Nothing.
	''' </summary>
	Public Function LastWarehouseBuildDate() As Date?
		Try
			' UseReportWarehouse is listed as IsBoolean in eOptionType, so a stored value that
			' converts to True turns the query on. "And" does not
			' short-circuit, so SystemGlobals.IsOffline is always evaluated.
			If GetBooleanSetting(eOptionID.UseReportWarehouse) And Not SystemGlobals.IsOffline Then
				' The command takes no parameters and runs on the current connection from
				' GetSqlConnection.
				Dim aCmd As New SqlClient.SqlCommand With {.Connection = GetSqlConnection(), .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_Warehouse_GetBuildDate"}
				' CDate cannot convert a DBNull or an empty result, so that case throws and the
				' catch below returns Nothing after logging it.
				Return CDate(aCmd.ExecuteScalar())
			Else
				Return Nothing
			End If
		Catch ex As Exception
			' Every failure, including a failed connection or conversion, ends here, so callers
			' only ever see a date or Nothing.
			GetErrorLog()?.WriteToErrLog(ex, "clsConfig.LastWarehouseBuildDate", eErrorLevel.Medium, "", False, 0)
			Return Nothing
		End Try
	End Function
	
End Class
