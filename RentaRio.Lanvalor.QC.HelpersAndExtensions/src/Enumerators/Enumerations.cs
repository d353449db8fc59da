using System;
using System.Web;

namespace RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators
{
    /// <summary>
    /// No member is 0, so default(Application) names nothing. The same holds for every enum here
    /// whose first member is 1.
    /// </summary>
    public enum Application
    {
        /// <summary>Office Desktop runtime (e.g. not Web)</summary>
        OfficeClient = 1,
        /// <summary>Pocket PC runtime (anything that isn't Web)</summary>
        WindowsMobile = 2,
        /// <summary>Office Web</summary>
        OfficeWeb = 3,
    }

    public enum AssessmentFormat
    {
        /// <summary>
        /// Standard is 0, so an unset AssessmentFormat reads as Standard.
        /// </summary>
        Standard = 0,
        Facility = 1,
        ShelfLife = 2,
        Label = 3,
        AQC = 4,
        StandardMultiCheck = 5,
        SummaryMultiCheck = 6,
        AQCSummaryMultiCheck = 7
    }

    public enum AssessmentStatus
    {
        /// <summary>
        /// UnSpecified is also the default value 0.
        /// </summary>
        UnSpecified = 0,
        NewAssesment = 1,
        Shelved = 2,
        Active = 3,
        Archive = 4,
        PendingSignOff = 5,
        RejectSignOff = 6,
        PartialSignOff = 7
    }

    public enum AssessmentTargetType
    {
        /// <summary>
        /// Members with the same name have different numbers across enums. StockCode is 1 here, 2
        /// in DataLookup and 104 in UserPermissionType, so convert by name, never by int cast.
        /// </summary>
        StockCode = 1,
        Location = 2,
        BusinessGroup = 3, // Unused
        StockCodeSubGroup = 4,
        StockCodeArea = 5
    }

    public enum AttachmentSource
    {
        /// <summary>
        /// CorrectiveAction is 2 here but 3 in CorrectiveActionSource, so the two enums do not
        /// convert by number.
        /// </summary>
        Response = 1,
        CorrectiveAction = 2,
        Guidance = 3,
        SpecificationHeader = 4,
        Company = 5
    }

    /// <summary>
    /// None is 0, so a new value means not yet uploaded. Per the summaries, Failed (3) is final
    /// while AttemptToRetry (2) is not.
    /// </summary>
    public enum AttachmentUploadStatus
    {
        /// <summary>
        /// Attachment has not been uploaded yet
        /// </summary>
        None = 0,
        /// <summary>
        /// Attachment has been successfully uploaded
        /// </summary>
        Uploaded = 1,
        /// <summary>
        /// Attachment should be retried
        /// </summary>
        AttemptToRetry = 2,
        /// <summary>
        /// Attachment has failed to upload, and will not be retried
        /// </summary>
        Failed = 3
    }

    /// <summary>
    /// Uses the same numbers, 1 to 7, for the same states as CorrectiveActionStatus, so a cast
    /// through int maps one onto the other; only the name for 7 differs.
    /// </summary>
    public enum CaStatusType
    {
        New = 1,
        InProgress = 2,
        Failed = 3,
        Completed = 4,
        SignedOff = 5,
        Rejected = 6,
        FailedAndEscalated = 7
    }

    public enum ClientType
    {
        Mobile = 1,
        Aqc = 2,
        AdHoc = 3,
        iPad = 4,
        iPhone = 5
    }

    public enum ConfigOptions
    {
        /// <summary>
        /// Determines whether to enable web checks or show a 'NotAvailable' message
        /// </summary>
        EnableWebChecks = 117
    }

    public enum CorrectiveActionSource
    {
        Assessment = 1,
        AssessmentQuestion = 2,
        CorrectiveAction = 3,
        AdHoc = 4
    }

    public enum CorrectiveActionStatus
    {
        New = 1,
        InProgress = 2,
        Failed = 3,
        Completed = 4,
        SignedOff = 5,
        Rejected = 6,
        FailedEscalated = 7
    }

