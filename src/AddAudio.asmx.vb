Imports System.Web.Services
Imports System.ComponentModel
Imports System.Web
Imports torriZa.BO

''' <summary>
''' This web service contains the function to add the Audio File for selected ticket.
''' </summary>
''' <remarks></remarks>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to add the Audio File for selected ticket.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AddAudio
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' AddAudio Web service method to add Audiograph for selected ticket , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.
    ''' </summary>
    ''' <param name="objRequest">Request object</param>
    ''' <returns>Response object</returns>
    ''' <remarks></remarks>

    <WebMethod(Description:="AddAudio Web service method to add Audiograph for selected ticket , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function AddAudio(ByVal objRequest As addAudioRequestInfo) As addAudioResponseInfo

        ' The reply is built here and filled by copying values into it, so the caller never
        ' receives the business object's own response instance.
        Dim AddAudioRestofirstresp As New addAudioResponseInfo
        ' A new business object is created for each call. The request reaches it through a
        ' property rather than a parameter, so no ticket state carries over between calls.
        Dim objBO_Ticket As New BO_Ticket

        With objBO_Ticket
            ' This assignment must come before AddAudio runs. That call takes no arguments, so
            ' this property is its only source for the ticket, attendant, attachment and locale
            ' values.
            .addAudioRequestInfo = objRequest
            Try

                ' On a normal return, only ErrorCode and ErrorMessage are copied from the business
                ' object's addAudioResponseInfo into the reply.
                .AddAudio()
                AddAudioRestofirstresp.ErrorCode = objBO_Ticket.addAudioResponseInfo.ErrorCode
                AddAudioRestofirstresp.ErrorMessage = objBO_Ticket.addAudioResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Any exception from the business call, or from reading its response, ends up
                ' here. The Visual Basic Err number is stored as text in ErrorCode and the
                ' exception message in ErrorMessage, so the caller gets an ordinary reply instead
                ' of a SOAP fault.
                AddAudioRestofirstresp.ErrorCode = Err.Number
                AddAudioRestofirstresp.ErrorMessage = ex.Message
            End Try

        End With

        ' This only drops the local reference. The reply already holds the copied strings, so
        ' returning it does not depend on the business object.
        objBO_Ticket = Nothing

        Return AddAudioRestofirstresp

    End Function
End Class

''' <summary>
''' Defines the serialized reply: a root element addAudioResponseInfo with ErrorCode and
''' ErrorMessage child elements.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute(ElementName:="addAudioResponseInfo")> _
Public Class addAudioResponseInfo

    Private _ErrorCode As String

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set(ByVal value As String)
            Me._ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set(ByVal value As String)
            Me._ErrorMessage = value
        End Set
    End Property
    ''' <summary>
    ''' Both strings start empty. XmlSerializer leaves out a string element whose value is Nothing,
    ''' so this keeps both elements present when nothing overwrites them.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class
''' <summary>
''' Request payload deserialized from the SOAP body, with element names exactly matching the
''' property names. An element the caller leaves out keeps its type default: 0 for the IDs, Nothing
''' for the strings and Date.MinValue for dtEventDateTime.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute(ElementName:="addAudioRequestInfo")> _
Public Class addAudioRequestInfo
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intStageID As Integer
    Private _dtEventDateTime As Date
    Private _intReasonID As Integer
    ''' <summary>
    ''' The attachment is typed as a string, not a byte array, so the audio content reaches the
    ''' business object as text in whatever encoding the client chose.
    ''' </summary>
    Private _binAttachment As String
    Private _ntxtTextDesc As String
    Private _nvOriginalFileName As String
    Private _nvLocaleID As String
    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return Me._intTicketID
        End Get
        Set(ByVal value As Integer)
            Me._intTicketID = value
        End Set
    End Property

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set(ByVal value As Integer)
            Me._intAttendantID = value
        End Set
    End Property

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set(ByVal value As Integer)
            Me._intStageID = value
        End Set
    End Property

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return Me._dtEventDateTime
        End Get
        Set(ByVal value As Date)
            Me._dtEventDateTime = value
        End Set
    End Property

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return Me._intReasonID
        End Get
        Set(ByVal value As Integer)
            Me._intReasonID = value
        End Set
    End Property

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="binAttachment")> _
    Public Property binAttachment() As String
        Get
            Return Me._binAttachment
        End Get
        Set(ByVal value As String)
            Me._binAttachment = value
        End Set
    End Property

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="ntxtTextDesc")> _
    Public Property ntxtTextDesc() As String
        Get
            Return Me._ntxtTextDesc
        End Get
        Set(ByVal value As String)
            Me._ntxtTextDesc = value
        End Set
    End Property

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="nvOriginalFileName")> _
    Public Property nvOriginalFileName() As String
        Get
            Return Me._nvOriginalFileName
        End Get
        Set(ByVal value As String)
            Me._nvOriginalFileName = value
        End Set
    End Property

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set(ByVal value As String)
            Me._nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer needs a parameterless constructor to create the object before it sets
    ''' properties. It assigns nothing, so the defaults described above apply.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
