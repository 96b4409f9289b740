Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' Web service to add the photo for selected ticket 
''' </summary>
''' <remarks></remarks>
<WebService(Namespace:="http://tickets.example/", Description:="This web service contains the function to add the photo for selected ticket.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AddPhoto
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Addphoto web service Method is used to add the photo for selected ticket. 
    ''' </summary>
    ''' <param name="objRequest"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <WebMethod(Description:="AddPhoto Web service method to add photograph for selected ticket , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function AddPhoto(ByVal objRequest As addPhotoRequestInfo) As addPhotoResponseInfo

        '' Create the reponse information class with specific error code and Error Message.
        Dim objResponse As New addPhotoResponseInfo
        Dim objBOTicket As New torriZa.BO.BO_Ticket
        With objBOTicket
            .addPhotoRequestInfo = objRequest
            Try
                .AddPhoto()
                objResponse.ErrorCode = objBOTicket.addPhotoResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOTicket.addPhotoResponseInfo.ErrorMessage
            Catch ex As Exception
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With
        objBOTicket = Nothing
        AddPhoto = objResponse

    End Function


End Class

''' <summary>
''' class to Add photo for selected ticket 
''' </summary>
''' <remarks></remarks>
<XmlRootAttribute("addPhotoResponseInfo")> _
Public Class addPhotoResponseInfo

#Region "Member Data"
    Private _ErrorCode As String
    Private _ErrorMessage As String
#End Region
#Region "Public Property Members"
    ''' <summary>
    ''' Error data in case, if an error occurs.dError Code property to send back the error data to user
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    ''' <summary>
    ''' Error data in case, if an error occurs.Error Message property to send back the error data to user.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property
#End Region
#Region "Constructor Code"
    Public Sub New()
        MyBase.New()
        'Constructor code. 
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
#End Region
End Class