    /// <summary>
    /// Represent data lookup types
    /// </summary>
    public enum DataLookup
    {
        /// <summary>
        /// None is 0, the default. Numbers jump after 6 to 11, 23 and 71, so a new lookup must take
        /// a number not already used.
        /// </summary>
        None = 0,
        Supplier = 1,
        StockCode = 2,
        Customer = 3,
        Location = 4,
        Consignment = 5,
        ConsignmentItem = 6,
        IntakeBarcode = 11,
        IntakeSupplierLotNo = 23,
        SensitechSerialNumber = 71
    }

    /// <summary>
    /// Identifies the types of questions that can be asked
    /// NOTE: Questions cannot be modified, only new ones created
    /// </summary>
    public enum DataType
    {
        /// <summary>
        /// SourceId is 0, so an unset DataType reads as SourceId, not as an answer type.
        /// </summary>
        SourceId = 0,
        ShortText = 1,  // Note: Represents alphanumeric text and should be unlimited in length.
        YesNo = 2,
        DateOnly = 3,
        DateTime = 4,
        TimeOnly = 5,
        LongText = 6,
        NumericInteger = 7,
        NumericDecimal = 8,
        /// <summary>Represent a lookup type which is defined by the system</summary>
        SystemLookup = 9,
        /// <summary>Represent a lookup type which is defined by company</summary>
        CustomLookup = 10,
        Image = 11,
        SampleLookup = 12
    }

    /// <summary>
    /// Determines which day of the week is considered to be the first
    /// NOTE: Used in Assessment Constraints (FirstDayOfPeriod) 
    /// </summary>
    public enum DayOfWeekSetting
    {
        /// <summary>
        /// Matches System.DayOfWeek numbering, Sunday 0 to Saturday 6, so a cast either way keeps
        /// the day: (DayOfWeek)DayOfWeekSetting.Monday is DayOfWeek.Monday.
        /// </summary>
        Sunday = 0,
        Monday = 1,
        Tuesday = 2,
        Wednesday = 3,
        Thursday = 4,
        Friday = 5,
        Saturday = 6
    }

    /// <summary>
    /// 0, 1 and 2 line up with HashType Rc4, Md5 and Sha2, so an int cast between them keeps the
    /// algorithm. HashType's Bcrypt (3) has no member here.
    /// </summary>
    public enum EncryptionMode
    {
        Rc4 = 0,
        Md5Hash = 1,
        Sha256Managed = 2
    }
    public enum EventType
    {
        RemoveAllPermissionsForUser = 1,
        AddAllPermissionsForUser = 2,
        AddUserLocationPermissions = 3,
        AddNewCheck = 4,
        RemoveUserLocationPermission = 5
    }
    /// <summary>
    /// Runs 0 to 6 like DayOfWeekSetting, and FirstDayOfWeek is the default.
    /// </summary>
    public enum FirstWeekOfYearSetting
    {
        FirstDayOfWeek = 0,
        SecondDayOfWeek = 1,
        ThirdDayOfWeek = 2,
        FourthDayOfWeek = 3,
        FifthDayOfWeek = 4,
        SixthDayOfWeek = 5,
        SeventhDayOfWeek = 6
    }

    /// <summary>
    /// If file writing is enabled, this indicates which system should be used to store attachments
    /// </summary>
    public enum LanvalorStorageType
    {
        /// <summary>Attachments are written to the SQL database</summary>
        WriteToDatabase = 0,
        /// <summary>Attachments are written to Lanvalor Storage Services</summary>
        WriteToGLS = 1,
        /// <summary>Attachments are written to the SQL database _and_ Lanvalor Storage Services</summary>
        WriteToDatabaseAndGLS = 2
    }

    public enum HeaderDisplayPreferenceStatus
    {
        Excluded = 0,
        Included = 1,
        Favourite = 2
    }

    public enum LayoutOrientation
    {
        Portrait = 1,
        Landscape = 2
    }

    public enum LocationType
    {
        Depot = 1,
        Store = 2,
        SupplierSite = 3,
        ProductionLine = 4
    }

    /// <summary>
    /// Consider row version is not available and check for concurrent updateusing
    /// this enum.
    /// </summary>
    public enum LockStatus
    {
        // Users can check-in and check-out records for data edit
        // When a record is checked out, the status changes to 1, else
        // it remains 0

