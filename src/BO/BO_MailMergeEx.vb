Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections
Imports torriZa.DAL

''' <summary>
''' Bo class to execute the Mail Merge Service.
''' </summary>
''' <remarks></remarks>
Namespace BO


    ''' <summary>
    ''' Callers set mailMergeExRequestInfo, call one of the two perform methods, then read ErrorCode
    ''' and ErrorMessage from mailMergeExResponseInfo. The response object is created once per
    ''' instance, and each call overwrites both fields. Parameters are built before each Try, so a
    ''' missing request object or malformed base64 data raises to the caller instead of being
    ''' reported in the response.
    ''' </summary>
    Public Class BO_MailMergeEx
        Implements IDisposable

#Region "Member Data"
        Private _mailMergeExRequestInfo As mailMergeExRequestInfo
        ''' <summary>
        ''' Created with the instance, so the response is never Nothing unless a caller assigns
        ''' Nothing through the property.
        ''' </summary>
        Private _mailMergeExResponseInfo As New mailMergeExResponseInfo
        ''' <summary>
        ''' Maps nvMailMerge values to stored procedure names. Read through the non-generic
        ''' IDictionary indexer, an unknown key returns Nothing instead of throwing, and keys match
        ''' case-sensitively.
        ''' </summary>
        Private _sdStoredProcedures As IDictionary
        Dim disposedValue As Boolean = False        ' To detect redundant calls
#End Region


#Region "Constructor"
        ''' <summary>
        ''' Fills the procedure map. "Letter" and "PermitLetter" are looked up by
        ''' performLetterMailMergeUpdates, and the other three by performMailMergeUpdates.
        ''' </summary>
        Public Sub New()
            'Constructor code. 
            _sdStoredProcedures = New Dictionary(Of String, String)
            _sdStoredProcedures.Add("Letter", "[dbo].[GTKT_SP_CorrespondenceMailMergeEventEntry]")
            _sdStoredProcedures.Add("PermitLetter", "[dbo].[GTKT_SP_PermitCorrespondenceMailMergeEventEntry]")
            _sdStoredProcedures.Add("MailMerges", "[dbo].[GTKT_SP_MailMergeEventEntry]")
            _sdStoredProcedures.Add("PermitIssue", "[dbo].[GTKT_SP_PermitIssueMailMergeEventEntry]")
            _sdStoredProcedures.Add("PermitRenewalReminder", "[dbo].[GTKT_SP_PermitMailMergeEventEntry]")


        End Sub
#End Region

#Region "Properties"

        ''' <summary>
        ''' Request Info class property which contains necessary information to perform Mail Merge 
        ''' </summary>
        ''' <remarks></remarks>
        Property mailMergeExRequestInfo() As mailMergeExRequestInfo
            Get
                Return _mailMergeExRequestInfo
            End Get
            Set(ByVal Value As mailMergeExRequestInfo)
                _mailMergeExRequestInfo = Value
            End Set
        End Property

        ''' <summary>
        ''' Response Info class property which contains necessary information to return back
        ''' </summary>
        ''' <remarks></remarks>
        Property mailMergeExResponseInfo() As mailMergeExResponseInfo
            Get
                Return _mailMergeExResponseInfo
            End Get
            Set(ByVal Value As mailMergeExResponseInfo)
                _mailMergeExResponseInfo = Value
            End Set
        End Property
#End Region

