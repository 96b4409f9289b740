' Error code and message for a bailiff-instruction result. It has no constructor, so unlike the
' sibling responses both strings start as Nothing until assigned.
Imports System.Xml.Serialization
''' <summary>
''' The XML root name leaves out the Mark prefix that the class name carries.
''' </summary>
<XmlRoot("BailiffInstructionReadyTMA2004ResponseInfo")>
Public Class MarkBailiffInstructionReadyTMA2004ResponseInfo
    Private _ErrorCode As String
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(value As String)
            _ErrorCode = value
        End Set
    End Property
    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
