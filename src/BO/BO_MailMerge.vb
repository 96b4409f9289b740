Imports System.Data.SqlClient
Imports torriZa.DAL
Namespace BO
''' <summary>
''' Runs the database side of a mail merge: the request's nvMailMerge key picks a stored procedure
''' from a fixed table, the request fields become SQL parameters, and the procedure's scalar result
''' or error lands in mailMergeResponseInfo. Callers set mailMergeRequestInfo first, call one of the
''' two perform methods, then read mailMergeResponseInfo.
''' </summary>
Public Class BO_MailMerge
Implements IDisposable

    ''' <summary>
    ''' Must be assigned before either perform method runs; both read it outside their Try blocks,
    ''' so a missing request throws to the caller instead of filling the response.
    ''' </summary>
    Private _mailMergeRequestInfo As mailMergeRequestInfo
    ''' <summary>
    ''' Created up front so the perform methods can set its fields directly, and every path through
    ''' either method overwrites both ErrorCode and ErrorMessage.
    ''' </summary>
    Private _mailMergeResponseInfo As New mailMergeResponseInfo
    ''' <summary>
    ''' Maps keys to procedures and is built once per instance; read through the non-generic
    ''' IDictionary indexer, an unknown key gives Nothing rather than throwing, while a Nothing key
    ''' throws ArgumentNullException.
    ''' </summary>
    Private _sdStoredProcedures As IDictionary
    Public Sub New()
         
        ' Keys are matched case-sensitively, and adding a key twice would throw ArgumentException
        ' here, so every new entry needs a unique key; several keys share one procedure, for
        ' example DREG and DREGTecOut.
        _sdStoredProcedures = New Dictionary(Of String, String)
        _sdStoredProcedures.Add("Letter", "[dbo].[GTKT_SP_CorrespondenceMailMerge]")
        _sdStoredProcedures.Add("NTO", "[dbo].[GTKT_SP_NTOMailMerge]")
        _sdStoredProcedures.Add("ChargeCert", "[dbo].[GTKT_SP_ChargeCertificateMailMerge]")
        _sdStoredProcedures.Add("DREG", "[dbo].[GTKT_SP_DebtRegistrationMailMerge]")
        _sdStoredProcedures.Add("DREGTecOut", "[dbo].[GTKT_SP_DebtRegistrationMailMerge]")
        _sdStoredProcedures.Add("CCATecOut", "[dbo].[GTKT_SP_CCATecOutMailMerge]")
        _sdStoredProcedures.Add("WOETecOut", "[dbo].[GTKT_SP_WOETecOutMailMerge]")
        _sdStoredProcedures.Add("AFW", "[dbo].[GTKT_SP_AFWMailMerge]")
        _sdStoredProcedures.Add("OFR", "[dbo].[GTKT_SP_OFRMailMerge]")
        _sdStoredProcedures.Add("WOE", "[dbo].[GTKT_SP_WOEMailMerge]")
        _sdStoredProcedures.Add("BailiffInst", "[dbo].[GTKT_SP_BailiffInstMailMerge]")
        _sdStoredProcedures.Add("AppealAcc", "[dbo].[GTKT_SP_AppealAccMailMerge]")
        _sdStoredProcedures.Add("AppealRej", "[dbo].[GTKT_SP_AppealRejMailMerge]")
        _sdStoredProcedures.Add("NoticeAcc", "[dbo].[GTKT_SP_NoticeAccMailMerge]")
        _sdStoredProcedures.Add("NoticeRej", "[dbo].[GTKT_SP_NoticeRejMailMerge]")
        _sdStoredProcedures.Add("EvidPack", "[dbo].[GTKT_SP_EvidPackMailMerge]")
        _sdStoredProcedures.Add("TECAccept", "[dbo].[GTKT_SP_TECAcceptMailMerge]")
        _sdStoredProcedures.Add("TECReject", "[dbo].[GTKT_SP_TECRejectMailMerge]")
        _sdStoredProcedures.Add("PermitLetter", "[dbo].[GTKT_SP_PermitCorrespondenceMailMerge]")
        _sdStoredProcedures.Add("PermitIssue", "[dbo].[GTKT_SP_PermitIssueMailMerge]")
        _sdStoredProcedures.Add("TECAcceptStatDec", "[dbo].[GTKT_SP_TECAcceptStatDecMailMerge]")
        _sdStoredProcedures.Add("TECRejectStatDec", "[dbo].[GTKT_SP_TECRejectStatDecMailMerge]")
        _sdStoredProcedures.Add("1984NTO", "[dbo].[GTKT_SP_1984NTOMailMerge]")
        _sdStoredProcedures.Add("1984NTOReminder", "[dbo].[GTKT_SP_1984NTOReminderMailMerge]")
        _sdStoredProcedures.Add("1984NIP", "[dbo].[GTKT_SP_1984NIPMailMerge]")
        _sdStoredProcedures.Add("CCTVPCN", "[dbo].[GTKT_SP_CCTVPCNMailMerge]")

        'TMA 2004
        _sdStoredProcedures.Add("NTOTMA2004", "[dbo].[GTKT_SP_NTOMailMergeTMA2004]")
        _sdStoredProcedures.Add("ChargeCertTMA2004", "[dbo].[GTKT_SP_ChargeCertificateMailMergeTMA2004]")
        _sdStoredProcedures.Add("DREGTMA2004", "[dbo].[GTKT_SP_DREGMailMergeTMA2004]")
        _sdStoredProcedures.Add("OFRTMA2004", "[dbo].[GTKT_SP_OFRMailMergeTMA2004]")
        _sdStoredProcedures.Add("WOETMA2004", "[dbo].[GTKT_SP_WOEMailMergeTMA2004]")
        _sdStoredProcedures.Add("BailiffInstTMA2004", "[dbo].[GTKT_SP_BailiffInstMailMergeTMA2004]")
        _sdStoredProcedures.Add("AppealAccTMA2004", "[dbo].[GTKT_SP_AppealAccMailMergeTMA2004]")
        _sdStoredProcedures.Add("AppealRejTMA2004", "[dbo].[GTKT_SP_AppealRejMailMergeTMA2004]")
        _sdStoredProcedures.Add("NoticeAccTMA2004", "[dbo].[GTKT_SP_NoticeAccMailMergeTMA2004]")
        _sdStoredProcedures.Add("NoticeRejTMA2004", "[dbo].[GTKT_SP_NoticeRejMailMergeTMA2004]")
        _sdStoredProcedures.Add("EvidPackTMA2004", "[dbo].[GTKT_SP_EvidPackMailMergeTMA2004]")
        _sdStoredProcedures.Add("TECAcceptOOTTMA2004", "[dbo].[GTKT_SP_TECAcceptOOTMailMergeTMA2004]")
        _sdStoredProcedures.Add("TECRejectOOTTMA2004", "[dbo].[GTKT_SP_TECRejectOOTMailMergeTMA2004]")
        _sdStoredProcedures.Add("TECAcceptStatDecTMA2004", "[dbo].[GTKT_SP_TECAcceptStatDecMailMergeTMA2004]")
        _sdStoredProcedures.Add("TECRejectStatDecTMA2004", "[dbo].[GTKT_SP_TECRejectStatDecMailMergeTMA2004]")
        _sdStoredProcedures.Add("ANC", "[dbo].[GTKT_SP_AppealNotContestedMailMerge]")
        _sdStoredProcedures.Add("APR", "[dbo].[GTKT_SP_AppealPostponementRequestMailMerge]")
        _sdStoredProcedures.Add("AFWTMA2004", "[dbo].[GTKT_SP_AFWMailMergeTMA2004]")
        _sdStoredProcedures.Add("ANCTMA2004", "[dbo].[GTKT_SP_AppealNotContestedMailMergeTMA2004]")
        _sdStoredProcedures.Add("APRTMA2004", "[dbo].[GTKT_SP_AppealPostponementRequestMailMergeTMA2004]")
        _sdStoredProcedures.Add("AC", "[dbo].[GTKT_SP_AppealContestedMailMerge]")
        _sdStoredProcedures.Add("ACTMA2004", "[dbo].[GTKT_SP_AppealContestedMailMergeTMA2004]")
        ' DREGTMA2004TecOut reuses the DREGTMA2004 procedure, and both keys are also in the
        ' nine-parameter list in performMailMergeUpdates.
        _sdStoredProcedures.Add("DREGTMA2004TecOut", "[dbo].[GTKT_SP_DREGMailMergeTMA2004]")
        _sdStoredProcedures.Add("CCTVMovingContravention", "[dbo].[GTKT_SP_CCTVMovingContraventionPCNMailMerge]")
        _sdStoredProcedures.Add("CCTVBusLaneContravention", "[dbo].[GTKT_SP_CCTVBusLaneContraventionPCNMailMerge]")
        _sdStoredProcedures.Add("CCTVBusLaneEnforcementNotice", "[dbo].[GTKT_SP_CCTVBusLaneEnforcementNoticeMailMerge]")
        _sdStoredProcedures.Add("PCNNotServed", "[dbo].[GTKT_SP_PCNNotServedMailMerge]")
        _sdStoredProcedures.Add("IRA", "[dbo].[GTKT_SP_InformalRepresentationAckMailMerge]")
        _sdStoredProcedures.Add("IRAcc", "[dbo].[GTKT_SP_IRAcceptedMailMerge]")
        _sdStoredProcedures.Add("IRRej", "[dbo].[GTKT_SP_IRRejectedMailMerge]")
        _sdStoredProcedures.Add("IRReceivedTimeExp", "[dbo].[GTKT_SP_IRReceivedTimeExpiredMailMerge]")
        _sdStoredProcedures.Add("FRA", "[dbo].[GTKT_SP_FormalRepresentationAckMailMerge]")
        _sdStoredProcedures.Add("PreDebt", "[dbo].[GTKT_SP_PreDebtRegReminderMailMerge]")
        _sdStoredProcedures.Add("PreDebtTMA2004", "[dbo].[GTKT_SP_PreDebtRegReminderMailMergeTMA2004]")
        _sdStoredProcedures.Add("FRTimeExp", "[dbo].[GTKT_SP_FRTimeExpiredMailMerge]")
        _sdStoredProcedures.Add("PCNCancelledLetterOut", "[dbo].[GTKT_SP_PCNCancelledLetterOutMailMerge]")
    End Sub

#Region " Public Properties "
    Public Property mailMergeRequestInfo() As mailMergeRequestInfo
        Get
            Return _mailMergeRequestInfo
        End Get
        Set(ByVal value As mailMergeRequestInfo)
            _mailMergeRequestInfo = value
        End Set
    End Property

    Public Property mailMergeResponseInfo() As mailMergeResponseInfo
        Get
            Return _mailMergeResponseInfo
        End Get
        Set(ByVal value As mailMergeResponseInfo)
            _mailMergeResponseInfo = value
        End Set
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Builds seven parameters, or nine for the DREG, DREGTecOut, DREGTMA2004, DREGTMA2004TecOut,
    ''' AFW and AFWTMA2004 keys, runs the chosen procedure through SqlHelper.ExecuteScalar and
    ''' records the outcome; unlike the letter variant, it maps a SqlException with message "100" to
    ''' code "001".
    ''' </summary>
    Public Sub performMailMergeUpdates()

        Dim storedProcParams() As SqlParameter = Nothing
        ' ReDim(8) makes nine slots (0 to 8) and ReDim(6) makes seven, so this key list must match
        ' the second check below, or slots 7 and 8 are left Nothing or written past the end of the
        ' array. Or does not short-circuit, so all six comparisons run, and a Nothing key compares
        ' equal to "" and takes the seven-slot path.
        If Me.mailMergeRequestInfo.nvMailMerge = "DREG" Or Me.mailMergeRequestInfo.nvMailMerge = "DREGTecOut" Or Me.mailMergeRequestInfo.nvMailMerge = "DREGTMA2004" Or Me.mailMergeRequestInfo.nvMailMerge = "DREGTMA2004TecOut" Or Me.mailMergeRequestInfo.nvMailMerge = "AFW" Or Me.mailMergeRequestInfo.nvMailMerge = "AFWTMA2004" Then
            ReDim storedProcParams(8)
        Else
            ReDim storedProcParams(6)
        End If


        storedProcParams(0) = New SqlParameter("@nv_ObjectID", SqlDbType.NText)
        storedProcParams(0).Value = _mailMergeRequestInfo.nvObjectID

        storedProcParams(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        storedProcParams(1).Value = _mailMergeRequestInfo.intAttendantId

        storedProcParams(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        storedProcParams(2).Value = _mailMergeRequestInfo.dtEventDateTime

        storedProcParams(3) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
        ' A MIME type of 0 means none was given and is sent as NULL, so 0 becomes DBNull while 3
        ' is sent as 3; IIf evaluates both branches, which does no harm because neither has side
        ' effects.
        storedProcParams(3).Value = IIf(_mailMergeRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _mailMergeRequestInfo.intStoredMIMEType)

        storedProcParams(4) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
        storedProcParams(4).Value = IIf(_mailMergeRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _mailMergeRequestInfo.intOutputMIMEType)

        ' The parameter size caps the file name at 50 characters, and a longer string value is cut
        ' to that size when sent.
        storedProcParams(5) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
        storedProcParams(5).Value = _mailMergeRequestInfo.nvOriginalFileName

        storedProcParams(6) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
        ' The stored document arrives as Base64 text; Nothing becomes NULL, while text that is not
        ' valid Base64 makes FromBase64String throw FormatException, which is outside the Try and
        ' so leaves the method.
        If _mailMergeRequestInfo.VBStoredData Is Nothing Then
            storedProcParams(6).Value = Convert.DBNull
        Else
            storedProcParams(6).Value = Convert.FromBase64String(_mailMergeRequestInfo.VBStoredData)
        End If

        ' Only the six keys given nine slots above get the organisation ID and the 500-character
        ' file name.
        If Me.mailMergeRequestInfo.nvMailMerge = "DREG" Or Me.mailMergeRequestInfo.nvMailMerge = "DREGTecOut" Or Me.mailMergeRequestInfo.nvMailMerge = "DREGTMA2004" Or Me.mailMergeRequestInfo.nvMailMerge = "DREGTMA2004TecOut" Or Me.mailMergeRequestInfo.nvMailMerge = "AFW" Or Me.mailMergeRequestInfo.nvMailMerge = "AFWTMA2004" Then
            storedProcParams(7) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
            storedProcParams(7).Value = _mailMergeRequestInfo.intOrganisationID

            storedProcParams(8) = New SqlParameter("@nv_TecFileName", SqlDbType.NVarChar, 500)
            storedProcParams(8).Value = _mailMergeRequestInfo.nvTecFileName
        End If

        Try
            Dim strError As String
            ' The procedure name comes from the map, so an unknown key passes Nothing as the
            ' command text, and a Nothing key throws ArgumentNullException into the generic
            ' handler; the scalar result is converted to String implicitly.
            strError = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, _sdStoredProcedures(Me.mailMergeRequestInfo.nvMailMerge), storedProcParams)
            ' Code "000" marks success, and the procedure's scalar result is passed back as
            ' ErrorMessage rather than discarded.
            _mailMergeResponseInfo.ErrorCode = "000"
            _mailMergeResponseInfo.ErrorMessage = strError
        Catch ex As SqlException
            Dim strError As String = ex.Message
            ' A SqlException whose message is exactly "100" becomes code "001" with a
            ' stage-transition message, worded for permits when the key is PermitIssue and for
            ' tickets otherwise.
            If strError = "100" Then
                _mailMergeResponseInfo.ErrorCode = "001"
                If Me.mailMergeRequestInfo.nvMailMerge = "PermitIssue" Then
                    _mailMergeResponseInfo.ErrorMessage = "This operation is not permitted on these Permits, due to the fact that the stage in which these permits are going to be moved is not in the list of next allowed stage list."
                Else
                    _mailMergeResponseInfo.ErrorMessage = "This operation is not permitted on these Tickets, due to the fact that the stage in which these permits are going to be moved is not in the list of next allowed stage list."
                End If
            Else
                ' Other SQL errors return their server error number as text, so 50000 becomes
                ' "50000", together with the server's message.
                _mailMergeResponseInfo.ErrorCode = ex.Number
                _mailMergeResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Non-SQL failures inside the Try, such as the ArgumentNullException from a Nothing
            ' key, all share code "111".
            _mailMergeResponseInfo.ErrorCode = "111"
            _mailMergeResponseInfo.ErrorMessage = ex.Message
        Finally
            storedProcParams = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Always sends eight parameters, with nvCorrespondenceID at index 1 shifting the rest up by
    ''' one and no organisation or Tec file name, so the procedure chosen by nvMailMerge must accept
    ''' that set. SQL errors are not mapped, so even a "100" message comes back under its server
    ''' error number.
    ''' </summary>
    Public Sub performLetterMailMergeUpdates()

        ' Dim storedProcParams(7) declares eight elements, numbered 0 to 7.
        Dim storedProcParams(7) As SqlParameter

        storedProcParams(0) = New SqlParameter("@nv_ObjectID", SqlDbType.NText)
        storedProcParams(0).Value = _mailMergeRequestInfo.nvObjectID

        ' The correspondence ID is sent as NText, the same way as the object ID.
        storedProcParams(1) = New SqlParameter("@nv_CorrespondenceID", SqlDbType.NText)
        storedProcParams(1).Value = _mailMergeRequestInfo.nvCorrespondenceID

        storedProcParams(2) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        storedProcParams(2).Value = _mailMergeRequestInfo.intAttendantId

        storedProcParams(3) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        storedProcParams(3).Value = _mailMergeRequestInfo.dtEventDateTime

        storedProcParams(4) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
        storedProcParams(4).Value = IIf(_mailMergeRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _mailMergeRequestInfo.intStoredMIMEType)

        storedProcParams(5) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
        storedProcParams(5).Value = IIf(_mailMergeRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _mailMergeRequestInfo.intOutputMIMEType)

        storedProcParams(6) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
        storedProcParams(6).Value = _mailMergeRequestInfo.nvOriginalFileName

        ' Base64 is handled as in performMailMergeUpdates: Nothing becomes NULL, and invalid text
        ' throws before the Try.
        storedProcParams(7) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
        If _mailMergeRequestInfo.VBStoredData Is Nothing Then
            storedProcParams(7).Value = Convert.DBNull
        Else
            storedProcParams(7).Value = Convert.FromBase64String(_mailMergeRequestInfo.VBStoredData)
        End If

        Try
            Dim strError As String
            ' Uses the same key map as performMailMergeUpdates, so the same lookup rules apply
            ' here for unknown or Nothing keys.
            strError = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, _sdStoredProcedures(Me.mailMergeRequestInfo.nvMailMerge), storedProcParams)
            _mailMergeResponseInfo.ErrorCode = "000"
            _mailMergeResponseInfo.ErrorMessage = strError
        Catch ex As SqlException
            _mailMergeResponseInfo.ErrorCode = ex.Number
            _mailMergeResponseInfo.ErrorMessage = ex.Message
        Catch ex As Exception
            _mailMergeResponseInfo.ErrorCode = "111"
            _mailMergeResponseInfo.ErrorMessage = ex.Message
        Finally
            storedProcParams = Nothing
        End Try

    End Sub
#End Region

#Region " Private Methods "
     
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Dispose only sets this flag, and the class holds no connection of its own because each
    ''' perform call hands the connection string to SqlHelper.
    ''' </summary>
    Private disposedValue As Boolean = False 
    Protected Overridable Sub Dispose(disposing As Boolean)
        disposedValue = True
    End Sub
 
    ''' <summary>
    ''' Calls Dispose(True) and suppresses finalization, so Using blocks around this class are
    ''' allowed but release nothing held by this class.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
