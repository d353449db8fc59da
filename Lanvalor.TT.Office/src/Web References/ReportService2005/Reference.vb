Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

'Web reference ReportService2005: the client side of the report server's SOAP service
'(ReportService2005.asmx), with the one operation T&T Office calls. My.WebServices.ReportingService2005
'is made from this class.
Namespace ReportService2005

    <WebServiceBinding(Name:="ReportingService2005Soap", [Namespace]:="http://schemas.microsoft.com/sqlserver/2005/06/30/reporting/reportingservices")> _
    Partial Public Class ReportingService2005
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' The service address (…/ReportService2005.asmx) is set by the caller from APP_Config.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The items of a folder of the report server ("/" + folder name); with Recursive, those of
        ''' its subfolders too.
        ''' </summary>
        <SoapDocumentMethod("http://schemas.microsoft.com/sqlserver/2005/06/30/reporting/reportingservices/ListChildren", _
            RequestNamespace:="http://schemas.microsoft.com/sqlserver/2005/06/30/reporting/reportingservices", _
            ResponseNamespace:="http://schemas.microsoft.com/sqlserver/2005/06/30/reporting/reportingservices", _
            Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function ListChildren(ByVal Item As String, ByVal Recursive As Boolean) As <XmlArray("CatalogItems")> CatalogItem()
            Dim results() As Object = Me.Invoke("ListChildren", New Object() {Item, Recursive})
            Return CType(results(0), CatalogItem())
        End Function

    End Class

    ''' <summary>
    ''' One item of a report server folder.
    ''' </summary>
    <XmlType([Namespace]:="http://schemas.microsoft.com/sqlserver/2005/06/30/reporting/reportingservices")> _
    Partial Public Class CatalogItem
        Public Name As String
        Public Description As String
        Public Type As ItemTypeEnum
    End Class

    <XmlType([Namespace]:="http://schemas.microsoft.com/sqlserver/2005/06/30/reporting/reportingservices")> _
    Public Enum ItemTypeEnum
        Unknown
        Folder
        Report
    End Enum

End Namespace
