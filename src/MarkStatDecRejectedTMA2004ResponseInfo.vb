Imports Microsoft.VisualBasic
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Carries the ErrorCode and ErrorMessage returned by the Stat Dec rejection operation.
''' </summary>
<XmlRoot("MarkStatDecRejectedTMA2004ResponseInfo")> _
Public Class MarkStatDecRejectedTMA2004ResponseInfo

    Dim _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    Dim _ErrorMessage As String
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
    ''' Leaves both properties as Nothing until they are set, unlike the appeal response, which
    ''' starts them as empty strings. XmlSerializer leaves Nothing strings out of its output.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