        CheckOut = 1,
        /// <summary>
        /// Values sit in spaced bands (1, 51, 101, 110 to 121, 151, 201), which leaves unused
        /// numbers between existing states. No member is 0.
        /// </summary>
        SaveChanges = 51,
        CheckIn = 101,
        SendForSignOff = 110,
        RejectedSignOff = 111,
        UnArchived = 112,
        PartialSignOff = 120,
        SignedOff = 121,
        UndoCheckOut = 151,
        CheckOutTerminated = 201
    }

    /// <summary>
    /// Indicates which application the permission shows for
    /// </summary>
    public enum MenuApp
    {
        /// <summary>
        /// Numbered unlike Application and UserPermissionType. Here 1 is Mobile and 2 is
        /// DesktopOffice, but there 1 is OfficeClient or QcOfficeClient and 2 is the mobile client,
        /// so an int cast between them swaps desktop and mobile.
        /// </summary>
        Mobile = 1,
        DesktopOffice = 2,
        Web = 3
    }

    // Note, there is an old and new web
    public enum MenuItem
    {
        /// <summary>
        /// Listed by name, not number. C# accepts a repeated number without error, and the two
        /// names then compare equal, so check a new number against the Mobile, Office and Web
        /// entries together.
        /// </summary>
        MobileAbout = 38,
        MobileActiveAlertsAdministration = 43, // NOTE: "dead" value
        MobileAqcDetailedComparison = 181,
        MobileAqcSummaryComparison = 183,
        MobileAreaReport = 155,
        MobileAssessmentAdmin = 9,
        MobileAssessmentAdminReport = 32,
        MobileAssessmentConstraintAdmin = 24,
        MobileAssessmentHistory = 46,
        MobileAssessmentQuestionAdmin = 13,
        MobileAssessmentScheduling = 33,
        MobileAssessmentSignoff = 90,
        MobileAssessmentSpecHeaderAdmin = 198,
        MobileAssessmentTargetAdmin = 10,
        MobileAssessmentTypeAdmin = 176,
        MobileCheckAdmin = 6,
        MobileCorrectiveActionManager = 30,
        MobileCorrectiveActionPerformanceReport = 206,
        MobileCorrectiveActionReport = 57,
        MobileCorrectiveActions = 27,
        MobileCountryAliasAdmin = 47, // NOTE: "dead" value
        MobileCustomAlertAdministration = 108,
        MobileCustomReport = 87,
        MobileCustomReport1 = 88,
        MobileCustomResourceAdmin = 144,
        MobileEscalationAdmin = 15,
        MobileExit = 1,
        MobileExportData = 149,
        MobileFooterAdmin = 170,
        MobileGuidanceAdmin = 8,
        MobileHeaderAdmin = 11,
        MobileHelp = 36,
        MobileLogCorrectiveAction = 28,
        MobileLogTask = 82,
        MobileLookupAdmin = 12,
        MobileNotificationGroups = 14,
        MobileOverallSummaryReport = 50,
        MobilePerformanceSummary = 49,
        MobileProductProfileReport = 159,
        MobileQaActionSummaryreport = 218,
        MobileQcActionReport = 154,
        MobileQcTrendReport = 221,
        MobileQuestionAdmin = 7,
        MobileQuestionCommentAdmin = 146,
        MobileQuestionPerformanceReport = 211,
        MobileQuestionResponseReport = 55,
        MobileReportDashboard = 56,
        MobileReports = 31,
        MobileResponseActions = 48,
        MobileResponseReport = 42,
        MobileResponseSummaryReport = 44,
        MobileResponses = 40,
        MobileSampleReport = 160,
        MobileScheduledTasks = 84,
        MobileScorecardReport = 53,
        MobileShelfLifeAnalysis = 78,
        MobileSupplierBenchmarkReport = 62,
        MobileSupplierComparisonReport = 166,
        MobileSupplierEmailAdmin = 45, // NOTE: "dead" value
        MobileSupplierProfileReport = 103,
        MobileSupplierRejectionReport = 86,
        MobileTtListAdmin = 81,
        MobileTempSpecReport = 200,
        MobileUserAdmin = 4,
        MobileUserPermissionsAdmin = 5,
        MobileUsers = 3,
        MobileViewHelp = 37,
        MobileViewQuestionResponses = 89,
        MobileViewResponses = 41,
        MobileViewTasks = 39,
        OfficeActiveQualityChain = 175,
        OfficeArrivalcheck = 19,
        OfficeAssessments = 17,
        OfficeChilledShelfLifeAssessment = 227,
        OfficeCorrectiveActionManager = 29,
        OfficeCorrectiveActionReport = 58,
        OfficeCorrectiveActions = 25,
        OfficeCustomercheck = 187,
        OfficeDispatchcheck = 22,
        OfficeExit = 16,
        OfficeExternalCheck = 85,
        OfficeFacilityaudit = 18,
        OfficeFactoryCustomerCheck = 191,
        OfficeFactoryDispatchcheck = 190,
        OfficeFactoryPositiveRelease = 193,
        OfficeFieldcheck = 134,
        OfficeHotsheetReport = 120,
        OfficeInProcessCheck = 80,
        OfficeIntoProduction = 60,
        OfficeLabelcheck = 21,
        OfficeLogCorrectiveAction = 26,
        OfficeLogTask = 83,
        OfficeOnlinecheck = 20,
        OfficePalletStocks = 61,
        OfficePositiveRelease = 192,
        OfficeProduction = 59,
        OfficeQcCheckReport = 54,
        OfficeQualityFocus = 261,
        OfficeQuidCheck = 79,
        OfficeReports = 51,
        OfficeResponseActions = 129,
        OfficeRework = 109,
        OfficeSampleReport = 161,
        OfficeScorecardReport = 52,
        OfficeShelflifetest = 23,
        OfficeSpecificationstoSync = 196,
        OfficeStoreCustomercheck = 189,
        OfficeStoreVisit = 138,
        OfficeSupplierProfile = 104,
        OfficeSupplierVisit = 145,
        OfficeTasks = 34,
        OfficeTempSpecReport = 229,
        OfficeViewTasks = 35,
        OfficeVisualcheck = 188,

