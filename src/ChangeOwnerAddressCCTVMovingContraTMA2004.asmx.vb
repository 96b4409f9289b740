' Exposes one SOAP web method that hands a change-of-owner-address request to the BO_TicketTMA2004
' business object and reports the outcome. The request is assigned to the BO first, then the BO
' method is called, and its error code and message are copied into a new response. An exception
' from the call is caught and turned into the same two fields, so the caller gets an error
' response rather than a SOAP fault.
Imports System
Imports System.Web
Imports System.Web.Services
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web.HttpContext
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web.Script.Services

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Web.Services.WebServiceAttribute(Namespace:="http://tickets.example/", description:="This web service contains the function to Add Notes  to selected PCN.")>
Public Class ChangeOwnerAddressCCTVMovingContraTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(description:="Web service used to Change Owner Address CCTV Moving Contravention for the PCN selected , that Receives RequestInfo class object who contains required information to ChangeOwnerAddressCCTVMovingContraTMA2004,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function du(ByVal objRequest As ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo) As ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo
        ' Instantiate ResponseInfo class object
        Dim objResponse As New ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo()
        ' Instantiate TicketTMA2004 Layer class
        Dim objBO_TicketTMA2004 As New BO_TicketTMA2004()

        With objBO_TicketTMA2004
            ' Set ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo
            .ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo = objRequest
            Try
                ' Call ChangeOwnerAddressCCTVMovingContraTMA2004 method in BO
                .ChangeOwnerAddressCCTVMovingContraventionTMA2004()

                ' The two values are copied out of the BO's own response object rather than that
                ' object being returned, so the caller always receives the response created above.
                objResponse.ErrorCode = objBO_TicketTMA2004.ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO_TicketTMA2004.ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Err.Number is an Integer set from the caught exception. Assigning it to the
                ' String property stores its text, so 5 becomes "5".
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With

        ' This only drops the local reference; the response already holds its own copies of the
        ' values.
        objBO_TicketTMA2004 = Nothing
        Return objResponse
    End Function

End Class