#Region "Public method"


        ''' <summary>
        ''' function to update mail merge related info in the DB, once merge is done.
        ''' </summary>
        ''' <remarks></remarks>
        Sub performMailMergeUpdates()
            ' PermitRenewalReminder gets a 24-slot array and fills indices 0 to 22. Every other
            ' merge type gets 26 slots and fills 0 to 24, adding the tec data file and warrant
            ' date at the end.
            Dim params() As SqlParameter = Nothing
            If mailMergeExRequestInfo.nvMailMerge = "PermitRenewalReminder" Then
                ReDim params(23)
            Else
                ReDim params(25)
            End If
            params(0) = New SqlParameter("@nv_ObjectID", SqlDbType.NText)
            params(0).Value = _mailMergeExRequestInfo.nvObjectID
            params(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            params(1).Value = _mailMergeExRequestInfo.intAttendantId
            params(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            params(2).Value = _mailMergeExRequestInfo.dtEventDateTime
            params(3) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
            ' IIf evaluates both branches and boxes the result. A MIME type of 0 is sent as NULL,
            ' meaning not set, while a value such as 3 is sent as 3.
            params(3).Value = IIf(_mailMergeExRequestInfo.intStoredMIMEType = 0, System.Convert.DBNull, _mailMergeExRequestInfo.intStoredMIMEType)
            params(4) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
            params(4).Value = IIf(_mailMergeExRequestInfo.intOutputMIMEType = 0, System.Convert.DBNull, _mailMergeExRequestInfo.intOutputMIMEType)
            params(5) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
            params(5).Value = _mailMergeExRequestInfo.nvOriginalFileName
            params(6) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)

            ' VBStoredData arrives as base64 text and is decoded to bytes. Nothing becomes NULL,
            ' and text that is not valid base64 throws FormatException here, outside the Try.
            If _mailMergeExRequestInfo.VBStoredData Is Nothing Then
                params(6).Value = System.Convert.DBNull
            Else
                params(6).Value = System.Convert.FromBase64String(_mailMergeExRequestInfo.VBStoredData)
            End If


            params(7) = New SqlParameter("@int_MergeStageID", SqlDbType.Int)
            params(7).Value = _mailMergeExRequestInfo.intMergeStageID
            params(8) = New SqlParameter("@int_NextStageID", SqlDbType.Int)
            params(8).Value = _mailMergeExRequestInfo.intNextStageID
            params(9) = New SqlParameter("@nv_Desc", SqlDbType.NVarChar, 1000)
            params(9).Value = _mailMergeExRequestInfo.nvDesc
            params(10) = New SqlParameter("@nv_Status", SqlDbType.NVarChar, 20)
            params(10).Value = _mailMergeExRequestInfo.nvStatus
            params(11) = New SqlParameter("@int_EventTypeID", SqlDbType.Int)
            params(11).Value = _mailMergeExRequestInfo.intEventTypeID
            params(12) = New SqlParameter("@int_EventDescID", SqlDbType.Int)
            params(12).Value = _mailMergeExRequestInfo.intEventDescID
            params(13) = New SqlParameter("@bit_Payment", SqlDbType.Bit)
            params(13).Value = _mailMergeExRequestInfo.bitPayment
            params(14) = New SqlParameter("@nv_OutputFileType", SqlDbType.NVarChar, 20)
            params(14).Value = _mailMergeExRequestInfo.nvOutputFileType
            params(15) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
            params(15).Value = _mailMergeExRequestInfo.intOrganisationID
            params(16) = New SqlParameter("@nv_TecFileName", SqlDbType.NVarChar, 500)
            params(16).Value = _mailMergeExRequestInfo.nvTecFileName
            params(17) = New SqlParameter("@nv_MessageID", SqlDbType.NVarChar, 100)
            params(17).Value = _mailMergeExRequestInfo.nvMessageID
            params(18) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
            params(18).Value = _mailMergeExRequestInfo.nvLocaleID
            params(19) = New SqlParameter("@dt_CaseHearingDate", SqlDbType.NVarChar)
            ' VB string equality treats Nothing as equal to String.Empty, so both an unset and an
            ' empty hearing date are sent as NULL. Otherwise the text is passed unchanged as
            ' NVarChar.
            params(19).Value = IIf(_mailMergeExRequestInfo.dtCaseHearingDate = String.Empty, System.Convert.DBNull, Me.mailMergeExRequestInfo.dtCaseHearingDate)
            params(20) = New SqlParameter("@dt_CaseHearingDateValue", SqlDbType.DateTime)
            params(20).Value = Me.mailMergeExRequestInfo.dt_CaseHearingDateValue
            params(21) = New SqlParameter("@bitCalendarVisible", SqlDbType.Bit)
            params(21).Value = Me.mailMergeExRequestInfo.bitCalendarVisible
            params(22) = New SqlParameter("@bitTimeVisible", SqlDbType.Bit)
            params(22).Value = Me.mailMergeExRequestInfo.bitTimeVisible
            ' Only non-reminder merges send these two parameters, matching the larger array
            ' allocated above.
            If mailMergeExRequestInfo.nvMailMerge <> "PermitRenewalReminder" Then
                params(23) = New SqlParameter("@varTecDataFile", SqlDbType.VarBinary)
                If _mailMergeExRequestInfo.TecDataFile Is Nothing Then
                    params(23).Value = System.Convert.DBNull
                Else
                    params(23).Value = System.Convert.FromBase64String(_mailMergeExRequestInfo.TecDataFile)
                End If
                params(24) = New SqlParameter("@dt_WarrantConfirmed", SqlDbType.DateTime)
                params(24).Value = _mailMergeExRequestInfo.dtWarrantConfirmed
            End If
            Try
                Dim strMailMergeResult As String

                ' Only PermitIssue and PermitRenewalReminder pick their own procedure from the
                ' map. Every other value, including Letter and PermitLetter, uses the MailMerges
                ' entry; for example, "PermitLetter" runs [dbo].[GTKT_SP_MailMergeEventEntry].
                If Me.mailMergeExRequestInfo.nvMailMerge = "PermitIssue" Or Me.mailMergeExRequestInfo.nvMailMerge = "PermitRenewalReminder" Then
                    strMailMergeResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, _sdStoredProcedures(Me.mailMergeExRequestInfo.nvMailMerge), params)
                Else
                    strMailMergeResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, _sdStoredProcedures("MailMerges"), params)
                End If

                ' Code 000 marks success, and ErrorMessage then carries the procedure's scalar
                ' result instead of an error text.
                _mailMergeExResponseInfo.ErrorCode = "000"
                _mailMergeExResponseInfo.ErrorMessage = strMailMergeResult
            Catch sqlEx As SqlException
                ' A SqlException whose message text is exactly "100" maps to code 001 with
                ' WSTicketsMovedToAnotherState. Both branches set the same text whatever the merge
                ' type.
                Dim strErrorCode As String = sqlEx.Message
                If strErrorCode = "100" Then
                    _mailMergeExResponseInfo.ErrorCode = "001"
                    If Me.mailMergeExRequestInfo.nvMailMerge = "PermitIssue" Or Me.mailMergeExRequestInfo.nvMailMerge = "PermitRenewalReminder" Then
                        _mailMergeExResponseInfo.ErrorMessage = "WSTicketsMovedToAnotherState"
                    Else
                        _mailMergeExResponseInfo.ErrorMessage = "WSTicketsMovedToAnotherState"
                    End If

                Else
                    ' Any other SQL error reports the server error number as the code and its
                    ' message as the text.
                    _mailMergeExResponseInfo.ErrorCode = sqlEx.Number
                    _mailMergeExResponseInfo.ErrorMessage = sqlEx.Message
                End If
            Catch ex As Exception
                ' Code 111 covers every non-SQL exception raised inside the Try, with the
                ' exception message as the text.
                _mailMergeExResponseInfo.ErrorCode = "111"
                _mailMergeExResponseInfo.ErrorMessage = ex.Message
            Finally
                params = Nothing
            End Try

        End Sub
        ''' <summary>
        ''' function to update mail merge related info in the DB, once merge is done.but instaed of Paymentcontract it will be LETTER and Base64String
        ''' </summary>
        ''' <remarks></remarks>
        Sub performLetterMailMergeUpdates()
            ' Builds 19 parameters: the same leading fields as performMailMergeUpdates plus
            ' @nv_CorrespondenceID at index 1, which shifts every later index by one. It sends
            ' none of the tec file name, hearing-date, visibility, tec-data or warrant fields.
            Dim params(18) As SqlParameter
            params(0) = New SqlParameter("@nv_ObjectID", SqlDbType.NText)
            params(0).Value = _mailMergeExRequestInfo.nvObjectID
            params(1) = New SqlParameter("@nv_CorrespondenceID", SqlDbType.NText)
            params(1).Value = _mailMergeExRequestInfo.nvCorrespondenceID
            params(2) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            params(2).Value = _mailMergeExRequestInfo.intAttendantId
            params(3) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            params(3).Value = _mailMergeExRequestInfo.dtEventDateTime
            params(4) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
            params(4).Value = IIf(_mailMergeExRequestInfo.intStoredMIMEType = 0, System.Convert.DBNull, _mailMergeExRequestInfo.intStoredMIMEType)
            params(5) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
            params(5).Value = IIf(_mailMergeExRequestInfo.intOutputMIMEType = 0, System.Convert.DBNull, _mailMergeExRequestInfo.intOutputMIMEType)
            params(6) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
            params(6).Value = _mailMergeExRequestInfo.nvOriginalFileName
            params(7) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)

            If _mailMergeExRequestInfo.VBStoredData Is Nothing Then
                params(7).Value = System.Convert.DBNull
            Else
                params(7).Value = System.Convert.FromBase64String(_mailMergeExRequestInfo.VBStoredData)
            End If

            params(8) = New SqlParameter("@int_MergeStageID", SqlDbType.Int)
            params(8).Value = _mailMergeExRequestInfo.intMergeStageID
            params(9) = New SqlParameter("@int_NextStageID", SqlDbType.Int)
            params(9).Value = _mailMergeExRequestInfo.intNextStageID
            params(10) = New SqlParameter("@nv_Desc", SqlDbType.NVarChar, 1000)
            params(10).Value = _mailMergeExRequestInfo.nvDesc
            params(11) = New SqlParameter("@nv_Status", SqlDbType.NVarChar, 20)
            params(11).Value = _mailMergeExRequestInfo.nvStatus
            params(12) = New SqlParameter("@int_EventTypeID", SqlDbType.Int)
            params(12).Value = _mailMergeExRequestInfo.intEventTypeID
            params(13) = New SqlParameter("@int_EventDescID", SqlDbType.Int)
            params(13).Value = _mailMergeExRequestInfo.intEventDescID
            params(14) = New SqlParameter("@bit_Payment", SqlDbType.Bit)
            params(14).Value = _mailMergeExRequestInfo.bitPayment
            params(15) = New SqlParameter("@nv_OutputFileType", SqlDbType.NVarChar, 20)
            params(15).Value = _mailMergeExRequestInfo.nvOutputFileType
            params(16) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
            params(16).Value = _mailMergeExRequestInfo.intOrganisationID
            params(17) = New SqlParameter("@nv_MessageID", SqlDbType.NVarChar, 100)
            params(17).Value = _mailMergeExRequestInfo.nvMessageID
            params(18) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
            params(18).Value = _mailMergeExRequestInfo.nvLocaleID
            Try
                Dim strMailMergeResult As String

                ' The procedure comes straight from the map by nvMailMerge, so "Letter" runs
                ' [dbo].[GTKT_SP_CorrespondenceMailMergeEventEntry] and "PermitLetter" runs
                ' [dbo].[GTKT_SP_PermitCorrespondenceMailMergeEventEntry]. A value not in the map
                ' yields Nothing as the procedure name.
                strMailMergeResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, _sdStoredProcedures(Me.mailMergeExRequestInfo.nvMailMerge), params)
                _mailMergeExResponseInfo.ErrorCode = "000"
                _mailMergeExResponseInfo.ErrorMessage = strMailMergeResult

            Catch sqlEx As SqlException
                ' Unlike performMailMergeUpdates, this method has no special mapping for a "100"
                ' message; every SQL error reports its number and message.
                _mailMergeExResponseInfo.ErrorCode = sqlEx.Number
                _mailMergeExResponseInfo.ErrorMessage = sqlEx.Message
            Catch ex As Exception
                _mailMergeExResponseInfo.ErrorCode = "111"
                _mailMergeExResponseInfo.ErrorMessage = ex.Message
            Finally
                params = Nothing
            End Try

        End Sub
#End Region
#Region "public function"

        ''' <summary>
        ''' Only records disposal; the class holds no connection or other resource to release.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            disposedValue = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class

End Namespace
