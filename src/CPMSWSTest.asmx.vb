Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports MyCPMSInterface

''' <summary>
''' Each web method below takes flat SOAP parameters, copies them into a request object, calls the
''' matching method on a new CPMSPvt, CPMSPermits, CPMSPvt2 or CPMSPermits2 instance, and returns
''' that call's response unchanged. No method catches exceptions, so any failure in the called class
''' or in argument conversion reaches the caller as a SOAP fault. No state is shared between calls.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://tempuri.org/")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class CPMSWSTest
    Inherits System.Web.Services.WebService

    <WebMethod()>
    Public Function GetPVTsTest(ByVal reg As String, ByVal CountryID As Integer, ByVal CategoryID As Integer, ByVal TypeID As String, ByVal IncludeClosed As Boolean, ByVal LocaleID As String) As GetPVTsResponse
        ' A fresh instance is created on every call, so nothing carries over from one request to
        ' the next.
        Dim pvt As New CPMSPvt()
        Dim req As New GetPVTsRequest()
        req.Reg = reg
        req.CountryID = CountryID
        ' The service parameter is named CategoryID, but the request property it fills is
        ' VehicleCategory.
        req.VehicleCategory = CategoryID
        ' TypeID arrives as a string and CInt converts it. "3" becomes 3, and "2.5" becomes 2
        ' because CInt rounds halves to even. An empty or non-numeric value throws
        ' InvalidCastException before GetPVTs is called.
        req.Type = CInt(TypeID)
        req.IncludeClosed = IncludeClosed
        req.LocaleID = LocaleID
        Dim response As GetPVTsResponse = pvt.GetPVTs(req)

        ' Assigning to the function name sets the return value. Nothing checks or changes the
        ' response first.
        GetPVTsTest = response
    End Function

    <WebMethod()> _
    Public Function GetPermitTest(ByVal permitNumber As String, ByVal localeId As String) As GetPermitResponse

        Dim p As New CPMSPermits()
        Dim req As New GetPermitRequest()
        req.PermitNumber = permitNumber
        req.LocaleID = localeId
        Dim response As GetPermitResponse = p.GetPermit(req)

        GetPermitTest = response

    End Function

    <WebMethod()> _
    Public Function GetPermitByRegTest(ByVal reg As String, ByVal CountryID As Integer, ByVal CategoryID As Integer, ByVal TypeID As String, ByVal LocaleID As String) As GetPermitByRegResponse

        Dim p As New CPMSPermits()
        Dim req As New GetPermitByRegRequest()
        req.Reg = reg
        req.CountryID = CountryID
        req.CategoryID = CategoryID
        ' CInt(TypeID) has the same conversion rules as in GetPVTsTest, so a non-numeric TypeID
        ' fails here before any lookup runs.
        req.TypeID = CInt(TypeID)
        req.LocaleID = LocaleID
        Dim response As GetPermitByRegResponse = p.GetPermitByReg(req)

        GetPermitByRegTest = response

    End Function

    <WebMethod()> _
    Public Function RenewPermitTest(ByVal permitNumber As String, ByVal paymentDate As Date, ByVal transactionID As String, ByVal amount As Decimal) As RenewPermitResponse

        Dim p As New CPMSPermits()
        Dim req As New RenewPermitRequest()
        req.permitNumber = permitNumber
        req.paymentDate = paymentDate
        req.transactionID = transactionID
        req.amount = amount

        Dim response As RenewPermitResponse = p.RenewPermit(req)

        RenewPermitTest = response

    End Function

    <WebMethod()> _
    Public Function SearchPVTTest(ByVal ticketNumber As String, ByVal IncludeClosed As Boolean, ByVal locale As String) As SearchPVTResponse

        Dim pvt As New CPMSPvt()
        Dim req As New SearchPVTRequest
        req.TicketNumber = ticketNumber
        req.IncludeClosed = IncludeClosed
        req.Locale = locale

        Dim response As SearchPVTResponse = pvt.SearchPVT(req)

        SearchPVTTest = response


    End Function
    ''' <summary>
    ''' This method matches GetPVTsTest parameter for parameter, but it calls CPMSPvt2.GetPVTs2
    ''' instead of CPMSPvt.GetPVTs.
    ''' </summary>
    <WebMethod()> _
    Public Function GetPVTsTest2(ByVal reg As String, ByVal CountryID As Integer, ByVal CategoryID As Integer, ByVal TypeID As String, ByVal IncludeClosed As Boolean, ByVal LocaleID As String) As GetPVTsResponse
        Dim pvt As New CPMSPvt2()
        Dim req As New GetPVTsRequest()
        req.Reg = reg
        req.CountryID = CountryID
        req.VehicleCategory = CategoryID
        req.Type = CInt(TypeID)
        req.IncludeClosed = IncludeClosed
        req.LocaleID = LocaleID
        Dim response As GetPVTsResponse = pvt.GetPVTs2(req)

        GetPVTsTest2 = response
    End Function

    <WebMethod()> _
    Public Function GetPermitTest2(ByVal permitNumber As String, ByVal localeId As String) As GetPermitResponse

        ' This is the CPMSPermits2 path. It sends the same GetPermitRequest as GetPermitTest.
        Dim p As New CPMSPermits2()
        Dim req As New GetPermitRequest()
        req.PermitNumber = permitNumber
        req.LocaleID = localeId
        Dim response As GetPermitResponse = p.GetPermit2(req)

        GetPermitTest2 = response

    End Function

    <WebMethod()> _
    Public Function GetPermitByRegTest2(ByVal reg As String, ByVal CountryID As Integer, ByVal CategoryID As Integer, ByVal TypeID As String, ByVal LocaleID As String) As GetPermitByRegResponse

        Dim p As New CPMSPermits2()
        Dim req As New GetPermitByRegRequest()
        req.Reg = reg
        req.CountryID = CountryID
        req.CategoryID = CategoryID
        ' TypeID is converted with CInt here too, so the same InvalidCastException occurs on
        ' non-numeric input.
        req.TypeID = CInt(TypeID)
        req.LocaleID = LocaleID
        Dim response As GetPermitByRegResponse = p.GetPermitByReg2(req)

        GetPermitByRegTest2 = response

    End Function

    ''' <summary>
    ''' This method extends RenewPermitTest with a payment identifier and kiosk details.
    ''' kioskPayDateTime stays a string and is passed on unparsed, unlike paymentDate.
    ''' </summary>
    <WebMethod()> _
    Public Function RenewPermitTest2(ByVal permitNumber As String, ByVal paymentDate As Date, ByVal transactionID As String, ByVal amount As Decimal, ByVal paymentIdentifier As String, ByVal kioskID As String, ByVal kioskPayDateTime As String) As RenewPermitResponse

        Dim p As New CPMSPermits2()
        Dim req As New RenewPermitRequest()
        req.permitNumber = permitNumber
        req.paymentDate = paymentDate
        req.transactionID = transactionID
        req.amount = amount
        req.paymentIdentifier = paymentIdentifier
        req.KioskID = kioskID
        req.KioskPayDateTime = kioskPayDateTime

        ' The call goes to RenewPermit2, so RenewPermitRequest must expose the kiosk properties
        ' set above.
        Dim response As RenewPermitResponse = p.RenewPermit2(req)

        RenewPermitTest2 = response

    End Function

    ''' <summary>
    ''' This method matches SearchPVTTest but calls CPMSPvt2.SearchPVT2.
    ''' </summary>
    <WebMethod()> _
    Public Function SearchPVTTest2(ByVal ticketNumber As String, ByVal IncludeClosed As Boolean, ByVal locale As String) As SearchPVTResponse

        Dim pvt As New CPMSPvt2()
        Dim req As New SearchPVTRequest
        req.TicketNumber = ticketNumber
        req.IncludeClosed = IncludeClosed
        req.Locale = locale

        Dim response As SearchPVTResponse = pvt.SearchPVT2(req)

        SearchPVTTest2 = response


    End Function

End Class
