' Looks up permits for a vehicle by plate, country, category and type, reads a permit's renewal
' start and end dates, and records a permit grace period, all through stored procedures run by
' SqlHelper. GetPermitByReg runs a second procedure for each search row to get its renewal fee,
' works out the renewable and payment flags from that fee, and drops rows of permit type 446.
' HHGetPermitByReg runs the same search with an extra operation value and copies each row across
' without those steps. Both report 701/INFO when their list has entries and 702/ERROR when it is
' empty. AddPermitGracePeriod works on instance state: the caller sets the request info field
' first, then calls it, then reads the response info field.
Imports System.Data.SqlClient
Imports torriZa.DAL
Namespace BO
Partial Public Class BO_Permit
    Implements IDisposable

    ''' <summary>
    ''' Returns a response whose PermitList holds one Permit per search row, except rows whose
    ''' int_PermitTypeID is 446, with each permit's renewal fee filled in from
    ''' GTKT_SP_PermitPaymentCalculation_Renew.
    ''' </summary>
    Public Function GetPermitByReg(ByVal objRequest As GetPermitByRegRequest) As GetPermitByRegResponse

        Dim objResponse As New GetPermitByRegResponse
        Dim reasonPermit As Boolean = True
        Dim objParameters As SqlParameter() = New SqlParameter(5) {}
        objParameters(0) = New SqlParameter("@nv_VehicleReg", SqlDbType.NVarChar, 20)
        objParameters(0).Value = objRequest.Reg
        objParameters(1) = New SqlParameter("@intVehicleCountryID", SqlDbType.BigInt)
        objParameters(1).Value = objRequest.CountryID
        objParameters(2) = New SqlParameter("@intVehicleCategoryID", SqlDbType.BigInt)
        objParameters(2).Value = objRequest.CategoryID
        objParameters(3) = New SqlParameter("@intVehicleTypeID", SqlDbType.BigInt)
        objParameters(3).Value = objRequest.TypeID
        objParameters(4) = New SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)
        objParameters(4).Value = objRequest.LocaleID

        ' There is no Catch, so database errors and conversion errors reach the caller, such as a
        ' DBNull in any column read with CStr, CInt or CBool; the Finally only drops the parameter
        ' array.
        Try
            Using _DR As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_SearchPermitsByPlateDetails", objParameters)
                Do While _DR.Read()
                    ' Reset on every row so that excluding one row does not also exclude the rows
                    ' after it.
                    reasonPermit = True
                    Dim objPermit As New Permit
                    objPermit.PermitNumber = CStr(_DR("nv_PermitNumber"))
                    objPermit.PermitType = CStr(_DR("nv_PermitTypeName"))
                    objPermit.DateIssued = CType(_DR("dt_DateIssued"), Date)
                    objPermit.DateValidUntil = CType(_DR("dt_ValidUntil"), Date)
                    objPermit.stage = CStr(_DR("nv_StageName"))
                    objPermit.zone = CStr(_DR("nv_zoneName"))
                    objPermit.renewable = CBool(_DR("bit_Renewable"))
                    ' These three values drive the fee lookup and the flag rules below but are not
                    ' stored on the Permit.
                    Dim PermitID As Integer = CInt(_DR("int_PermitID"))
                    Dim processPayment As Boolean = CBool(_DR("bit_processPayment"))
                    Dim permitType As Integer = CInt(_DR("int_PermitTypeID"))

                    ' Built again for each row because each row has its own permit ID.
                    Dim opParameters As SqlParameter() = New SqlParameter(14) {}
                    opParameters(0) = New SqlParameter("@nvOperation", SqlDbType.BigInt)
                    opParameters(0).Value = "GetRenewPermitCalculation"
                    opParameters(1) = New SqlParameter("@intPermitID", SqlDbType.BigInt)
                    opParameters(1).Value = PermitID
                    opParameters(2) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
                    opParameters(2).Value = objRequest.LocaleID

                    ' Only the first row of the fee result is read; if the procedure returns no
                    ' row, renewalFees keeps the value the new Permit started with.
                    Using _DR1 As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_PermitPaymentCalculation_Renew", opParameters)
                        If _DR1.Read() Then
                            objPermit.renewalFees = CDec(_DR1("monTotalPayment"))
                        End If
                    End Using

                    ' A fee above zero means payment is needed; for example, a monTotalPayment of
                    ' 25.00 gives processPayment True. With a zero fee, a row whose
                    ' bit_processPayment is 1 becomes not renewable with no payment; a row whose
                    ' bit_processPayment is 0 keeps its renewable value, and processPayment is not
                    ' set here.
                    If objPermit.renewalFees > 0 Then
                        objPermit.processPayment = True
                    Else
                        'if payment and renewal fees are zero
                        If processPayment = True Then
                            'permit not renewable
                            objPermit.renewable = False
                            objPermit.processPayment = False
                        End If
                    End If

                    ' Runs after the fee rules so that a permit that cannot be renewed never asks
                    ' for payment; for example, a fee of 25.00 with bit_Renewable 0 first sets
                    ' processPayment True, and this step clears it.
                    If objPermit.renewable = False Then
                        objPermit.processPayment = False
                    End If

                    ' Rows of this type are still read and priced but are left out of the list.
                    If permitType = 446 Then
                        reasonPermit = False

                    End If

                    If reasonPermit = True Then
                        objResponse.PermitList.Add(objPermit)
                    End If

                Loop
            End Using

            ' The code depends on the list that was kept, not on the rows that were read, so a
            ' search whose rows are all type 446 still returns 702.
            If objResponse.PermitList.Count > 0 Then
                objResponse.ResponseCode = CStr(701)
                objResponse.ResponseLevel = "INFO"
                objResponse.ResponseMessage = "Record found"
            Else
                objResponse.ResponseCode = CStr(702)
                objResponse.ResponseLevel = "ERROR"
                objResponse.ResponseMessage = "No Record Found"
            End If
        Finally
            objParameters = Nothing
        End Try

        Return objResponse

    End Function

    ''' <summary>
    ''' Runs the same plate search as GetPermitByReg and also passes the request's operation value;
    ''' it makes no fee lookup, keeps every row, and returns HHPermit items with the stage ID and
    ''' grace period in place of fees and flags.
    ''' </summary>
    Public Function HHGetPermitByReg(ByVal objRequest As HHGetPermitByRegRequest) As HHGetPermitByRegResponse
        Dim objResponse As New HHGetPermitByRegResponse
        Dim objParameters As SqlParameter() = New SqlParameter(5) {}
        objParameters(0) = New SqlParameter("@nv_VehicleReg", SqlDbType.NVarChar, 20)
        objParameters(0).Value = objRequest.plateNumber
        objParameters(1) = New SqlParameter("@intVehicleCountryID", SqlDbType.BigInt)
        objParameters(1).Value = objRequest.vehicleCountryID
        objParameters(2) = New SqlParameter("@intVehicleCategoryID", SqlDbType.BigInt)
        objParameters(2).Value = objRequest.vehicleCategoryID
        objParameters(3) = New SqlParameter("@intVehicleTypeID", SqlDbType.BigInt)
        objParameters(3).Value = objRequest.vehicleTypeID
        objParameters(4) = New SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)
        objParameters(4).Value = objRequest.locale
        objParameters(5) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 200)
        objParameters(5).Value = objRequest.operation
        Try
            Using _DR As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_SearchPermitsByPlateDetails", objParameters)
                Do While _DR.Read()
                    Dim objPermit As New HHPermit
                    objPermit.permitNumber = CStr(_DR("nv_PermitNumber"))
                    objPermit.permitType = CStr(_DR("nv_PermitTypeName"))
                    objPermit.dateIssued = CType(_DR("dt_DateIssued"), Date)
                    objPermit.dateValidUntil = CType(_DR("dt_ValidUntil"), Date)
                    objPermit.stage = CStr(_DR("nv_StageName"))
                    objPermit.stageID = CInt(_DR("int_StageID"))
                    objPermit.zone = CStr(_DR("nv_zoneName"))
                    ' The integer grace period column is stored as text; a DBNull here throws, and
                    ' the exception reaches the caller.
                    objPermit.gracePeriod = CStr(_DR("int_GracePeriod"))
                    objResponse.HHPermitList.Add(objPermit)
                Loop
            End Using

            If objResponse.HHPermitList.Count > 0 Then
                objResponse.ResponseCode = CStr(701)
                objResponse.ResponseLevel = "INFO"
                objResponse.ResponseMessage = "Record found"
            Else
                objResponse.ResponseCode = CStr(702)
                objResponse.ResponseLevel = "ERROR"
                objResponse.ResponseMessage = "No Record Found"
            End If
        Finally
            objParameters = Nothing
        End Try

        Return objResponse

    End Function

    ''' <summary>
    ''' Pairs a permit's renewal start with its valid-until date; the default value holds
    ''' DateTime.MinValue in both fields.
    ''' </summary>
    Public Structure RenewalDates
        Public startDate As DateTime
        Public endDate As DateTime

        Public Sub New(startDate As DateTime, endDate As DateTime)
            Me.startDate = startDate
            Me.endDate = endDate
        End Sub
    End Structure

    ''' <summary>
    ''' Returns RenewalStart and ValidUntil from the first row for the permit. Any exception is
    ''' caught and the default RenewalDates is returned. That includes the case of no row, because
    ''' reading a column after Read returns False throws. A caller therefore sees a failure only as
    ''' both dates set to DateTime.MinValue.
    ''' </summary>
    Public Function getPermitRenewDate(intPermitID As Integer) As RenewalDates
        Dim objParameters = New SqlParameter(1) {}
        objParameters(0) = New SqlParameter("@int_PermitID", SqlDbType.BigInt)
        objParameters(0).Value = intPermitID

        Dim objResponce As New RenewalDates

        Try
            Using objDR As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PermitRenewalStartEnd]", objParameters)
                objDR.Read()
                objResponce = New RenewalDates(CType(objDR("RenewalStart"), Date), CType(objDR("ValidUntil"), Date))
            End Using
        Catch ex As Exception

        End Try

        Return objResponce

    End Function

    ''' <summary>
    ''' Takes no arguments and returns nothing, so _EditPermitGracePeriodRequestInfo must be set
    ''' before the call and _EditPermitGracePeriodResponseInfo read after it. The parameters are
    ''' built before the Try, so an unset request info throws to the caller and does not become an
    ''' error code.
    ''' </summary>
    Public Sub AddPermitGracePeriod()
        Dim objParams As SqlParameter() = New SqlParameter(8) {}
        objParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        objParams(0).Value = _EditPermitGracePeriodRequestInfo.intAttendantID
        objParams(1) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 1000)
        objParams(1).Value = _EditPermitGracePeriodRequestInfo.strDescCol
        objParams(2) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        objParams(2).Value = _EditPermitGracePeriodRequestInfo.intEventTypeID
        objParams(3) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        objParams(3).Value = _EditPermitGracePeriodRequestInfo.intEventDescID
        objParams(4) = New SqlParameter("@intGracePeriod", SqlDbType.Int)
        objParams(4).Value = _EditPermitGracePeriodRequestInfo.intGracePeriod
        objParams(5) = New SqlParameter("@dtEffectiveDate", SqlDbType.DateTime)
        objParams(5).Value = _EditPermitGracePeriodRequestInfo.dtEffectiveDate
        objParams(6) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        objParams(6).Value = _EditPermitGracePeriodRequestInfo.intOrganisationID
        objParams(7) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        objParams(7).Value = _EditPermitGracePeriodRequestInfo.strStatus
        objParams(8) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        objParams(8).Value = _EditPermitGracePeriodRequestInfo.nvLocaleID
        Try
            ' Created inside the Try before the procedure runs, so every Catch below has an object
            ' to fill; each call replaces the result of the previous call.
            _EditPermitGracePeriodResponseInfo = New EditPermitGracePeriodResponseInfo()
            ' The procedure's scalar result becomes the success message under code 000.
            Dim strOutput As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddPermitGracePeriod]", objParams), String)
            _EditPermitGracePeriodResponseInfo.ErrorCode = "000"
            _EditPermitGracePeriodResponseInfo.ErrorMessage = strOutput
        Catch ex As SqlException
            Dim str As String
            str = ex.Message
            ' A SqlException whose message is exactly 001 becomes code 001 with a fixed text about
            ' the order of effective dates. Any other SQL error uses its Number as the code, so a
            ' Number of 50000 becomes the string 50000.
            If str = "001" Then
                _EditPermitGracePeriodResponseInfo.ErrorCode = "001"
                _EditPermitGracePeriodResponseInfo.ErrorMessage = "This action has failed as the effective date must be later than the effective date for the previous grace period."
            Else
                _EditPermitGracePeriodResponseInfo.ErrorCode = CStr(ex.Number)
                _EditPermitGracePeriodResponseInfo.ErrorMessage = ex.Message
            End If

        Catch Exp As Exception
            ' Any other exception gets code 111 and carries its own message.
            _EditPermitGracePeriodResponseInfo.ErrorCode = "111"
            _EditPermitGracePeriodResponseInfo.ErrorMessage = Exp.Message
        Finally
            objParams = Nothing
        End Try
    End Sub
    ' Dispose method to release resources
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only sets the disposed flag; the disposing argument is not checked, so both call paths
        ' do the same thing.
        disposedValue = True
        ' Release other objects this class uses.
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Tell the garbage collector not to call the finalizer.
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
