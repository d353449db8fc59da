Imports RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators

''' <summary>
''' Database IDs the screens and classes test against. Where the HelpersAndExtensions library
''' already lists the same IDs, the names here take their values from it.
''' </summary>
Public Enum eCorrectiveActionStatus
    _New = CorrectiveActionStatus.New
    Assigned = CorrectiveActionStatus.InProgress
    Failed = CorrectiveActionStatus.Failed
    Completed = CorrectiveActionStatus.Completed
    Signed_Off = CorrectiveActionStatus.SignedOff
    Rejected = CorrectiveActionStatus.Rejected
    FailedEscalated = CorrectiveActionStatus.FailedEscalated
    Cancelled = 8
End Enum

''' <summary>
''' Permission types of the lookup tabs on the user permissions screen.
''' </summary>
Public Enum ePermissionType
    Supplier = UserPermissionType.Supplier
    SiteLocation = UserPermissionType.Location
    Stockcodehierarchy = UserPermissionType.StockCode
    Stockcodegroup = UserPermissionType.BusinessGroup
End Enum

''' <summary>
''' User levels of the QAS (specification) screens.
''' </summary>
Public Enum eUserLevel
    Standard = UserLevel.Standard
    Administrator = UserLevel.Administrator
    QAS_Customer = UserLevel.Customer
    QAS_External = UserLevel.Supplier
End Enum

''' <summary>
''' The lookup data types GetLookupCommand builds a command for.
''' </summary>
Public Enum eLanvalorDataType
    LookupSystem = Enumerators.DataType.SystemLookup
    LookupCustom = Enumerators.DataType.CustomLookup
End Enum

''' <summary>
''' The data type GetLookupCommand is given for a system lookup table.
''' </summary>
Public Enum tlkpLookupCodesName
    tlkpSupplier = Enumerators.DataType.SystemLookup
End Enum

''' <summary>
''' The application a form set runs in (clsForms.AppID).
''' </summary>
Public Enum eAppType
    Mobile = RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators.Application.WindowsMobile
    Office = RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators.Application.OfficeClient
    Web = RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators.Application.OfficeWeb
End Enum

''' <summary>
''' Application IDs as the hosts set them in clsForms.AppID.
''' </summary>
Public Enum App
    QMS = eAppType.Mobile
End Enum

Public Enum eAssessmentQuestionLevel
    Parent_Question = 1
    Sub_Question = 2
End Enum

''' <summary>
''' Assessment types the code knows by ID.
''' </summary>
Public Enum eAssessmentTypeConstant
    QAS_GENERAL = 0
End Enum

''' <summary>
''' Attachment sources, as stored in AttachmentSourceID.
''' </summary>
Public Enum eCommonSource
    Response = AttachmentSource.Response
    CorrectiveAction = AttachmentSource.CorrectiveAction
    Guidance = AttachmentSource.Guidance
    SpecificationHeader = AttachmentSource.SpecificationHeader
    Company = AttachmentSource.Company
End Enum

''' <summary>
''' How a specification header row gets its value (Spec_SourceID).
''' </summary>
Public Enum eSpecificationSourceID
    FreeText = 0
    SingleSelectLookup = 1
    MultiSelectLookup = 2
End Enum

''' <summary>
''' Constraint date types (ConstraintDateTypeID).
''' </summary>
Public Enum eDataLookups
    CurrentDate = 1
End Enum

''' <summary>
''' Sample summary of a question (Multi_SampleSummaryID); Blank means none.
''' </summary>
Public Enum eAssessmentQuestions
    Blank = 0
End Enum

''' <summary>
''' System lookup tables (DataLookupID).
''' </summary>
Public Enum eSysLookupTable
    eSupplier = clsDataLookup.eDataLookupID.Supplier
    Product = clsDataLookup.eDataLookupID.Stockcode
    ProductProfile = clsDataLookup.eDataLookupID.Stockcodegroup
End Enum

''' <summary>
''' Numeric question data types (DataTypeID).
''' </summary>
Public Enum eQuestionType
    [Integer] = Enumerators.DataType.NumericInteger
    [Decimal] = Enumerators.DataType.NumericDecimal
End Enum

''' <summary>
''' User levels (clsUser.UserLevel).
''' </summary>
Public Enum enumUserLevel
    Administrators = UserLevel.Administrator
End Enum

''' <summary>
''' Authentication of a database connection, as the installer names it.
''' </summary>
Public Enum eADAuthenticationMode
    WindowsSecurity = eAuthenticationMode.WindowsAuth
    SQLSecurity = eAuthenticationMode.SQLAuth
End Enum

Namespace Enumerators

    ''' <summary>
    ''' Response actions the code saves by ID.
    ''' </summary>
    Public Enum Action
        AQCMultiStampApproved = 1
        AddedToStampApproval = 2
    End Enum

    ''' <summary>
    ''' Assessment types the code knows by ID.
    ''' </summary>
    Public Enum Assessment
        AQCMulti = 1
    End Enum

    ''' <summary>
    ''' System lookups (DataLookupID) the code tests for.
    ''' </summary>
    Public Enum SystemLookup
        SuppliersAndDestinations = clsDataLookup.eDataLookupID.Supplier
    End Enum

    ''' <summary>
    ''' Sample summaries (Multi_SampleSummaryID) the code sets by ID.
    ''' </summary>
    Public Enum eSampleSummary
        SampleCount = SampleSummaryType.Total
    End Enum

End Namespace
