Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System
Imports System.Data.OleDb
Imports torriZa.BO

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.Web.Services.WebServiceAttribute(Namespace:="http://www.torriza.example/", Description:="This web service contains the functions to perform the updates after the different mail merges have been performed.")> <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MailMergeServiceEx
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Routes on nvMailMerge: "Letter" and "PermitLetter" go to performLetterMailMergeUpdates, and
    ''' every other value goes to performMailMergeUpdates. Either way the reply copies only the
    ''' error code and message the business object leaves behind, or the VB error number and message
    ''' when it throws.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the updates after the different mail merges. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function performMailMergeUpdates(ByVal objRequest As mailMergeExRequestInfo) As mailMergeExResponseInfo

        Dim objResponse As New mailMergeExResponseInfo
        ' Instantiate object of DAC.
        Using objBO As New BO_MailMergeEx
            With objBO
                ' Assigned before the Try and before either update call, since both update methods
                ' take no arguments and get the request only through this property.
                .mailMergeExRequestInfo = objRequest
            End With
            Try
                ' Perform updates for Letter and as well as Permit Letter.
                If objRequest.nvMailMerge = "Letter" Or objRequest.nvMailMerge = "PermitLetter" Then
                    objBO.performLetterMailMergeUpdates()
                Else
                    ' Perform updates for other Mail-Merges.
                    objBO.performMailMergeUpdates()
                End If

                ' Return Success. 
                objResponse.ErrorCode = objBO.mailMergeExResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO.mailMergeExResponseInfo.ErrorMessage

            Catch ex As Exception
                ' In case of error, return specified values.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End Using

        Return objResponse
    End Function
End Class

''' <summary>
''' Reference Class to recieve mail merge request.
''' </summary>
<System.Xml.Serialization.XmlRoot("mailMergeExRequestInfo")> _
Public Class mailMergeExRequestInfo

