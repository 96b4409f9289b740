Imports Microsoft.VisualBasic
Imports System
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Returns the outcome of the action as an ErrorCode and ErrorMessage pair, serialized under an
''' XmlRoot name that differs from the class name.
''' </summary>
<XmlRoot("MarkAppealAcceptanceReadyReadyTMA2004ResponseInfo")> _
Public Class MarkAppealAcceptanceReadyTMA2004ResponseInfo

    Dim _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property
    Dim _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property
    ''' <summary>
    ''' Both properties start as empty strings rather than Nothing, so an unset value serializes as
    ''' an empty element.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