        /// <summary>
        /// Web numbers interleave with Mobile and Office ones rather than forming their own range;
        /// for example, 63 to 77 fall between Mobile 62 and 78.
        /// </summary>
        WebActiveAlertsAdministtration = 102,
        WebActiveQualityChain = 249,
        WebAlertLog = 231,
        WebApproveAqcChecks = 259,
        WebAqcDetailedComparison = 182,
        WebAqcSummaryComparison = 186,
        WebAreaReport = 156,
        WebArrivalcheck = 235,
        WebAssessmentAdmin = 94,
        WebAssessmentAdminReport = 69,
        WebAssessmentAdministration = 111,
        WebAssessmentConstraintAdministration = 115,
        WebAssessmentManagementAdministration = 112,
        WebAssessmentQuestionAdministration = 114,
        WebAssessmentScheduling = 116,
        WebAssessmentSignOff = 117,
        WebAssessmentSpecHeader = 139,
        WebAssessmentTargetManagement = 113,
        WebAssessmentTypeAdmin = 177,
        WebAssessmentTypeEscalationProcessAdmin = 195,
        WebAssessmentVersion = 118,
        WebAttendanceInSession = 214,
        WebCategoryReports = 168,
        WebChecksDashboard = 223,
        WebChilledShelfLifeAssessment = 257,
        WebColdSamplingDashboard = 224,
        WebCorrectiveActionManager = 76,
        WebCorrectiveActionPerformanceReport = 207,
        WebCorrectiveActionReport = 77,
        WebCorrectiveActionReports = 208,
        WebCorrectiveActions = 75,
        WebCorrectiveActionsDashboard = 225,
        WebCostRecovery = 164,
        WebCountryAliasAdmin = 124,
        WebCountryRegionAdministration = 125,
        WebCustomLookup = 110,
        WebCustomReports = 96,
        WebDashboards = 222,
        WebDispatchcheck = 238,
        WebEscalationProcess = 101,
        WebExportData = 150,
        WebExternalCheck = 242,
        WebFacilitycheck = 234,
        WebFactoryCustomerCheck = 254,
        WebFactoryDispatchCheck = 253,
        WebFactoryPositiveRelease = 256,
        WebFieldcheck = 246,
        WebGrowerAdministration = 127,
        WebGuidanceAdministration = 106,
        WebHotsheetAdministration = 121,
        WebHotsheetReport = 122,
        WebInProcessCheck = 241,
        WebLabelcheck = 237,
        WebLocationAdministration = 126,
        WebLocationRegionAdministration = 137,
        WebLogCorrectiveAction = 174,
        WebLogTask = 184,
        WebLookups = 119,
        WebMobileDeviceLog = 232,
        WebNewCheck = 233,
        WebNewStockcodeAdministration = 202,
        WebNotificationGroupAdmin = 100,
        WebOnlinecheck = 236,
        WebOverallSummaryReport = 74,
        WebPerformanceSummary = 72,
        WebPeriodReport = 140,
        WebPositiveRelease = 255,
        WebPositiveReleaseReport = 203,
        WebPrimarySupplierAdministration = 130,
        WebProductLifeReport = 204,
        WebProductProfile = 163,
        WebProductQuantityRejection = 158,
        WebProductReports = 167,
        WebQas = 131,
        WebQasDashboard = 132,
        WebQasEntry = 95,
        WebQasGrowerAdmin = 136,
        WebQasSignOff = 133,
        WebQcActionReport = 157,
        WebQcActionSummaryReport = 217,
        WebQcChecksDetail = 93,
        WebQcTrendingReport = 212,
        WebQcUtilisationReport = 141,
        WebQualityFocus = 244,
        WebQualityOverviewDashboard = 260,
        WebQualitySamplingOutcomeReport = 205,
        WebQualitySamplingOutcomeReportLegacy = 165,
        WebQuestionAdministration = 105,
        WebQuestionCommentAdmin = 148,
        WebQuestionPerformanceReport = 213,
        WebQuestionResponseReport = 73,
        WebQuidcheck = 240,
        WebRecentActivity = 226,
        WebReportDashboard = 67,
        WebReportsRoot = 66,
        WebReports = 199,
        WebResamplingReport = 209,
        WebResponseActions = 65,
        WebResponseReport = 70,
        WebResponseSummaryReport = 71,
        WebResponses = 63,
        WebRework = 243,
        WebSampleReport = 162,
        WebScorecardReport = 68,
        WebShelfLifeAnalysis = 92,
        WebShelflifefailure = 245,
        WebShelfLifePeriodReport = 153,
        WebShelflifetest = 239,
        WebSiteQasAdmin = 194,
        WebSkuAdministration = 197,
        WebSpecificationHeaderAdministration = 128,
        WebSscCustomerCheck = 250,
        WebStandardOfQas = 210,
        WebStockAgeArrivalReport = 173,
        WebStockCodeAdministration = 180,
        WebStoreCustomerCheck = 252,
        WebStoreVisit = 247,
        WebStoreVisitReport = 171,
        WebSubscriptionAdministration = 216,
        WebSupplierAdministration = 179,
        WebSupplierApprovalAdministration = 219,
        WebSupplierApprovalIntegration = 228,
        WebSupplierBenchmark = 91,
        WebSupplierComparison = 169,
        WebSupplierProductQualityScorecardDashboard = 258,
        WebSupplierProfileReport = 123,
        WebSupplierRejection = 107,
        WebSupplierReports = 143,
        WebSupplierVisit = 248,
        WebSupplierVisitReport = 172,
        WebTempSpecReport = 201,
        WebTrendSummaryReports = 142,
        WebTrendingDashboard = 230,
        WebUserAccountOverview = 220,
        WebUserAdmin = 98,
        WebUserPermissions = 99,
        WebUserReports = 215,
        WebUsers = 97,
        WebViewResponses = 64,
        WebViewTasks = 185,
        WebVisualCheck = 251,
        WebWatchlistReport = 151,
        WebWibitPeriodReport = 152
    }