#Region "  Variables & Properties  "

    ''' <summary>
    ''' Selects the update path in performMailMergeUpdates; only "Letter" and "PermitLetter" are
    ''' treated specially, and any other text, including none, takes the general path.
    ''' </summary>
    Private _nvMailMerge As String
    ''' <summary>
    ''' Identifiers such as nvObjectID, nvCorrespondenceID and nvMessageID are carried as strings,
    ''' so no numeric parsing happens on deserialization.
    ''' </summary>
    Private _nvObjectID As String
    Private _nvCorrespondenceID As String
    Private _intAttendantId As Integer
    ''' <summary>
    ''' Value-type fields (Dates, Integers, Booleans) cannot be Nothing: an element missing from the
    ''' request leaves them at DateTime.MinValue, 0 or False, which the business object cannot tell
    ''' apart from a sent default.
    ''' </summary>
    Private _dtEventDateTime As Date
    Private _nvTecFileName As String
    Private _intOrganisationID As Integer
    Private _intStoredMIMEType As Integer
    Private _intOutputMIMEType As Integer
    Private _nvOriginalFileName As String
    ''' <summary>
    ''' Held as a plain string; this class does no decoding or conversion of it.
    ''' </summary>
    Private _VBStoredData As String
    Private _intMergeStageID As Integer
    Private _intNextStageID As Integer
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _nvDesc As String
    Private _nvStatus As String
    ''' <summary>
    ''' bitPayment, bitCalendarVisible and bitTimeVisible expect XML boolean text such as true,
    ''' false, 1 or 0; any other text makes deserialization of the whole request fail.
    ''' </summary>
    Private _bitPayment As Boolean
    Private _nvOutputFileType As String
    Private _nvMessageID As String
    Private _nvLocaleID As String
    ''' <summary>
    ''' The hearing date arrives in two forms: this text field (element dtCaseHearingDate) and a
    ''' typed Date (element dtCaseHearingDateValue). The two are independent, and nothing in this
    ''' class keeps them consistent.
    ''' </summary>
    Private _dt_CaseHearingDate As String
    Private _dt_CaseHearingDateValue As Date
    Private _bitCalendarVisible As Boolean
    Private _bitTimeVisible As Boolean
    Private _TecDataFile As String
    ''' <summary>
    ''' Exposed as the property and element dtWarrantConfirmed, spelled differently from this field.
    ''' </summary>
    Private _dt_WarrantConfirmed As Date

    <System.Xml.Serialization.XmlElement("TecDataFile")> _
    Public Property TecDataFile() As String
        Get
            Return _TecDataFile
        End Get
        Set(ByVal Value As String)
            _TecDataFile = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dtWarrantConfirmed")> _
    Public Property dtWarrantConfirmed() As Date
        Get
            Return _dt_WarrantConfirmed
        End Get
        Set(ByVal Value As Date)
            _dt_WarrantConfirmed = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvMailMerge")> _
    Public Property nvMailMerge() As String
        Get
            Return _nvMailMerge
        End Get
        Set(ByVal Value As String)
            _nvMailMerge = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvObjectID")> _
    Public Property nvObjectID() As String
        Get
            Return _nvObjectID
        End Get
        Set(ByVal Value As String)
            _nvObjectID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCorrespondenceID")> _
    Public Property nvCorrespondenceID() As String
        Get
            Return _nvCorrespondenceID
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvTecFileName")> _
    Public Property nvTecFileName() As String
        Get
            Return _nvTecFileName
        End Get
        Set(ByVal Value As String)
            _nvTecFileName = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intOrganisationID")> _
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal Value As Integer)
            _intOrganisationID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvOriginalFileName")> _
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal Value As String)
            _nvOriginalFileName = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("VBStoredData")> _
    Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(ByVal Value As String)
            _VBStoredData = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intStoredMIMEType")> _
    Public Property intStoredMIMEType() As Integer
        Get
            Return _intStoredMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intStoredMIMEType = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intOutputMIMEType")> _
    Public Property intOutputMIMEType() As Integer
        Get
            Return _intOutputMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intOutputMIMEType = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intMergeStageID")> _
    Public Property intMergeStageID() As Integer
        Get
            Return _intMergeStageID
        End Get
        Set(ByVal Value As Integer)
            _intMergeStageID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intNextStageID")> _
    Public Property intNextStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(ByVal Value As Integer)
            _intNextStageID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As Integer)
            _intEventDescID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal Value As Boolean)
            _bitPayment = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvOutputFileType")> _
    Public Property nvOutputFileType() As String
        Get
            Return _nvOutputFileType
        End Get
        Set(ByVal Value As String)
            _nvOutputFileType = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvMessageID")> _
    Public Property nvMessageID() As String
        Get
            Return _nvMessageID
        End Get
        Set(ByVal Value As String)
            _nvMessageID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dtCaseHearingDate")> _
    Public Property dtCaseHearingDate() As String
        Get
            Return _dt_CaseHearingDate
        End Get
        Set(ByVal Value As String)
            _dt_CaseHearingDate = Value
        End Set
    End Property

    ''' <summary>
    ''' The property name dt_CaseHearingDateValue differs from the element name
    ''' dtCaseHearingDateValue. Code uses the property name, while the XML uses the element name.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("dtCaseHearingDateValue")> _
    Public Property dt_CaseHearingDateValue() As Date
        Get
            Return _dt_CaseHearingDateValue
        End Get
        Set(ByVal Value As Date)
            _dt_CaseHearingDateValue = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("bitCalendarVisible")> _
    Public Property bitCalendarVisible() As Boolean
        Get
            Return _bitCalendarVisible
        End Get
        Set(ByVal Value As Boolean)
            _bitCalendarVisible = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("bitTimeVisible")> _
    Public Property bitTimeVisible() As Boolean
        Get
            Return _bitTimeVisible
        End Get
        Set(ByVal Value As Boolean)
            _bitTimeVisible = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Reference Class to send mail merge response.
''' </summary>
<System.Xml.Serialization.XmlRoot("mailMergeExResponseInfo")> _
Public Class mailMergeExResponseInfo

#Region "  Variables & Properties  "

    ' Private members must be lower case, while
    ' public variables must be in uppercase.
    Private _ErrorCode As String
    Private _ErrorMessage As String

    ''' <summary>
    ''' No constructor sets these, so unlike addDocumentResponseInfo an unset field stays Nothing
    ''' and XmlSerializer leaves its element out.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

#End Region

End Class
