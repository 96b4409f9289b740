' Sends one letter-out event for a ticket to the database by packing the class's request-info
' field into 34 typed SQL parameters, running the stored procedure GTKT_SP_WordPermitLetterOut
' through SqlHelper.ExecuteScalar, and writing the outcome into the class's response-info field.
' Callers must therefore fill _WordLetterOutRequestInfo before calling WordPermitLetterOut and
' read _WordLetterOutResponseInfo afterwards, because the method returns nothing itself. Database
' errors come back as text codes that are mapped to fixed messages, and any other exception during
' the call becomes code 111. The same partial class also carries a minimal IDisposable
' implementation that only records that disposal happened.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports torriZa.DAL
Imports torriZa.BO
Imports System.Collections.Generic


Namespace BO
    Partial Public Class BO_Ticket
        Implements IDisposable


#Region " IDisposable Support "
        ' IDisposable


#Region "Word Permit Letter Out"

        ''' <summary>
        ''' Every parameter is built before the Try block. An exception raised while building is
        ''' therefore not turned into a response code and propagates to the caller instead. Examples
        ''' are a FormatException from an invalid Base64 string, or a call on a string field left as
        ''' Nothing.
        ''' </summary>
        Public Sub WordPermitLetterOut()

            ' The bound 33 gives 34 slots, indices 0 through 33, and each one is filled below.
            ' Adding a parameter means raising this bound as well.
            Dim sqlHelperParameters(33) As SqlParameter


            sqlHelperParameters(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            sqlHelperParameters(0).Value = _WordLetterOutRequestInfo.intTicketID

            sqlHelperParameters(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            sqlHelperParameters(1).Value = _WordLetterOutRequestInfo.intAttendantId

            sqlHelperParameters(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            sqlHelperParameters(2).Value = _WordLetterOutRequestInfo.dtEventDateTime

            sqlHelperParameters(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
            sqlHelperParameters(3).Value = _WordLetterOutRequestInfo.intStageID

            sqlHelperParameters(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
            ' Empty text is sent as database NULL rather than as an empty string, and the same
            ' rule applies to the correspondence name, address lines and post code below. Equals
            ' is called on the value, so these string fields must not be Nothing. IIf evaluates
            ' both branches and returns Object, which is then stored as the parameter value.
            sqlHelperParameters(4).Value = IIf(_WordLetterOutRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.ntxtEventNotes)

            sqlHelperParameters(5) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
            sqlHelperParameters(5).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceName)

            sqlHelperParameters(6) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
            sqlHelperParameters(6).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr1)

            sqlHelperParameters(7) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
            sqlHelperParameters(7).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr2)

            sqlHelperParameters(8) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
            sqlHelperParameters(8).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr3)

            sqlHelperParameters(9) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
            sqlHelperParameters(9).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr4)

            sqlHelperParameters(10) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
            sqlHelperParameters(10).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr5)

            sqlHelperParameters(11) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
            sqlHelperParameters(11).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondencePostCode)

            sqlHelperParameters(12) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
            ' A zero ID is treated as not set and sent as NULL, and the same applies to AssignedTo
            ' and both MIME type fields. Fields such as intOperationID, intEventTypeID and
            ' intNextStage are passed through even when they are zero.
            sqlHelperParameters(12).Value = IIf(_WordLetterOutRequestInfo.intReasonID = 0, Convert.DBNull, _WordLetterOutRequestInfo.intReasonID)

            sqlHelperParameters(13) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
            sqlHelperParameters(13).Value = IIf(_WordLetterOutRequestInfo.intAssignedTo = 0, Convert.DBNull, _WordLetterOutRequestInfo.intAssignedTo)

            sqlHelperParameters(14) = New SqlParameter("@intOperationID", SqlDbType.Int)
            sqlHelperParameters(14).Value = _WordLetterOutRequestInfo.intOperationID

            sqlHelperParameters(15) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
            sqlHelperParameters(15).Value = _WordLetterOutRequestInfo.nvEventDateTime

            sqlHelperParameters(16) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
            sqlHelperParameters(16).Value = IIf(_WordLetterOutRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _WordLetterOutRequestInfo.intStoredMIMEType)

            sqlHelperParameters(17) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
            sqlHelperParameters(17).Value = IIf(_WordLetterOutRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _WordLetterOutRequestInfo.intOutputMIMEType)

            sqlHelperParameters(18) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
            sqlHelperParameters(18).Value = _WordLetterOutRequestInfo.nvOriginalFileName

            sqlHelperParameters(19) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
            ' The stored data arrives as a Base64 string and is decoded to bytes here, while
            ' Nothing or an empty string gives NULL. For example, "AQID" decodes to the three
            ' bytes 1, 2, 3.
            If String.IsNullOrEmpty(_WordLetterOutRequestInfo.VBStoredData) Then
                sqlHelperParameters(19).Value = Convert.DBNull
            Else
                sqlHelperParameters(19).Value = Convert.FromBase64String(_WordLetterOutRequestInfo.VBStoredData)
            End If

            sqlHelperParameters(20) = New SqlParameter("@bit_Address", SqlDbType.Bit)
            sqlHelperParameters(20).Value = _WordLetterOutRequestInfo.bitAddress

            sqlHelperParameters(21) = New SqlParameter("@nv_StatusType", SqlDbType.NVarChar, 50)
            sqlHelperParameters(21).Value = _WordLetterOutRequestInfo.nvStatusType

            sqlHelperParameters(22) = New SqlParameter("@nv_DescCol", SqlDbType.NVarChar, 50)
            sqlHelperParameters(22).Value = _WordLetterOutRequestInfo.nvDescCol

            sqlHelperParameters(23) = New SqlParameter("@bit_Payment", SqlDbType.Bit)
            sqlHelperParameters(23).Value = _WordLetterOutRequestInfo.bitPayment

            sqlHelperParameters(24) = New SqlParameter("@int_EventTypeID", SqlDbType.Int)
            sqlHelperParameters(24).Value = _WordLetterOutRequestInfo.intEventTypeID

            sqlHelperParameters(25) = New SqlParameter("@int_EventDescID", SqlDbType.Int)
            sqlHelperParameters(25).Value = _WordLetterOutRequestInfo.intEventDescID

            sqlHelperParameters(26) = New SqlParameter("@int_NextStage", SqlDbType.Int)
            sqlHelperParameters(26).Value = _WordLetterOutRequestInfo.intNextStage

            sqlHelperParameters(27) = New SqlParameter("@bit_SaveStage", SqlDbType.Bit)
            sqlHelperParameters(27).Value = _WordLetterOutRequestInfo.bitSaveStage

            sqlHelperParameters(28) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            sqlHelperParameters(28).Value = _WordLetterOutRequestInfo.nvOperation

            sqlHelperParameters(29) = New SqlParameter("@bitAdjustedCharge", SqlDbType.Bit)
            sqlHelperParameters(29).Value = _WordLetterOutRequestInfo.bitAdjustedCharges

            sqlHelperParameters(30) = New SqlParameter("@nv_MessageID", SqlDbType.NVarChar, 100)
            sqlHelperParameters(30).Value = _WordLetterOutRequestInfo.nvMessageID

            sqlHelperParameters(31) = New SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 20)
            sqlHelperParameters(31).Value = _WordLetterOutRequestInfo.nvLocaleID

            sqlHelperParameters(32) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
            sqlHelperParameters(32).Value = _WordLetterOutRequestInfo.intOrganisationID

            sqlHelperParameters(33) = New SqlParameter("@nv_CorrespondenceCountry", SqlDbType.NVarChar, 100)
            ' The country is passed as given. Unlike the other address fields, an empty country
            ' reaches the procedure as an empty string rather than NULL.
            sqlHelperParameters(33).Value = _WordLetterOutRequestInfo.nvCorrespondenceCountry

            Try
                ' The single scalar the procedure returns is converted to a String. On success it
                ' is placed in ErrorMessage while ErrorCode is set to 000, so callers read the
                ' returned value from the message field.
                Dim NewPCN As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_WordPermitLetterOut]", sqlHelperParameters)
                'Assign the values back to the ResponseInfo object
                _WordLetterOutResponseInfo.ErrorCode = "000"
                _WordLetterOutResponseInfo.ErrorMessage = NewPCN

            Catch sqlExp As SqlException
                ' The procedure's error text is split on the pipe character so that code 002 can
                ' carry a value after it. Only 002 is matched by its first segment, while 001, 003
                ' and 100 match only when the whole message is exactly that code. For example, the
                ' message 002|AB123 yields errorNumber 002 and temp(1) AB123, which ends the
                ' message as "applied to AB123.", while 001|x falls to Case Else.
                Dim temp As String() = sqlExp.Message.Split("|")
                Dim errorNumber As String
                If temp(0) = "002" Then
                    errorNumber = "002"
                Else
                    errorNumber = sqlExp.Message
                End If
                Select Case errorNumber
                    Case "001"
                        _WordLetterOutResponseInfo.ErrorCode = "001"
                        _WordLetterOutResponseInfo.ErrorMessage = "This PVT has been moved to another state by another user while you were setting up this action. " & _
                                                                    "This operation has been stopped. Please check the PVT history to determine what action has been taken."
                    Case "003"
                        _WordLetterOutResponseInfo.ErrorCode = "003"
                        _WordLetterOutResponseInfo.ErrorMessage = "This PVT can not be send back to the previous stage as previous stage is empty. " & _
                                                                    "This operation has been stopped. Please check the PVT history to determine what state changes has been done."

                    Case "100"
                        _WordLetterOutResponseInfo.ErrorCode = "100"
                        _WordLetterOutResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is" & _
                                                                    " not in the list of next allowed stage list."
                    Case "002"
                        _WordLetterOutResponseInfo.ErrorCode = "002"
                        _WordLetterOutResponseInfo.ErrorMessage = "A Code 12 Charge cannot be applied to " & temp(1) & "."

                    Case Else
                        ' Any unrecognised message keeps the raw SQL Server error number as the
                        ' code, converted to text, and the server's message unchanged.
                        _WordLetterOutResponseInfo.ErrorCode = sqlExp.Number
                        _WordLetterOutResponseInfo.ErrorMessage = sqlExp.Message
                End Select
            Catch ex As Exception
                ' Non-SQL failures during execution all report the fixed code 111 with the
                ' exception's own message. One example is a failed conversion of the returned
                ' scalar to a String.
                _WordLetterOutResponseInfo.ErrorCode = "111"
                _WordLetterOutResponseInfo.ErrorMessage = ex.Message
            Finally
                ' This only drops the method's reference to the parameter array. It has no effect
                ' on the database call, which has already finished.
                sqlHelperParameters = Nothing
            End Try


        End Sub


#End Region


        ''' <summary>
        ''' Only marks the object as disposed and releases nothing; the disposing argument is not
        ''' used, so a repeated call just sets the flag again.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            Me.disposedValue = True
        End Sub

        ''' <summary>
        ''' Runs the disposing path, then tells the garbage collector not to run a finalizer for
        ''' this object.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
