' Inserts a new permit by calling the stored procedure [dbo].[GTKT_SP_PermitAddNew] with values
' read from _addPermitRequestInfo, and reports the outcome in _addPermitResponseInfo. addPermit
' builds the parameter array and runs it through SqlHelper.ExecuteScalar. It turns the database
' call's success or failure into an ErrorCode and ErrorMessage instead of throwing.
' addPermitSafely runs addPermit under a lock, first filling in a generated permit number through
' AutoGeneratePermitNumber when the request has none. Neither method takes arguments or returns a
' value, so callers must fill the request object before the call and read the response object
' after it.
Imports System.Data
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_Permit : Implements IDisposable

    ''' <summary>
    ''' Add a new permit
    ''' </summary>
    Public Sub addPermit()

        Dim myArrParams() As SqlParameter

        Dim paramsCount As Integer = 35  'don't need StageEndOn param as it is calculated in Sptd
        ' The location parameter is added only for a nonzero ID; otherwise the procedure is called
        ' without it. For example, intLocationID 0 gives 35 slots (indexes 0 to 34), while 7 gives
        ' 36 and fills index 35.
        If _addPermitRequestInfo.intLocationID <> 0 Then
            paramsCount = 36
        End If

        ' ReDim takes an upper bound, not a length, so paramsCount - 1 gives exactly paramsCount
        ' slots.
        ReDim myArrParams(paramsCount - 1)

        myArrParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        myArrParams(0).Value = _addPermitRequestInfo.intAttendantID

        myArrParams(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        myArrParams(1).Value = _addPermitRequestInfo.intOrganisationID

        myArrParams(2) = New SqlParameter("@strPermitNumber", SqlDbType.NVarChar, 50)
        ' An empty or Nothing string is sent as database NULL rather than as an empty string. The
        ' optional text fields below use the same pattern.
        myArrParams(2).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strPermitNumber), SqlString.Null, _addPermitRequestInfo.strPermitNumber)

        myArrParams(3) = New SqlParameter("@intPermitTypeId", SqlDbType.Int)
        myArrParams(3).Value = _addPermitRequestInfo.intPermitTypeId

        myArrParams(4) = New SqlParameter("@intPermitZoneId", SqlDbType.Int)
        myArrParams(4).Value = _addPermitRequestInfo.intPermitZoneId

        myArrParams(5) = New SqlParameter("@dtIssueDate", SqlDbType.DateTime)
        myArrParams(5).Value = _addPermitRequestInfo.dtIssueDate

        myArrParams(6) = New SqlParameter("@dtValidUntil", SqlDbType.DateTime)
        myArrParams(6).Value = _addPermitRequestInfo.dtValidUntil

        myArrParams(7) = New SqlParameter("@dtDOA", SqlDbType.DateTime)
        myArrParams(7).Value = _addPermitRequestInfo.dtDOA

        myArrParams(8) = New SqlParameter("@strSalutation", SqlDbType.NVarChar, 50)
        myArrParams(8).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strSalutation), SqlString.Null, _addPermitRequestInfo.strSalutation)

        myArrParams(9) = New SqlParameter("@strFirstName", SqlDbType.NVarChar, 50)
        myArrParams(9).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strFirstName), SqlString.Null, _addPermitRequestInfo.strFirstName)

        myArrParams(10) = New SqlParameter("@strSurName", SqlDbType.NVarChar, 50)
        myArrParams(10).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strSurName), SqlString.Null, _addPermitRequestInfo.strSurName)

        myArrParams(11) = New SqlParameter("@strBusinessName", SqlDbType.NVarChar, 50)
        myArrParams(11).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strBusinessName), SqlString.Null, _addPermitRequestInfo.strBusinessName)

        myArrParams(12) = New SqlParameter("@strFlatAppNo", SqlDbType.NVarChar, 50)
        myArrParams(12).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strFlatAppNo), SqlString.Null, _addPermitRequestInfo.strFlatAppNo)

        myArrParams(13) = New SqlParameter("@strFlatAppType", SqlDbType.NVarChar, 50)
        myArrParams(13).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strFlatAppType), SqlString.Null, _addPermitRequestInfo.strFlatAppType)

        myArrParams(14) = New SqlParameter("@strHouseNameNo", SqlDbType.NVarChar, 50)
        myArrParams(14).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strHouseNameNo), SqlString.Null, _addPermitRequestInfo.strHouseNameNo)

        myArrParams(15) = New SqlParameter("@strStreetName", SqlDbType.NVarChar, 50)
        myArrParams(15).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strStreetName), SqlString.Null, _addPermitRequestInfo.strStreetName)

        myArrParams(16) = New SqlParameter("@strContactAddr2", SqlDbType.NVarChar, 100)
        myArrParams(16).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strContactAddr2), SqlString.Null, _addPermitRequestInfo.strContactAddr2)

        myArrParams(17) = New SqlParameter("@strContactAddr3", SqlDbType.NVarChar, 100)
        myArrParams(17).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strContactAddr3), SqlString.Null, _addPermitRequestInfo.strContactAddr3)

        myArrParams(18) = New SqlParameter("@strContactAddr4", SqlDbType.NVarChar, 100)
        myArrParams(18).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strContactAddr4), SqlString.Null, _addPermitRequestInfo.strContactAddr4)

        myArrParams(19) = New SqlParameter("@strContactPostCode", SqlDbType.NVarChar, 100)
        myArrParams(19).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strContactPostCode), SqlString.Null, _addPermitRequestInfo.strContactPostCode)

        myArrParams(20) = New SqlParameter("@strContactPhone", SqlDbType.NVarChar, 100)
        myArrParams(20).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strContactPhone), SqlString.Null, _addPermitRequestInfo.strContactPhone)

        myArrParams(21) = New SqlParameter("@strContactMobile", SqlDbType.NVarChar, 100)
        myArrParams(21).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strContactMobile), SqlString.Null, _addPermitRequestInfo.strContactMobile)

        myArrParams(22) = New SqlParameter("@strContactEmail", SqlDbType.NVarChar, 100)
        myArrParams(22).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strContactEmail), SqlString.Null, _addPermitRequestInfo.strContactEmail)

        myArrParams(23) = New SqlParameter("@nvDocumentList", SqlDbType.NVarChar, 1000)
        myArrParams(23).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strDocumentList), SqlString.Null, _addPermitRequestInfo.strDocumentList)

        myArrParams(24) = New SqlParameter("@strNotes", SqlDbType.NText)
        myArrParams(24).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strNotes), SqlString.Null, _addPermitRequestInfo.strNotes)

        myArrParams(25) = New SqlParameter("@intStageId", SqlDbType.Int)
        myArrParams(25).Value = _addPermitRequestInfo.intStageID

        myArrParams(26) = New SqlParameter("@strEventNotes", SqlDbType.NVarChar, 1000)
        myArrParams(26).Value = _addPermitRequestInfo.strEventNotes

        myArrParams(27) = New SqlParameter("@bitOverrideAddressQuota", SqlDbType.Bit)
        myArrParams(27).Value = _addPermitRequestInfo.bitOverrideAddressQuota

        myArrParams(28) = New SqlParameter("@intAddressMatchCount", SqlDbType.Int)
        myArrParams(28).Value = _addPermitRequestInfo.intAddressMatchCount

        myArrParams(29) = New SqlParameter("@strVehicleDetails", SqlDbType.NVarChar, 4000)
        myArrParams(29).Value = IIf(String.IsNullOrEmpty(_addPermitRequestInfo.strVehicleDetails), SqlString.Null, _addPermitRequestInfo.strVehicleDetails)

        myArrParams(30) = New SqlParameter("@monPermitCost", SqlDbType.Money)
        myArrParams(30).Value = _addPermitRequestInfo.monPermitCost

        myArrParams(31) = New SqlParameter("@isAutoRenew", SqlDbType.Bit)
        myArrParams(31).Value = _addPermitRequestInfo.isAutoRenew

        myArrParams(33) = New SqlParameter("@intNoOfVehiclesAdded", SqlDbType.Int)
        myArrParams(33).Value = _addPermitRequestInfo.intNoOfVehiclesAdded

        myArrParams(34) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        myArrParams(34).Value = _addPermitRequestInfo.nvLocaleID

        If _addPermitRequestInfo.intLocationID <> 0 Then
            myArrParams(35) = New SqlParameter("@intLocationId", SqlDbType.Int)
            myArrParams(35).Value = _addPermitRequestInfo.intLocationID
        End If

        Try
            Dim permitId As Integer
            Dim tempResult As String

            Try
                ' The procedure returns a single value of the form "id~message". For example,
                ' "123~text" leaves permitId 123 and ErrorMessage "text".
                tempResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PermitAddNew]", myArrParams)

                ' A result with no "~" fails when index (1) is read, and a Nothing result fails at
                ' Split. Both fall to the general catch below and get code "111".
                permitId = Integer.Parse(tempResult.Split("~"c)(0))
                tempResult = tempResult.Split("~"c)(1).ToString()

                ' "000" is the success code, the same value addPermitSafely checks on the permit
                ' number generator's response.
                _addPermitResponseInfo.ErrorCode = "000"
                _addPermitResponseInfo.ErrorMessage = tempResult
                _addPermitResponseInfo.intPermitId = permitId

            Catch ex As SqlException
                Dim tempStatusId As String = ex.Message

                ' A raised error whose message text is exactly "001" is reported as a duplicate
                ' permit number. Any other SQL error keeps the server's error number as its code
                ' and the server's text as its message.
                If tempStatusId = "001" Then
                    _addPermitResponseInfo.ErrorCode = "001"
                    _addPermitResponseInfo.ErrorMessage = "DuplicatePermitNumber"
                Else
                    _addPermitResponseInfo.ErrorCode = ex.Number
                    _addPermitResponseInfo.ErrorMessage = ex.Message
                End If
            Catch ex As Exception
                ' "111" covers non-SQL failures, such as a malformed result that cannot be split
                ' or parsed.
                _addPermitResponseInfo.ErrorCode = "111"
                _addPermitResponseInfo.ErrorMessage = ex.Message

            End Try

        Finally
            myArrParams = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Add a new permit, generating a permit number first when none is given
    ''' </summary>
    Public Sub addPermitSafely()

        ' Holding _PermitAddLock makes number generation and the insert one step for every caller
        ' that locks the same object, so another such caller cannot run in between.
        SyncLock _PermitAddLock
            Try
                ' A number is generated only when the caller supplied none. Organisation and
                ' attendant are copied into the generator's request, and the generator reports
                ' through _autoGeneratePermitNumberResponseInfo.
                If String.IsNullOrEmpty(_addPermitRequestInfo.strPermitNumber) Then
                    _autoGeneratePermitNumberRequestInfo.intOrganisationID = _addPermitRequestInfo.intOrganisationID
                    _autoGeneratePermitNumberRequestInfo.intAttendantId = _addPermitRequestInfo.intAttendantID
                    Me.AutoGeneratePermitNumber()
                    If _autoGeneratePermitNumberResponseInfo.ErrorCode = "000" Then
                        _addPermitRequestInfo.strPermitNumber = _autoGeneratePermitNumberResponseInfo.strPermitNumber
                    Else
                        ' A failed generation skips the insert entirely and is reported through
                        ' the catch below.
                        Throw New Exception("Cannot Generate Auto Permit Number")
                    End If
                End If

                ' addPermit records its own database errors in _addPermitResponseInfo, so failures
                ' it raises before the call reach the catch below.
                addPermit()
            Catch ex As Exception

                ' An error that is already recorded is not overwritten. VB's = treats a Nothing
                ' string as equal to String.Empty, so an unset code also gets "111" and the
                ' exception text.
                If _addPermitResponseInfo.ErrorCode = String.Empty Then
                    _addPermitResponseInfo.ErrorCode = "111"
                    _addPermitResponseInfo.ErrorMessage = ex.Message
                End If
            End Try
        End SyncLock

    End Sub

End Class

End Namespace
