' Holds one company as a data row and adds a company logo that is kept beside the row in a
' clsAttachmentData. The constructors find the company's row in the list from
' CompanyAdmin.GetCompanyListDT, or start a new row from that table. The default indexer diverts
' the "Attachment" key to the logo: it loads the logo lazily from the CompanyLogo attachments and
' sends every other key to the base row. LoadFromFile and Save shrink tall images and record notes
' in Errors. Save writes the row through CompanyAdmin first, then stores the logo as an attachment
' row keyed by the resulting CompanyID.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports System.Reflection

Public Class clsCompany
    Inherits clsDataRowStore

#Region "Constructor"

    Private _userID As Integer
    Public Property UserID() As Integer
        Get
            Return _userID
        End Get
        Private Set(ByVal value As Integer)
            _userID = value
        End Set
    End Property

    Private _companyID As Integer? = 0
    Private _companyAdmin As clsCompanyAdmin = Nothing
    Public Sub New()
        ' With no current user, the If yields Integer's default, so UserID is 0. The company ID is
        ' 0, which matches no row and produces a new row.
        Me.New(If(SystemGlobals.myUser Is Nothing, Nothing, SystemGlobals.myUser.UserID), 0)
    End Sub
    Public Sub New(ByVal companyID As Integer)
        Me.New(If(SystemGlobals.myUser Is Nothing, Nothing, SystemGlobals.myUser.UserID), companyID)
    End Sub
    Public Sub New(ByVal userID As Integer, ByVal companyID As Integer)
        Me.UserID = userID
        _companyID = companyID
        ' Looks in the list visible to UserID, excluding hidden companies. When no row has this
        ' ID, DataStore becomes a new detached row of that table, so it has the list's columns and
        ' the Hide default set there.
        With CompanyAdmin.GetCompanyListDT(False)
            ' Builds a filter such as "CompanyID = 12" from the integer.
            Dim drr() As DataRow = .Select("CompanyID = " & companyID.ToString)
            If drr.Count > 0 Then
                DataStore = drr(0)
            Else
                DataStore = .NewRow()
            End If
        End With
    End Sub
    Public Sub New(ByVal userID As Integer, ByVal dataRow As DataRow)
        Me.UserID = userID
        DataStore = dataRow
        ' Takes the ID from the supplied row itself instead of looking it up.
        _companyID = DirectCast(Me("CompanyID"), Integer?)
    End Sub

    Public Property Attachment() As Byte()
        Get
            ' Goes through Me(...), so it reaches the overridden indexer and its lazy logo loading
            ' rather than a row column.
            Return DirectCast(Me("Attachment"), Byte())
        End Get
        Set(ByVal value As Byte())
            Me("Attachment") = value
        End Set
    End Property

    Default Public Overloads Property Item(ByVal index As String) As Object
        Get
            Select Case index
                Case "Attachment"
                    ' Loads at most once: only when nothing is cached yet and the row already has
                    ' a CompanyID. The first CompanyLogo attachment row supplies the bytes and the
                    ' file name.
                    If _attachmentData Is Nothing AndAlso Not IsNull(MyBase.Item("CompanyID")) Then
                        Dim attachmentsDA As New clsAttachment(UserID)
                        Dim dtAttachments As DataTable = attachmentsDA.GetAttachments(SystemGlobals.eAttachmentSource.CompanyLogo, CInt(MyBase.Item("CompanyID")))
                        If dtAttachments.Rows.Count > 0 Then
                            Dim attachment() As Byte = CType(dtAttachments.Rows(0)("Attachment"), Byte())
                            _attachmentData = New clsAttachmentData(attachment)
                            _attachmentData.FileName = CStr(dtAttachments.Rows(0)("AttachmentFileName"))
                        End If
                    End If
                    ' With no logo, the getter returns an empty array, never Nothing.
                    If _attachmentData Is Nothing Then
                        Return New Byte() {}
                    Else
                        Return _attachmentData.Bytes
                    End If
                Case Else
                    Return MyBase.Item(index)
            End Select

        End Get
        Set(ByVal value As Object)
            Select Case index
                Case "Attachment"
                    Dim bytes() As Byte = DirectCast(value, Byte())
                    ' Only replaces the cached logo. Nothing reaches the database until Save
                    ' writes it as an attachment row.
                    _attachmentData = New clsAttachmentData(bytes)
                Case Else
                    MyBase.Item(index) = value
            End Select
        End Set
    End Property

    Public ReadOnly Property CompanyID() As Integer
        Get
            ' A missing ID reads as 0.
            Return _companyID.GetValueOrDefault
        End Get
    End Property

    Public ReadOnly Property CompanyAdmin() As clsCompanyAdmin
        Get
            ' Created on first use and bound to the UserID current at that moment. The
            ' constructors that look up a company ID touch it, so it exists after they finish.
            If _companyAdmin Is Nothing Then
                _companyAdmin = New clsCompanyAdmin(UserID)
            End If
            Return _companyAdmin
        End Get
    End Property

#End Region

