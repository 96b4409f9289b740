Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Xml.Serialization

''' <summary>
''' - RESPONSE INFO USED FOR ADD HEARING DATE OPERATION.
''' </summary>
<XmlRoot("AddHearingDateResponseInfo")>
Public Class AddHearingDateResponseInfo
    ''' <summary>
    ''' Without a constructor, both fields start as Nothing, and a Nothing string element is left
    ''' out when serialized. A response whose fields are never assigned therefore carries neither
    ''' element.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    ''' <summary>
    ''' ErrorCode is text so it can carry either the business layer's code or a VB error number
    ''' converted with CStr.
    ''' </summary>
    <XmlElement("ErrorCode")>
    Public Property ErrorCode As String
        Get
            Return (Me._ErrorCode)
        End Get
        Set(value As String)
            Me._ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage As String
        Get
            Return (Me._ErrorMessage)
        End Get
        Set(value As String)
            Me._ErrorMessage = value
        End Set
    End Property

End Class
