' Exposes one SOAP web method that runs the database updates following a mail merge, choosing
' between two update routines on BO_MailMerge by the merge type in the request. The business
' object is created in a Using block, so it is disposed when the method ends, and the request is
' attached to it before either routine runs. Each routine leaves its outcome in the object's own
' response, which is copied into a new response. Any exception from the branch or the routine is
' caught and reported through the same fields. The request class carries identifiers, file names,
' type codes and stored data as plain serializable properties.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.WebService
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' WebService for the Web Service MailMergeService.asmx
''' Contains the function required to perform updates after the mailmerges have been performed.
''' </summary>
''' <remarks></remarks>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the updates after the different mail merges have been performed.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MailMergeService
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the updates after the different mail merges. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function performMailMergeUpdates(ByVal objRequest As mailMergeRequestInfo) As mailMergeResponseInfo

        Dim objResponse As New mailMergeResponseInfo
        ' Using guarantees Dispose on oBO even when the Try below catches an exception.
        Using oBO As New BO_MailMerge

            With oBO

                .mailMergeRequestInfo = objRequest

                Try
                    ' Only the values Letter and PermitLetter take the letter routine; any other
                    ' value, including Nothing, goes to the general routine. If objRequest itself
                    ' is Nothing, this line throws and the Catch reports it.
                    If objRequest.nvMailMerge = "Letter" Or objRequest.nvMailMerge = "PermitLetter" Then
                        .performLetterMailMergeUpdates()
                    Else
                        .performMailMergeUpdates()
                    End If
                    ' Copied after either routine, so both routines must fill
                    ' mailMergeResponseInfo. If it is Nothing, the read throws and the Catch
                    ' handles it.
                    objResponse.ErrorCode = oBO.mailMergeResponseInfo.ErrorCode
                    objResponse.ErrorMessage = oBO.mailMergeResponseInfo.ErrorMessage

                Catch ex As Exception
                    ' Stores the Visual Basic error number for the caught exception, converted to
                    ' text.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try

            End With

        End Using
        Return objResponse

    End Function

End Class

''' <summary>
''' Absent elements leave the integers at 0, dtEventDateTime at Date.MinValue and the strings as
''' Nothing.
''' </summary>
<XmlRoot("mailMergeRequestInfo")> _
Public Class mailMergeRequestInfo

    Private _nvMailMerge As String
    <XmlElement("nvMailMerge")> _
    Public Property nvMailMerge() As String
        Get
            Return _nvMailMerge
        End Get
        Set(ByVal Value As String)
            _nvMailMerge = Value
        End Set
    End Property

    ''' <summary>
    ''' Identifiers are kept as strings, so no numeric conversion happens when they are
    ''' deserialized.
    ''' </summary>
    Private _nvObjectID As String
    <XmlElement("nvObjectID")> _
    Public Property nvObjectID() As String
        Get
            Return _nvObjectID
        End Get
        Set(ByVal value As String)
            _nvObjectID = value
        End Set
    End Property

    Private _nvCorrespondenceID As String
    <XmlElement("nvCorrespondenceID")> _
    Public Property nvCorrespondenceID() As String
        Get
            Return _nvCorrespondenceID
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceID = Value
        End Set
    End Property

    Private _intAttendantId As Integer
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
        End Set
    End Property

    Private _dtEventDateTime As Date
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    Private _nvTecFileName As String
    <XmlElement("nvTecFileName")> _
    Public Property nvTecFileName() As String
        Get
            Return _nvTecFileName
        End Get
        Set(ByVal Value As String)
            _nvTecFileName = Value
        End Set
    End Property

    Private _intOrganisationID As Integer
    <XmlElement("intOrganisationID")> _
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal Value As Integer)
            _intOrganisationID = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer type codes are passed through as given; this class does not check them against each
    ''' other.
    ''' </summary>
    Private _intStoredMIMEType As Integer
    <XmlElement("intStoredMIMEType")> _
    Public Property intStoredMIMEType() As Integer
        Get
            Return _intStoredMIMEType
        End Get
        Set(value As Integer)
            _intStoredMIMEType = value
        End Set
    End Property


    Private _intOutputMIMEType As Integer
    <XmlElement("intOutputMIMEType")> _
    Public Property intOutputMIMEType() As Integer
        Get
            Return _intOutputMIMEType
        End Get
        Set(value As Integer)
            _intOutputMIMEType = value
        End Set
    End Property

    Private _nvOriginalFileName As String
    <XmlElement("nvOriginalFileName")> _
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal Value As String)
            _nvOriginalFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored data travels as a string; this class does not encode or decode it.
    ''' </summary>
    Private _VBStoredData As String
    <XmlElement("VBStoredData")> _
    Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(ByVal Value As String)
            _VBStoredData = Value
        End Set
    End Property

End Class

''' <summary>
''' Has no constructor, so both fields start as Nothing and are omitted from the serialized response
''' when left unset.
''' </summary>
<XmlRoot("mailMergeResponseInfo")> _
Public Class mailMergeResponseInfo

    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

End Class
