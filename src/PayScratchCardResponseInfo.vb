Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' Returns the outcome of a scratch card payment as an ErrorCode and ErrorMessage pair.
''' </summary>
<XmlRoot("PayScratchCardResponseInfo")> _
Public Class PayScratchCardResponseInfo

    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves both strings as Nothing until they are set, so an unset property is left out of the
    ''' serialized XML rather than sent empty.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