    /// <summary>
    /// NoValidation is -1, below the default, so an unset value is DefaultValidation (0), never
    /// NoValidation.
    /// </summary>
    public enum MobileQuantityValidation
    {
        /// <summary>
        /// Data mapping integration compatibility - do not remove.
        /// </summary>
        NoValidation = -1,
        DefaultValidation = 0,
        ProcessedCanBeLessThanReceived = 1,
        RejectedCanBeZeroOnRedChecks = 2,
        QuantityImprovementNeededValidation = 3
    }

    public enum PreferenceType
    {
        HeaderDisplay = 1,
        QcChecksAssessmentTypeId = 2,
        QcChecksStaticColumn = 3,
        QcChecksCyclicColumn = 4
    }

    /// <summary>
    /// Describe the purchase order item status.
    /// </summary>
    public enum PurchaseOrderItemStatus
    {
        /// <summary>
        /// Uses the same names and numbers, 1 to 3, as PurchaseOrderStatus.
        /// </summary>
        Provisional = 1,
        Confirmed = 2,
        Closed = 3,
    }

    /// <summary>
    /// Describe the purchase order status.
    /// </summary>
    public enum PurchaseOrderStatus
    {
        /// <summary>
        /// Placeholder. stub. 
        /// Is not needed for integration but is kept in place.
        /// </summary>
        Provisional = 1,

