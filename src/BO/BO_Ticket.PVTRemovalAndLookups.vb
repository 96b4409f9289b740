' Runs ticket stored procedures and maps their results into request and response objects. It
' records proof of vehicle ownership, changes a ticket's removal stage, searches tickets for
' handheld and registration lookups, resolves a ticket number to its ID, loads payment processor
' details into fields, and returns a ticket's photographs as Base64 text. AddProofOfOwnership and
' ChangePVTRemovalStage read their input from request members of the class and write to response
' members, so callers fill the request first and read the response afterwards. The other methods
' take a request or value and return a new result. Every call runs through SqlHelper with the
' shared BO_Common.strConnStr connection string, and most turn failures into response codes
' instead of rethrowing.
Imports torriZa.DAL
Imports torriZa.VO
Imports System.Data.SqlClient
Imports System.Security.Cryptography

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

#Region "ChangePVTRemovalStage"

#End Region

#Region "AddProofOfOwnership"
    ''' <summary>
    ''' Sends the proof-of-ownership details held in AddProofOfOwnershipRequestInfo to
    ''' GTKT_SP_ProofOfOwnership and records the outcome in AddProofOfOwnershipResponseInfo. On
    ''' success the code is "000" and the message is the scalar text the procedure returns. Only
    ''' SqlException is caught here, so any other exception reaches the caller with the response
    ''' left unchanged.
    ''' </summary>
    Public Sub AddProofOfOwnership()
        Dim _dtTickets As New DataTable

        Dim params(18) As SqlParameter
        params(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        params(0).Value = AddProofOfOwnershipRequestInfo.intTicketID

        params(1) = New SqlParameter("@isOwner", SqlDbType.NVarChar)
        params(1).Value = AddProofOfOwnershipRequestInfo.isOwner

        params(2) = New SqlParameter("@nvDesc", SqlDbType.NVarChar)
        params(2).Value = AddProofOfOwnershipRequestInfo.nvDesc

        params(3) = New SqlParameter("@nvStatus", SqlDbType.NVarChar)
        params(3).Value = AddProofOfOwnershipRequestInfo.nvStatus

        params(4) = New SqlParameter("@intEventType", SqlDbType.Int)
        params(4).Value = AddProofOfOwnershipRequestInfo.intEventType

        params(5) = New SqlParameter("@intEventDesc", SqlDbType.Int)
        params(5).Value = AddProofOfOwnershipRequestInfo.intEventDesc

        params(6) = New SqlParameter("@intReasonType", SqlDbType.Int)
        params(6).Value = AddProofOfOwnershipRequestInfo.intReasonID

        params(7) = New SqlParameter("@intClampRemStage", SqlDbType.Int)
        params(7).Value = AddProofOfOwnershipRequestInfo.intClampRemovalStageID

        params(8) = New SqlParameter("@intNextStage", SqlDbType.Int)
        params(8).Value = AddProofOfOwnershipRequestInfo.intStageID

        params(9) = New SqlParameter("@bitSaveStage", SqlDbType.Bit)
        params(9).Value = AddProofOfOwnershipRequestInfo.bitSaveStage

        params(10) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        params(10).Value = AddProofOfOwnershipRequestInfo.bitPayment

        params(11) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(11).Value = AddProofOfOwnershipRequestInfo.intAttendantID

        params(12) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
        params(12).Value = AddProofOfOwnershipRequestInfo.nvLocaleID

        params(13) = New SqlParameter("@intProofOfVehicleOwnership", SqlDbType.Int)
        params(13).Value = AddProofOfOwnershipRequestInfo.intProofOfVehicleOwnership

        params(14) = New SqlParameter("@intProofOfIdentityOwner", SqlDbType.Int)
        params(14).Value = AddProofOfOwnershipRequestInfo.intProofOfIdentityOwner

        params(15) = New SqlParameter("@intProofOfIdentityNonOwner", SqlDbType.NVarChar)
        params(15).Value = AddProofOfOwnershipRequestInfo.intProofOfIdentityNonOwner

        params(16) = New SqlParameter("@nvProofOfIdentityNonOwnerOther", SqlDbType.NVarChar)
        params(16).Value = AddProofOfOwnershipRequestInfo.nvProofOfIdentityNonOwnerOther

        params(17) = New SqlParameter("@ntxt_TextDesc", SqlDbType.NText)
        params(17).Value = AddProofOfOwnershipRequestInfo.ntxtTextDesc

        Try
            Dim strResponse As String
            ' ExecuteScalar returns the first column of the first row, and CStr turns that value
            ' into the success message.
            strResponse = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ProofOfOwnership]", params))
            AddProofOfOwnershipResponseInfo.ErrorCode = "000"
            AddProofOfOwnershipResponseInfo.ErrorMessage = strResponse

        Catch sEx As SqlException
            Dim strError As String
            strError = sEx.Message
            ' The procedure reports known business failures by raising errors whose message text
            ' is exactly a code. For example, a raised message of "100" becomes code "100" with
            ' the message key "WSPCNMovedToAnotherStage". The match is on the exact text, so a
            ' message with surrounding text falls through to Case Else.
            Select Case strError
                Case "001"
                    AddProofOfOwnershipResponseInfo.ErrorCode = "001"
                    AddProofOfOwnershipResponseInfo.ErrorMessage = "ActionNotPermitted"

                Case "100"
                    AddProofOfOwnershipResponseInfo.ErrorCode = "100"
                    AddProofOfOwnershipResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"

                Case "002"
                    AddProofOfOwnershipResponseInfo.ErrorCode = "002"
                    AddProofOfOwnershipResponseInfo.ErrorMessage = "WSFinishStateMovedState"

                Case Else
                    ' For unrecognised SQL errors, the numeric SQL error number becomes the code
                    ' and the raw server message is passed through.
                    AddProofOfOwnershipResponseInfo.ErrorCode = sEx.Number
                    AddProofOfOwnershipResponseInfo.ErrorMessage = sEx.Message
            End Select
        Finally
            ' This only drops the local array reference. The parameters are not disposed, and the
            ' response is already filled.
            params = Nothing
        End Try

    End Sub

#End Region

#Region "HHGetPVTs"
    ''' <summary>
    ''' Searches tickets by plate, vehicle country, category and type, optionally including closed
    ''' ones, through GTKT_SP_SearchPVTs. Each result row becomes one HHPVT in objResp.HHPVTList.
    ''' The response is always returned, and any exception is reported through its code fields.
    ''' </summary>
    Public Function HHGetPVTs(ByVal objRequest As HHGetPVTsRequest) As HHGetPVTsResponse
        Dim params(6) As SqlParameter
        params(0) = New SqlParameter("@nv_Reg", SqlDbType.NVarChar, 20)
        params(0).Value = objRequest.plateNumber

        params(1) = New SqlParameter("@intVehicleCountryID", SqlDbType.Int)
        params(1).Value = objRequest.vehicleCountryID

        params(2) = New SqlParameter("@intVehicleCategoryID", SqlDbType.Int)
        params(2).Value = objRequest.vehicleCategoryID

        params(3) = New SqlParameter("@intVehicleTypeID", SqlDbType.Int)
        params(3).Value = objRequest.vehicleTypeID

        params(4) = New SqlParameter("@bitIncludeClosed", SqlDbType.Bit)
        params(4).Value = objRequest.IncludeClosed

        params(5) = New SqlParameter("@nvLocale", SqlDbType.NVarChar, 5)
        params(5).Value = objRequest.locale

        params(6) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 200)
        params(6).Value = objRequest.operation

        Dim objResp As New HHGetPVTsResponse
        Try
            Using reader As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_SearchPVTs", params)
                Do While reader.Read
                    ' Every row carries Code, Level and Message. They are overwritten on each
                    ' pass, so the response shows the values from the last row read. With no rows
                    ' they stay at the response's defaults.
                    objResp.ResponseCode = reader("Code")
                    objResp.ResponseLevel = reader("Level")
                    objResp.ResponseMessage = reader("Message")
                    Dim HHPVT As New HHPVT
                    HHPVT.pvtNumber = reader("PVTNumber")
                    HHPVT.issuedDate = reader("IssueDate")
                    HHPVT.stage = reader("Stage")
                    ' Only StageID, PlateSource, PlateCategory, PlateType and CanBePaid are
                    ' checked for DBNull. The other columns are assigned directly, so the
                    ' procedure must supply values for them, or the assignment throws and the
                    ' catch below applies.
                    If reader("int_StageID") IsNot DBNull.Value Then
                        HHPVT.stageID = reader("int_StageID")
                    End If
                    If reader("PlateSource") IsNot DBNull.Value Then
                        HHPVT.vehicleCountry = reader("PlateSource")
                    End If
                    HHPVT.plateNumber = reader("PlateNumber")
                    If reader("PlateCategory") IsNot DBNull.Value Then
                        HHPVT.vehicleCategory = reader("PlateCategory")
                    End If
                    If reader("PlateType") IsNot DBNull.Value Then
                        HHPVT.vehicleType = reader("PlateType")
                    End If
                    HHPVT.location = reader("Location")
                    HHPVT.amount = reader("Amount")
                    ' A NULL CanBePaid is treated as not payable instead of being left unset.
                    If reader("CanBePaid") IsNot DBNull.Value Then
                        HHPVT.canBePaid = reader("CanBePaid")
                    Else
                        HHPVT.canBePaid = False
                    End If
                    objResp.HHPVTList.Add(HHPVT)
                Loop
            End Using
        Catch ex As Exception
            ' On any failure the code becomes 120 with level "ERROR". Entries already added to
            ' HHPVTList stay there. If the third row fails, the first two are still returned
            ' alongside the error code.
            With objResp
                .ResponseCode = 120
                .ResponseLevel = "ERROR"
                .ResponseMessage = "Internal Error"
            End With
        Finally
            params = Nothing
        End Try

        Return objResp
    End Function

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Sends the removal-stage change held in _changePVTRemovalStageRequest to
    ''' GTKT_SP_ChangePVTRemovalStage and fills _changePVTRemovalStageResponse. The result lives in
    ''' the response's ErrorCode, "000" meaning success, not in the return value.
    ''' </summary>
    Public Function ChangePVTRemovalStage() As Boolean
        Dim params(17) As SqlParameter
        params(0) = New SqlParameter("@intObjectID", SqlDbType.BigInt)
        params(0).Value = _changePVTRemovalStageRequest.intObjectID

        params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(1).Value = _changePVTRemovalStageRequest.intAttendantID

        params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' Both Nothing and empty notes are sent as SQL NULL, so the procedure never receives an
        ' empty string for notes.
        If String.IsNullOrEmpty(_changePVTRemovalStageRequest.strNotes) Then
            params(2).Value = DBNull.Value
        Else
            params(2).Value = _changePVTRemovalStageRequest.strNotes
        End If

        params(3) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        params(3).Value = _changePVTRemovalStageRequest.nvLocaleID

        params(4) = New SqlParameter("@intStageId", SqlDbType.Int)
        params(4).Value = _changePVTRemovalStageRequest.intStageID

        params(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 means no reason and is sent as NULL. Any other value, such as 7, is
        ' passed through unchanged.
        params(5).Value = IIf(_changePVTRemovalStageRequest.intReasonID = 0, DBNull.Value, _changePVTRemovalStageRequest.intReasonID)

        params(6) = New SqlParameter("@intPoundID", SqlDbType.Int)
        params(6).Value = _changePVTRemovalStageRequest.intPoundID

        params(7) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        params(7).Value = _changePVTRemovalStageRequest.strDescCol

        params(8) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        params(8).Value = _changePVTRemovalStageRequest.intEventDescID

        params(9) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        params(9).Value = _changePVTRemovalStageRequest.intEventTypeID

        params(10) = New SqlParameter("@intOperationID", SqlDbType.Int)
        params(10).Value = _changePVTRemovalStageRequest.intOperationID

        params(11) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        params(11).Value = _changePVTRemovalStageRequest.strStatus

        params(12) = New SqlParameter("@intNewRemovalStageID", SqlDbType.Int)
        params(12).Value = _changePVTRemovalStageRequest.intNewRemovalStageID

        params(13) = New SqlParameter("@nvBayNumber", SqlDbType.NVarChar, 50)
        params(13).Value = _changePVTRemovalStageRequest.nvBayNumber

        params(14) = New SqlParameter("@nvActionToTake", SqlDbType.NVarChar, 200)
        params(14).Value = _changePVTRemovalStageRequest.sActionToTake

        params(15) = New SqlParameter("@intRVID", SqlDbType.Int)
        params(15).Value = _changePVTRemovalStageRequest.intRVID

        params(16) = New SqlParameter("@dtPoundChargeDate", SqlDbType.DateTime)
        params(16).Value = _changePVTRemovalStageRequest.dtPoundChargeDate

        Dim strResponse As String = String.Empty

        Try
            strResponse = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ChangePVTRemovalStage]", params))
            _changePVTRemovalStageResponse.ErrorCode = "000"
            _changePVTRemovalStageResponse.ErrorMessage = strResponse

        Catch sEx As SqlException
            Dim strError As String
            strError = sEx.Message
            ' As with proof of ownership, the raised message text is the business code. "001"
            ' means the requested bay is taken and "002" means the RV is taken. Any other SQL
            ' error keeps its number and message.
            Select Case strError
                Case "001"
                    _changePVTRemovalStageResponse.ErrorCode = "001"
                    _changePVTRemovalStageResponse.ErrorMessage = "BayAlreadyOccupied"

                Case "002"
                    _changePVTRemovalStageResponse.ErrorCode = "002"
                    _changePVTRemovalStageResponse.ErrorMessage = "RVAlreadyOccupied"

                Case Else
                    _changePVTRemovalStageResponse.ErrorCode = sEx.Number
                    _changePVTRemovalStageResponse.ErrorMessage = sEx.Message
            End Select
        Catch ex As Exception
            With _changePVTRemovalStageResponse
                .ErrorCode = "111"
                .ErrorMessage = ex.Message
            End With
        Finally
            params = Nothing
        End Try

        ' True is returned on every path, including errors. Callers must inspect
        ' _changePVTRemovalStageResponse.ErrorCode to know whether the change happened.
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Looks up a ticket by registration and ticket number through GTKT_SP_SearchPVTs3 and copies
    ''' the matched ticket's details into a SearchTicketResponse. The response carries its outcome
    ''' as the string "valid" with a message, not as an exception.
    ''' </summary>
    Public Function GetPVTByTicketRegNumber(ByVal objRequest As SearchTicketRequest) As SearchTicketResponse
        Dim params(1) As SqlParameter
        params(0) = New SqlParameter("@carregistration", SqlDbType.NVarChar, 20)
        params(0).Value = objRequest.carregistration

        params(1) = New SqlParameter("@ticketnumber", SqlDbType.NVarChar, 20)
        params(1).Value = objRequest.ticketnumber

        Dim objResp As New SearchTicketResponse
        Try
            Using reader As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_SearchPVTs3", params)
                ' Only the first row is read. Any further rows from the procedure are ignored.
                If reader.HasRows Then
                    'Ok one match
                    reader.Read()
                    ' No column is null-checked. A DBNull in a column such as Latitude throws, and
                    ' the catch then reports "FALSE" with the exception text, though fields set
                    ' before it keep their values.
                    objResp.valid = reader("Valid")
                    objResp.message = reader("MESSAGE")
                    objResp.carregistration = reader("regnumber")
                    objResp.ticketnumber = reader("ticketnumber")
                    objResp.currency = reader("Currency")
                    objResp.amount = reader("Amount")
                    objResp.location = reader("Location")
                    objResp.dateandtime = reader("IssueDateTime")
                    objResp.offencedesc = reader("OffenceDesc")
                    objResp.account = reader("Account")
                    objResp.latitude = reader("Latitude")
                    objResp.longitude = reader("Longitude")
                Else
                    ' An empty result set is a normal outcome, reported as "FALSE" with a fixed
                    ' not-found message rather than as an error.
                    objResp.valid = "FALSE"
                    objResp.message = "NO MATCHING TICKET FOUND IN SYSTEM"
                End If
            End Using
        Catch ex As Exception
            With objResp
                .valid = "FALSE"
                .message = ex.Message
            End With
        Finally
            params = Nothing
        End Try
        Return objResp
    End Function


    ''' <summary>
    ''' Resolves a ticket number to its ID via GTKT_SP_GetTicketID. It returns 0 when no row matches
    ''' and -1 when the call fails, so callers can tell "not found" from "lookup failed". A number
    ''' with no match gives 0, and a lost connection gives -1.
    ''' </summary>
    Public Function GetTicketIDByTicketNumber(ByVal ticketNumber As String) As Long
        Dim ticketID As Long = 0

        Dim params(0) As SqlParameter
        params(0) = New SqlParameter("@nv_TicketNumber", SqlDbType.NVarChar, 20)
        params(0).Value = ticketNumber
        Try
            Using dr As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_GetTicketID", params)
                If dr.HasRows Then
                    dr.Read()
                    ' Only the first row's int_TicketID is used. It is widened into the Long
                    ' result.
                    ticketID = dr("int_TicketID")
                End If
            End Using

        Catch ex As Exception
            ticketID = -1
        Finally
            params = Nothing
        End Try

        Return ticketID

    End Function
#Region "UpdatePaymentFromGateway"


    ''' <summary>
    ''' Loads the merchant ID, account logon and shared secret for a ticket's payment processor into
    ''' the class fields _nvMerchantID, _nvAccountLogon and _nvSharedSecret. The operation name,
    ''' processor name, organisation 0 and source type 0 are fixed, so only the ticket ID varies.
    ''' There is no Try here, so database exceptions propagate to the caller.
    ''' </summary>
    Public Function getPaymentInformationByProcessorNameV2(ByVal intTicketID As Long) As Boolean
        Dim params(4) As SqlParameter
        params(0) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        params(0).Value = "getPaymentInformationByProcessorName"
        params(1) = New SqlParameter("@intObjectID", SqlDbType.Int)
        params(1).Value = intTicketID
        params(2) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        params(2).Value = 0
        params(3) = New SqlParameter("@nvProcessorName", SqlDbType.NVarChar, 50)
        params(3).Value = "Realex-HPP"
        params(4) = New SqlParameter("@intSourceType", SqlDbType.Int)
        params(4).Value = 0
        Using reader As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PaymentThirdPartyInterfaceDetails]", params)
            ' When no row is returned the method gives False and leaves the three fields with
            ' whatever values they held before.
            If reader.HasRows Then

                reader.Read()
                _nvMerchantID = reader("nv_MerchantID").ToString
                _nvAccountLogon = reader("nv_AccountLogon").ToString
                _nvSharedSecret = reader("nv_SharedSecret").ToString
                ' Returning from inside Using still disposes the reader.
                Return True

            Else
                Return False
            End If
        End Using
    End Function
#End Region

    ''' <summary>
    ''' Fetches a ticket's photographs through GTKT_SP_Attachments with the fixed "GetPhotographs"
    ''' operation. Each image is returned as a Base64 string with its name. Status fields come from
    ''' the rows themselves, and failures are reported as "002" "ERROR".
    ''' </summary>
    Public Function getPhotographs(ByVal objRequest As GetPhotographRequest) As GetPhotographResponse
        Dim params(1) As SqlParameter
        params(0) = New SqlParameter("@nvticketNumber", SqlDbType.BigInt)
        params(0).Value = objRequest.ticketnumber

        params(1) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(1).Value = "GetPhotographs"

        Dim objResp As New GetPhotographResponse
        Dim photoList As New List(Of Photo)
        Try
            Using reader As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_Attachments", params)
                If reader.HasRows Then
                    Do While reader.Read
                        ' A row whose response_code is "100" carries only status and no image, so
                        ' it sets the response fields and adds nothing. Every other row carries an
                        ' image and the ticket number. If "100" is the only row, Photos becomes an
                        ' empty list with that status.
                        If reader("response_code") = "100" Then
                            objResp.ResponseCode = reader("response_code")
                            objResp.ResponseLevel = reader("response_level").ToString
                            objResp.ResponseMessage = reader("response_message").ToString
                        Else
                            objResp.ResponseCode = reader("response_code").ToString
                            objResp.ResponseLevel = reader("response_level").ToString
                            objResp.ResponseMessage = reader("response_message").ToString
                            objResp.ticketnumber = reader("nvticketNumber").ToString
                            Dim strImage As String
                            Dim imgBytes As Byte()
                            Dim objPhoto As New Photo
                            ' Img must be binary. A DBNull there fails the cast and sends the
                            ' whole call to the catch, discarding the photos collected so far.
                            imgBytes = CType(reader("Img"), Byte())
                            ' Base64 turns the raw bytes into text that can travel in the
                            ' response. Three bytes become four characters.
                            strImage = Convert.ToBase64String(imgBytes, 0, imgBytes.Length)
                            objPhoto.Image = strImage
                            objPhoto.ImageName = reader("ImageName").ToString
                            photoList.Add(objPhoto)
                        End If
                    Loop
                    ' Photos is assigned only when the reader returned rows. With no rows, this
                    ' method leaves it and the status fields untouched.
                    objResp.Photos = photoList
                End If
            End Using
        Catch ex As Exception
            ' Any exception, whether from the database, a cast or a missing column, replaces the
            ' status with "002" "ERROR" "INTERNAL ERROR". The photos list is not attached in that
            ' case.
            objResp.ResponseCode = "002"
            objResp.ResponseLevel = "ERROR"
            objResp.ResponseMessage = "INTERNAL ERROR"
        Finally
            params = Nothing
        End Try

        Return objResp
    End Function
End Class
End Namespace
