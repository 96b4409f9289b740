' XML-serializable result of the change-of-owner-address operation, holding only an error code and
' an error message, both kept as text.
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

<XmlRoot("ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo")>
Public Class ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    ''' <summary>
    ''' Starting both fields as empty strings means a successful response still serializes ErrorCode
    ''' and ErrorMessage elements, because XmlSerializer leaves out elements whose value is null.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
    ''' <summary>
    ''' Get or Set ErrorCode.
    ''' </summary>
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    ''' <summary>
    ''' Get or Set ErrorMessage.
    ''' </summary>
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
