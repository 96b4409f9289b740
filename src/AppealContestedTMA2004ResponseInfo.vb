Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' Holds the appeal-contested result, and with no constructor both fields stay Nothing until set;
''' XmlSerializer then omits those elements instead of writing them empty.
''' </summary>
<XmlRoot("AppealContestedTMA2004ResponseInfo")> _
Public Class AppealContestedTMA2004ResponseInfo

    ''' <summary>
    ''' Codes are text, so numeric codes taken from Err.Number are stored in their string form.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
