Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports Microsoft.VisualBasic


<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to add the Audio File for selected ticket.")> _
Public Class RecordPhoneCallVisit
    Inherits System.Web.Services.WebService

#Region "record phone call or visit for selected ticket"
    ''' <summary>
    ''' Inside this class the bare name Err resolves to this property rather than to the
    ''' Microsoft.VisualBasic Err object, because class members are found before imported module
    ''' members.
    ''' </summary>
    Private _Err As Object
    Public Property Err() As Object
        Get
            Return _Err
        End Get
        Set(value As Object)
            _Err = value
        End Set
    End Property

    <WebMethod(Description:="RecordPhoneCallVisit Web service method to record phone call or visit for selected ticket , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function RecordPhoneCallVisit(ByVal objRequest As RecordPhoneCallVisitRequestInfo) As RecordPhoneCallVisitResponseInfo
        ' Created first so the same object is returned whether the business call succeeds or
        ' throws.
        Dim objRecordPhoneCallVisitResponseInfo As New RecordPhoneCallVisitResponseInfo()
        Dim objBOObject As New torriZa.BO.BO_Object
        With objBOObject
            ' Assigned before the Try, so an exception here leaves the web method as a SOAP fault
            ' instead of filling the response.
            .RecordPhoneCallVisitRequestInfo = objRequest
            Try
                .RecordPhoneCallVisit()
                ' On success the result is copied field by field from the business object's own
                ' response.
                objRecordPhoneCallVisitResponseInfo.ErrorCode = objBOObject.RecordPhoneCallVisitResponseInfo.ErrorCode
                objRecordPhoneCallVisitResponseInfo.ErrorMessage = objBOObject.RecordPhoneCallVisitResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Qualified with Information because a bare Err here would mean the Object
                ' property above, not the error record of the caught exception; its Number is
                ' stored as text.
                objRecordPhoneCallVisitResponseInfo.ErrorCode = Information.Err.Number
                objRecordPhoneCallVisitResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBOObject = Nothing
        Return objRecordPhoneCallVisitResponseInfo
    End Function
#End Region

End Class