        /// <summary>
        /// Placeholder. stub. 
        /// Is not needed for integration but is kept in place.
        /// </summary>
        Confirmed = 2,

        /// <summary>
        /// Placeholder. stub. 
        /// Is not needed for integration but is kept in place.
        /// </summary>
        Closed = 3,
    }

    /// <summary>
    /// Only 9 and 18 are defined; any other number cast to this type gives an unnamed value.
    /// </summary>
    public enum QAActionType
    {
        VoidCheck = 9,
        SignOff = 18,
    }

    /// <summary>
    /// How record lifetime is managed.
    /// </summary>
    /// <remarks>
    /// NOTE: Denormalise.  These values are persisted to the database.
    /// </remarks>
    public enum RecordStatus : byte
    {
        /// <summary>
        /// Record inserted on instrument, but never exported to the Mobile client
        /// </summary>
        Inserted = 2,

        /// <summary>
        /// Record updated on instrument, but never exported to the Mobile client
        /// </summary>
        Updated = 20,

        /// <summary>
        /// Record exported to the instrument Lanvalor Database, normal state
        /// </summary>
        Exported = 30,

        /// <summary>
        /// This record is read only, and will never change from the value initially exported to the Mobile client
        /// </summary>
        Readonly = 80,

        /// <summary>
        /// This record is to be treated as a temp / work area etc, and will never be uploaded to the server.
        /// </summary>
        Temporary = 100,

        /// <summary>
        /// This record is a read-only void record, generated by the server. Should be treated as a read-only value, the replaement record will have the completed result
        /// </summary>
        Void = 180,

        /// <summary>
        /// Record is tagged deleted, and can ONLY be saved to the instrument if it has already been exported. If in 'Inserted' state (Ie, not yet exported) the delete flag is higher precidence, and thus the record
        /// will effectively be just silently removed. Eg, the status will not progress to DeleteExported
        /// </summary>
        Deleted = 201,

        /// <summary>
        /// As for the Deleted flag, except it will _only_ be saved to the instrument. It is internally used by the DataImportExport class to indicate 
        /// that the record should be disregarded for import, but that it must be exported. Do not use this status value in user code. Set the record
        /// up in the standard way, and the instrument will generate this status from the Deleted status flag when appropriate.
        /// </summary>
        DeleteExported = 220
    }