#Region "Properties"
    Public ReadOnly Property CompanyName() As String
        Get
            Return CStr(Me("CompanyName"))
        End Get
    End Property

    Private _hasBeenResized As Boolean = False
    ''' <summary>
    ''' Set to True once LoadFromFile or Save has replaced a tall image with its thumbnail; nothing
    ''' here resets it.
    ''' </summary>
    Public ReadOnly Property HasBeenResized() As Boolean
        Get
            Return _hasBeenResized
        End Get
    End Property

#End Region

#Region "Attachments"

    Private _attachmentData As clsAttachmentData
    ''' <summary>
    ''' LoadFromFile and Validate reset this to Nothing and AddError recreates it on demand, so
    ''' Nothing means no messages since the last reset. Save does not reset it.
    ''' </summary>
    Public Property Errors() As List(Of Exception)
        Get
            Return _Errors
        End Get
        Set(ByVal value As List(Of Exception))
            _Errors = value
        End Set
    End Property

    Public Function LoadFromFile(ByVal filename As String) As Boolean
        Errors = Nothing
        Try
            Dim attachmentData As New clsAttachmentData(filename, True)
            If Not attachmentData.IsImage Then
                AddError(New IO.IOException("File is not an image"))
                Return False
            End If
            ' Any image taller than 150 is replaced by the output of ImageThumbnail called with
            ' 150. The "Image has been resized" note is added while the load still succeeds and
            ' returns True.
            If attachmentData.ImageContent.Height > 150 Then
                attachmentData.Bytes = attachmentData.ImageThumbnail(0, 150, 0, 0, 0, 0)
                _hasBeenResized = True
                AddError(New Exception("Image has been resized"))
            End If
            ' Stored only when the load succeeds, so a failed load keeps any earlier logo.
            Me._attachmentData = attachmentData
            Return True
        Catch ex As Exception
            AddError(ex)
            Return False
        End Try
    End Function

    Private _Errors As List(Of Exception)
    Private Sub AddError(ByVal ex As Exception)
        If _Errors Is Nothing Then _Errors = New List(Of Exception)
        _Errors.Add(ex)
    End Sub

#End Region

#Region "Validate"

    Public Function Validate() As Boolean
        Dim IsValid As Boolean = False

        Try
            Errors = Nothing
            ' A DBNull or empty name adds a message to Errors. The return value is True whenever
            ' this check finishes without an exception, so callers must read Errors to learn
            ' whether the name was blank.
            If IsNull(Me("CompanyName")) OrElse CStr(Me("CompanyName")) = "" Then AddError(New Exception("CompanyName cannot be left blank"))

            IsValid = True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCompany Validate", eErrorLevel.Low, "", False, 0)
        End Try

        Return IsValid
    End Function

#End Region

#Region "Save"

    Public Function Save() As Boolean
        Try
            ' The row is saved first so that a new company receives its CompanyID before the logo
            ' row is keyed by it.
            If CompanyAdmin.Save(DataStore) Then
                If Not IsNull(Me("CompanyID")) Then _companyID = CInt(Me("CompanyID"))
                Dim attachmentID As Integer? = Nothing
                If Not IsNull(Me("AttachmentID")) Then attachmentID = CInt(Me("AttachmentID"))

                If Me._attachmentData IsNot Nothing Then
                    Dim attachmentsDA As New clsAttachment(UserID)
                    ' An existing logo row for this company is overwritten in place; otherwise one
                    ' new row is appended. Either way, this call never adds a second logo row.
                    Dim dtAttachments As DataTable = attachmentsDA.GetAttachments(SystemGlobals.eAttachmentSource.CompanyLogo, CInt(Me("CompanyID")))
                    ' Repeats the height check for logos set through the indexer, which bypasses
                    ' LoadFromFile.
                    If _attachmentData.ImageContent.Height > 150 Then
                        _attachmentData.Bytes = _attachmentData.ImageThumbnail(0, 150, 0, 0, 0, 0)
                        _hasBeenResized = True
                        AddError(New Exception("Image has been resized"))
                    End If

                    Dim attachment() As Byte = _attachmentData.Bytes
                    Dim attachmentFileName As String = _attachmentData.Info.Name

                    Dim dr As DataRow
                    If dtAttachments.Rows.Count = 0 Then
                        dr = dtAttachments.NewRow
                    Else
                        dr = dtAttachments.Rows(0)
                    End If
                    dr("AttachmentTitle") = attachmentFileName
                    dr("AttachmentFileName") = attachmentFileName
                    dr("Attachment") = attachment
                    dr("SourceObjectID") = Me("CompanyID")
                    If dtAttachments.Rows.Count = 0 Then dtAttachments.Rows.Add(dr)

                    attachmentsDA.SaveAttachments(dtAttachments)
                    ' Copies the first attachment row's AttachmentID into the company row in
                    ' memory only, because the row was already saved above.
                    If dtAttachments.Rows.Count > 0 Then Me("AttachmentID") = dtAttachments.Rows(0)("AttachmentID")
                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium, "", False, 0)
            Return False
        End Try
    End Function

#End Region

End Class
