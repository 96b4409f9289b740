Imports System.Xml.Serialization
''' <summary>
''' The root element is named UndoPaymentResponseInfo, not after the class, when this type is
''' serialized on its own.
''' </summary>
<XmlRoot("UndoPaymentResponseInfo")>
Public Class UndoLastActionResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Empty strings make both elements always appear in the serialized response, since
    ''' XmlSerializer leaves out Nothing strings.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