    /// <summary>
    /// Flags stating the kind of summary description for the sample checks specified.
    /// </summary>
    public enum SampleSummaryType
    {
        /// <summary>
        /// Example: "{0} Check{pluralise}"
        /// </summary>
        Count = 1,
        /// <summary>
        /// Example: "Min: {0} {1}"
        /// </summary>
        Minimum = 2,
        /// <summary>
        /// Example: "Max: {0} {1}"
        /// </summary>
        Maximum = 3,
        /// <summary>
        /// Example: "Average: {0} {1}"
        /// </summary>
        Average = 4,
        /// <summary>
        /// Example: "Total: {0} {1}"
        /// </summary>
        Total = 5,
        /// <summary>
        /// Example: "{0} Critical"
        /// </summary>
        CountOfRed = 6,
        /// <summary>
        /// Example: "{0}% Critical"
        /// </summary>
        PercentRed = 7,
        /// <summary>
        /// Example: "Average: {0} {1}"
        ///
        /// Should an average (for some reason), not be equal to a value averages
        /// should be output as "Average: {0} {1}"
        /// </summary>
        AverageIgnoreMinMax = 8,
        /// <summary>
        /// Example: "{0}% Improvement Needed"
        /// </summary>
        PercentAmber = 9,
        /// <summary>
        /// Example: "{0} Improvement Needed"
        /// </summary>
        CountOfAmber = 10,
        /// <summary>
        /// Example: "Avg: {0}"
        /// 
        /// Should an average (for some reason), not be equal to a value averages
        /// should be output as "Average: {0}"
        /// </summary>
        AverageScore = 11
    }

    public enum SensitechMappingType
    {
        ProductID = 1,
        OriginID = 2,
        DestinationID = 3
    }

    /// <summary>
    /// Packaging kinds are grouped at 10 to 12 and Waste at 99, apart from the product kinds at 1
    /// to 4.
    /// </summary>
    public enum StockType
    {
        RawMaterialProduct = 1,
        IntermediateProduct = 2,
        FinalProduct = 3,
        SeedVariety = 4,
        PackagingInner = 10,
        PackagingPallet = 11,
        PackagingPack = 12,
        Waste = 99
    }

    public enum SupplierType
    {
        ProduceSupplier = 1,
        SeedSupplier = 2,
        Packagingsupplier = 3
    }

    public enum TableauReaderGroup
    {
        Standard = 1,
        Advanced = 2
    }

    /// <summary>
    /// Invalid is 0, so an unset value reads as Invalid.
    /// </summary>
    public enum TemperatureDeviceCredentialsType
    {
        Invalid = 0,
        UseBoth = 1,
        UseColdstream = 2
    }

    /// <summary>
    /// AuthenticationDetailsNotValid is 0, so a default result means failure, never success.
    /// </summary>
    public enum UserAuthenticationResultType
    {
        /// <summary>
        /// Username and password did not match the users login credentials
        /// </summary>
        AuthenticationDetailsNotValid = 0,
        /// <summary>
        /// Valid password and username but user not currently locked out
        /// </summary>
        AuthenticationDetailsValid = 1,
        /// <summary>
        /// User is currently locked out
        /// </summary>
        UserIsLockedOut = 2
    }

    public enum UserLevel
    {
        /// <summary>
        /// Standard is 0 and is the default; 7 and 8 are unused.
        /// </summary>
        Standard = 0,
        Administrator = 1,
        SuperUser = 2,
        Buyer = 3,
        CustomLevel1 = 4,
        CustomLevel2 = 5,
        Customer = 6,
        Supplier = 9,
        AQCSupplier = 10,
        ProductTechnologist = 11,
    }

    /// <summary>
    /// Indicates what kind of user permission is represented
    /// </summary>
    public enum UserPermissionType
    {
        /// <summary>
        /// Numbers form groups: 0 to 4 for menus, clients and reports, 11 to 13 for lookup rights,
        /// 20 and 21 for pages, and 101 to 106 for per-entity scope. Keep a new kind inside its
        /// group's range.
        /// </summary>
        MenuPermissions = 0, // Used to bind menu to user, collection
        QcOfficeClient = 1,
        QcMobile = 2,
        QcOfficeWeb = 3,
        FavouredReports = 4,
        Read = 11, // On select lookups, lookup is readable
        Edit = 12, // On select lookups, lookup is editable
        Delete = 13, // On select lookups, lookup is deletable
        HomePage = 20,
        FavouredPages = 21,
        Supplier = 101,
        Customer = 102,
        Location = 103,
        StockCode = 104,
        StockCodeSubGroup = 105,
        BusinessGroup = 106
    }
}
