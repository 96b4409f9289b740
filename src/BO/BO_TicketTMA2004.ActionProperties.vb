' Wraps many pairs of request and response objects for ticket actions in get/set properties, and
' runs three of those actions against the database. MarkInRepresentationTMA2004,
' MarkStatDecAcceptedTMA2004 and MarkStatDecRejectedTMA2004 each read a request object from a
' private field. They turn its members into SqlParameter values, mapping a zero reason and empty
' strings to database NULL. They then call a stored procedure through DAL.SqlHelper.ExecuteScalar
' on BO_Common.strConnStr. None returns a value: the outcome goes into the matching response field
' as ErrorCode and ErrorMessage, "000" plus the scalar result on success. A caller must set the
' request and response objects first and read the response afterwards.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Collections.Generic
Imports torriZa.BO.RequestInfo
Imports torriZa.BO.ResponseInfo
Namespace BO
Partial Public Class BO_TicketTMA2004
    Implements IDisposable

    ''' <summary>
    ''' Plain pass-through to the private field, with no validation. Nothing is stored as given, and
    ''' the getter returns whatever was last set. Every property in this file follows the same
    ''' pattern, so this note holds for the rest.
    ''' </summary>
    Public Property DebtRegistrationConfirmedTMA2004RequestInfo() As DebtRegistrationConfirmedTMA2004RequestInfo
        Get
            Return _DebtRegistrationConfirmedTMA2004RequestInfo
        End Get
        Set(ByVal Value As DebtRegistrationConfirmedTMA2004RequestInfo)
            _DebtRegistrationConfirmedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property WarrantRequestConfirmedTMA2004ResponseInfo() As WarrantRequestConfirmedTMA2004ResponseInfo
        Get
            Return _WarrantRequestConfirmedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As WarrantRequestConfirmedTMA2004ResponseInfo)
            _WarrantRequestConfirmedTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property WarrantRequestConfirmedTMA2004RequestInfo() As WarrantRequestConfirmedTMA2004RequestInfo
        Get
            Return _WarrantRequestConfirmedTMA2004RequestInfo
        End Get
        Set(ByVal Value As WarrantRequestConfirmedTMA2004RequestInfo)
            _WarrantRequestConfirmedTMA2004RequestInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter read and write the field
    ''' _NoticeOfAcceptacenLetterOutTMA2004RequestInfo, spelled exactly so. Code that reaches the
    ''' field directly must use that spelling, not the property's.
    ''' </summary>
    Public Property NoticeOfAcceptanceLetterOutTMA2004RequestInfo() As NoticeOfAcceptanceLetterOutTMA2004RequestInfo
        Get
            Return _NoticeOfAcceptacenLetterOutTMA2004RequestInfo
        End Get
        Set(ByVal Value As NoticeOfAcceptanceLetterOutTMA2004RequestInfo)
            _NoticeOfAcceptacenLetterOutTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property NoticeOfAcceptanceLetterOutTMA2004ResponseInfo() As NoticeOfAcceptanceLetterOutTMA2004ResponseInfo
        Get
            Return _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo
        End Get
        Set(ByVal Value As NoticeOfAcceptanceLetterOutTMA2004ResponseInfo)
            _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared with the type NoticeOfRejectionletterOutTMA2004RequestInfo, and it stores to the
    ''' field of that spelling. Names match case-insensitively in Visual Basic, so the capital L in
    ''' the property name makes no difference.
    ''' </summary>
    Public Property NoticeOfRejectionLetterOutTMA2004RequestInfo() As NoticeOfRejectionletterOutTMA2004RequestInfo
        Get
            Return _NoticeOfRejectionletterOutTMA2004RequestInfo
        End Get
        Set(ByVal Value As NoticeOfRejectionletterOutTMA2004RequestInfo)
            _NoticeOfRejectionletterOutTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property NoticeOfRejectionletterOutTMA2004ResponseInfo() As NoticeOfRejectionletterOutTMA2004ResponseInfo
        Get
            Return _NoticeOfRejectionletterOutTMA2004ResponseInfo
        End Get
        Set(ByVal Value As NoticeOfRejectionletterOutTMA2004ResponseInfo)
            _NoticeOfRejectionletterOutTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property ChangeOwnerAddressTMA2004ResponseInfo() As ChangeOwnerAddressTMA2004ResponseInfo
        Get
            Return _ChangeOwnerAddressTMA2004ResponseInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressTMA2004ResponseInfo)
            _ChangeOwnerAddressTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property ChangeOwnerAddressTMA2004RequestInfo() As ChangeOwnerAddressTMA2004RequestInfo
        Get
            Return _ChangeOwnerAddressTMA2004RequestInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressTMA2004RequestInfo)
            _ChangeOwnerAddressTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo() As ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo
        Get
            Return _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo)
            _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo() As ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo
        Get
            Return _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo)
            _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo() As ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo
        Get
            Return _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo)
            _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo() As ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo
        Get
            Return _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo)
            _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The property name drops "CCTV" and "TMA2004", but its type and backing field are the
    ''' ChangeOwnerAddressCCTVParkingEnforcementTMA2004 ones. Search by the field name when tracing
    ''' where the value is used.
    ''' </summary>
    Public Property ChangeOwnerAddressParkingEnforcementResponseInfo() As ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo
        Get
            Return _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo)
            _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The request counterpart of the property above, with the same naming gap. It is backed by
    ''' _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.
    ''' </summary>
    Public Property ChangeOwnerAddressParkingEnforcementRequestInfo() As ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo
        Get
            Return _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo)
            _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo() As ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo
        Get
            Return _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo)
            _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property ChangeOwnerAddressPCNNotServedTMA2004RequestInfo() As ChangeOwnerAddressPCNNotServedTMA2004RequestInfo
        Get
            Return _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo
        End Get
        Set(ByVal Value As ChangeOwnerAddressPCNNotServedTMA2004RequestInfo)
            _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkInformalRepresentationReceivedTMA2004ResponseInfo() As MarkInformalRepresentationReceivedTMA2004ResponseInfo
        Get
            Return _MarkInformalRepresentationReceivedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkInformalRepresentationReceivedTMA2004ResponseInfo)
            _MarkInformalRepresentationReceivedTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property MarkInformalRepresentationReceivedTMA2004RequestInfo() As MarkInformalRepresentationReceivedTMA2004RequestInfo
        Get
            Return _MarkInformalRepresentationReceivedTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkInformalRepresentationReceivedTMA2004RequestInfo)
            _MarkInformalRepresentationReceivedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkInformalRepresentationAcceptedTMA2004ResponseInfo() As MarkInformalRepresentationAcceptedTMA2004ResponseInfo
        Get
            Return _MarkInformalRepresentationAcceptedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkInformalRepresentationAcceptedTMA2004ResponseInfo)
            _MarkInformalRepresentationAcceptedTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property MarkInformalRepresentationAcceptedTMA2004RequestInfo() As MarkInformalRepresentationAcceptedTMA2004RequestInfo
        Get
            Return _MarkInformalRepresentationAcceptedTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkInformalRepresentationAcceptedTMA2004RequestInfo)
            _MarkInformalRepresentationAcceptedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkInformalRepresentationRejectedTMA2004ResponseInfo() As MarkInformalRepresentationRejectedTMA2004ResponseInfo
        Get
            Return _MarkInformalRepresentationRejectedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkInformalRepresentationRejectedTMA2004ResponseInfo)
            _MarkInformalRepresentationRejectedTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property MarkInformalRepresentationRejectedTMA2004RequestInfo() As MarkInformalRepresentationRejectedTMA2004RequestInfo
        Get
            Return _MarkInformalRepresentationRejectedTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkInformalRepresentationRejectedTMA2004RequestInfo)
            _MarkInformalRepresentationRejectedTMA2004RequestInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' These fields are separate from _MarkInRepresentationTMA2004RequestInfo and its response,
    ''' which MarkInRepresentationTMA2004 below reads and writes. Setting this pair has no effect on
    ''' that method.
    ''' </summary>
    Public Property MarkInRepresentationWithAcknowledgementTMA2004RequestInfo() As MarkInRepresentationWithAcknowledgementTMA2004RequestInfo
        Get
            Return _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkInRepresentationWithAcknowledgementTMA2004RequestInfo)
            _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo() As MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo
        Get
            Return _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo)
            _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property MarkFormalRepresentationReceivedTMA2004ResponseInfo() As MarkFormalRepresentationReceivedTMA2004ResponseInfo
        Get
            Return _MarkFormalRepresentationReceivedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkFormalRepresentationReceivedTMA2004ResponseInfo)
            _MarkFormalRepresentationReceivedTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property MarkFormalRepresentationReceivedTMA2004RequestInfo() As MarkFormalRepresentationReceivedTMA2004RequestInfo
        Get
            Return _MarkFormalRepresentationReceivedTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkFormalRepresentationReceivedTMA2004RequestInfo)
            _MarkFormalRepresentationReceivedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property ProcessDVLAVQ5TMA2004ResponseInfo() As ProcessDVLAVQ5TMA2004ResponseInfo
        Get
            Return _ProcessDVLAVQ5TMA2004ResponseInfo
        End Get
        Set(ByVal Value As ProcessDVLAVQ5TMA2004ResponseInfo)
            _ProcessDVLAVQ5TMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property ProcessDVLAVQ5TMA2004RequestInfo() As ProcessDVLAVQ5TMA2004RequestInfo
        Get
            Return _ProcessDVLAVQ5TMA2004RequestInfo
        End Get
        Set(ByVal Value As ProcessDVLAVQ5TMA2004RequestInfo)
            _ProcessDVLAVQ5TMA2004RequestInfo = Value
        End Set
    End Property

    Public Property CancelLetterOutTMA2004RequestInfo() As CancelLetterOutTMA2004RequestInfo
        Get
            Return _CancelLetterOutTMA2004RequestInfo
        End Get
        Set(ByVal Value As CancelLetterOutTMA2004RequestInfo)
            _CancelLetterOutTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property CancelLetterOutTMA2004ResponseInfo() As CancelLetterOutTMA2004ResponseInfo
        Get
            Return _CancelLetterOutTMA2004ResponseInfo
        End Get
        Set(ByVal Value As CancelLetterOutTMA2004ResponseInfo)
            _CancelLetterOutTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Calls GTKT_SP_MarkInRepresentationTMA2004 with fourteen values taken from
    ''' _MarkInRepresentationTMA2004RequestInfo, and writes the result to
    ''' _MarkInRepresentationTMA2004ResponseInfo. The parameters are built before the Try, so a
    ''' request field left as Nothing raises a NullReferenceException to the caller rather than
    ''' being mapped to code 111.
    ''' </summary>
    Public Sub MarkInRepresentationTMA2004()
        ' An upper bound of 13 gives fourteen slots, indexes 0 through 13, and each one is filled
        ' below. Adding a procedure parameter means raising this bound as well as adding the
        ' assignment.
        Dim parameters(13) As SqlParameter
        parameters(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        ' Attendant, ticket, stage, event time and notes are sent exactly as held. Unlike the
        ' reason below, a 0 in any of these integers goes to the procedure as 0, not NULL.
        parameters(0).Value = _MarkInRepresentationTMA2004RequestInfo.intAttendantId
        parameters(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        parameters(1).Value = _MarkInRepresentationTMA2004RequestInfo.intTicketID
        parameters(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        parameters(2).Value = _MarkInRepresentationTMA2004RequestInfo.intStageID
        parameters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        parameters(3).Value = _MarkInRepresentationTMA2004RequestInfo.dtEventDateTime
        ' Notes are typed NText with no size given, so no length is declared on this parameter.
        parameters(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        parameters(4).Value = _MarkInRepresentationTMA2004RequestInfo.strNotes
        parameters(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Convert.DBNull is DBNull.Value, and IIf evaluates both branches and returns Object. A
        ' reason of 0 therefore reaches the procedure as NULL, while any other value passes
        ' through unchanged: 0 gives NULL, 12 gives 12.
        parameters(5).Value = IIf(_MarkInRepresentationTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkInRepresentationTMA2004RequestInfo.intReasonID)
        parameters(6) = New SqlParameter("@nvDriverName", SqlDbType.NVarChar, 200)
        ' Each driver field, from here to the country, follows one rule. Nothing or "" becomes
        ' DBNull. Any other text, even a single space, is sent as NVarChar with a declared size of
        ' 200.
        parameters(6).Value = IIf(String.IsNullOrEmpty(_MarkInRepresentationTMA2004RequestInfo.strDriverName), DBNull.Value, _MarkInRepresentationTMA2004RequestInfo.strDriverName)
        parameters(7) = New SqlParameter("@nvDriverAddress1", SqlDbType.NVarChar, 200)
        parameters(7).Value = IIf(String.IsNullOrEmpty(_MarkInRepresentationTMA2004RequestInfo.strDriverAddress1), DBNull.Value, _MarkInRepresentationTMA2004RequestInfo.strDriverAddress1)
        parameters(8) = New SqlParameter("@nvDriverAddress2", SqlDbType.NVarChar, 200)
        parameters(8).Value = IIf(String.IsNullOrEmpty(_MarkInRepresentationTMA2004RequestInfo.strDriverAddress2), DBNull.Value, _MarkInRepresentationTMA2004RequestInfo.strDriverAddress2)
        parameters(9) = New SqlParameter("@nvDriverAddress3", SqlDbType.NVarChar, 200)
        parameters(9).Value = IIf(String.IsNullOrEmpty(_MarkInRepresentationTMA2004RequestInfo.strDriverAddress3), DBNull.Value, _MarkInRepresentationTMA2004RequestInfo.strDriverAddress3)
        parameters(10) = New SqlParameter("@nvDriverAddress4", SqlDbType.NVarChar, 200)
        parameters(10).Value = IIf(String.IsNullOrEmpty(_MarkInRepresentationTMA2004RequestInfo.strDriverAddress4), DBNull.Value, _MarkInRepresentationTMA2004RequestInfo.strDriverAddress4)
        parameters(11) = New SqlParameter("@nvDriverAddress5", SqlDbType.NVarChar, 200)
        parameters(11).Value = IIf(String.IsNullOrEmpty(_MarkInRepresentationTMA2004RequestInfo.strDriverAddress5), DBNull.Value, _MarkInRepresentationTMA2004RequestInfo.strDriverAddress5)
        parameters(12) = New SqlParameter("@nvDriverPostcode", SqlDbType.NVarChar, 200)
        parameters(12).Value = IIf(String.IsNullOrEmpty(_MarkInRepresentationTMA2004RequestInfo.strDriverPostcode), DBNull.Value, _MarkInRepresentationTMA2004RequestInfo.strDriverPostcode)
        parameters(13) = New SqlParameter("@nvDriverCountry", SqlDbType.NVarChar, 200)
        parameters(13).Value = IIf(String.IsNullOrEmpty(_MarkInRepresentationTMA2004RequestInfo.strDriverCountry), DBNull.Value, _MarkInRepresentationTMA2004RequestInfo.strDriverCountry)

        Try
            ' ExecuteScalar yields the first column of the first row, and CType turns it into the
            ' success message. No row gives Nothing. A DBNull value fails the String conversion
            ' and lands in the code-111 branch before "000" is set.
            Dim strRes As String = CType(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkInRepresentationTMA2004]", parameters), String)
            ' ErrorCode is written only after the procedure call and conversion succeed. On any
            ' failure one of the Catch branches sets the code instead.
            _MarkInRepresentationTMA2004ResponseInfo.ErrorCode = "000"
            _MarkInRepresentationTMA2004ResponseInfo.ErrorMessage = strRes
        Catch ex As SqlException
            ' The whole message text is compared. Only a raised error whose message is exactly
            ' "001", "002" or "100" is replaced by a fixed user message. These are exact matches,
            ' so the order of the tests does not change the result.
            Dim strErr As String = ex.Message
            If strErr = "001" Then
                _MarkInRepresentationTMA2004ResponseInfo.ErrorCode = "001"
                _MarkInRepresentationTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
            ElseIf strErr = "002" Then
                _MarkInRepresentationTMA2004ResponseInfo.ErrorCode = "002"
                _MarkInRepresentationTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
            ElseIf strErr = "100" Then
                _MarkInRepresentationTMA2004ResponseInfo.ErrorCode = "100"
                _MarkInRepresentationTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Any other SQL error keeps its server error number as the code and its original
                ' text as the message.
                _MarkInRepresentationTMA2004ResponseInfo.ErrorCode = ex.Number
                _MarkInRepresentationTMA2004ResponseInfo.ErrorMessage = ex.Message
            End If
        Catch exp As Exception
            ' Non-SQL failures share code 111 with the exception text, such as a failed conversion
            ' of the scalar. If the response field is Nothing, these writes throw again and that
            ' exception leaves the method.
            _MarkInRepresentationTMA2004ResponseInfo.ErrorCode = "111"
            _MarkInRepresentationTMA2004ResponseInfo.ErrorMessage = exp.Message
        Finally
            ' Runs on every path and only drops this method's reference to the array.
            parameters = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Follows the flow of MarkInRepresentationTMA2004 with only the six common parameters and no
    ''' driver details. It calls GTKT_SP_MarkStatDecAcceptedTMA2004, reading
    ''' _MarkStatDecAcceptedTMA2004RequestInfo and writing _MarkStatDecAcceptedTMA2004ResponseInfo.
    ''' </summary>
    Public Sub MarkStatDecAcceptedTMA2004()
        ' An upper bound of 5 gives six slots, one per parameter set below.
        Dim parameters(5) As SqlParameter
        parameters(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        ' Attendant, ticket, stage, event time and notes pass through unchanged, so a 0 here is
        ' sent as 0.
        parameters(0).Value = _MarkStatDecAcceptedTMA2004RequestInfo.intAttendantId
        parameters(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        parameters(1).Value = _MarkStatDecAcceptedTMA2004RequestInfo.intTicketID
        parameters(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        parameters(2).Value = _MarkStatDecAcceptedTMA2004RequestInfo.intStageID
        parameters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        parameters(3).Value = _MarkStatDecAcceptedTMA2004RequestInfo.dtEventDateTime
        parameters(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        parameters(4).Value = _MarkStatDecAcceptedTMA2004RequestInfo.strNotes
        parameters(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' The same zero-to-NULL rule as above: a reason of 0 is sent as NULL, and any other value
        ' is sent as is.
        parameters(5).Value = IIf(_MarkStatDecAcceptedTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatDecAcceptedTMA2004RequestInfo.intReasonID)

        Try
            ' The scalar becomes the success message. Nothing stays Nothing, and a DBNull value
            ' fails the conversion and ends as code 111.
            Dim strRes As String = CType(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatDecAcceptedTMA2004]", parameters), String)
            _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorCode = "000"
            _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorMessage = strRes
        Catch ex As SqlException
            ' This method tests "100" before "002", unlike MarkInRepresentationTMA2004. The
            ' matches are exact, so the order has no effect. The texts are copies of those in the
            ' other methods, so editing one does not change the others.
            Dim strErr As String = ex.Message
            If strErr = "001" Then
                _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorCode = "001"
                _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
            ElseIf strErr = "100" Then
                _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorCode = "100"
                _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            ElseIf strErr = "002" Then
                _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorCode = "002"
                _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
            Else
                ' Unmatched SQL errors pass through the server error number and message.
                _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorCode = ex.Number
                _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorMessage = ex.Message
            End If
        Catch exp As Exception
            ' Any other exception, including a failed cast of the scalar, becomes code 111 with
            ' its own message.
            _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorCode = "111"
            _MarkStatDecAcceptedTMA2004ResponseInfo.ErrorMessage = exp.Message
        Finally
            ' Runs on every path and only clears the local reference.
            parameters = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Differs from MarkStatDecAcceptedTMA2004 only in the procedure,
    ''' GTKT_SP_MarkStatDecRejectedTMA2004, and in its request and response fields,
    ''' _MarkStatDecRejectedTMA2004RequestInfo and _MarkStatDecRejectedTMA2004ResponseInfo. Both
    ''' fields must be set before the call, or the method throws rather than reporting a code.
    ''' </summary>
    Public Sub MarkStatDecRejectedTMA2004()
        ' Six slots, indexes 0 through 5, matching the six parameters below.
        Dim parameters(5) As SqlParameter
        parameters(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        parameters(0).Value = _MarkStatDecRejectedTMA2004RequestInfo.intAttendantId
        parameters(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        parameters(1).Value = _MarkStatDecRejectedTMA2004RequestInfo.intTicketID
        parameters(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        parameters(2).Value = _MarkStatDecRejectedTMA2004RequestInfo.intStageID
        parameters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        parameters(3).Value = _MarkStatDecRejectedTMA2004RequestInfo.dtEventDateTime
        parameters(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        parameters(4).Value = _MarkStatDecRejectedTMA2004RequestInfo.strNotes
        parameters(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason of 0 is sent as NULL. For example, 0 gives NULL and 4 gives 4.
        parameters(5).Value = IIf(_MarkStatDecRejectedTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatDecRejectedTMA2004RequestInfo.intReasonID)

        Try
            ' On success the scalar text becomes ErrorMessage and the code becomes "000". A DBNull
            ' result fails the cast and is reported as code 111 instead.
            Dim strRes As String = CType(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatDecRejectedTMA2004]", parameters), String)
            _MarkStatDecRejectedTMA2004ResponseInfo.ErrorCode = "000"
            _MarkStatDecRejectedTMA2004ResponseInfo.ErrorMessage = strRes
        Catch ex As SqlException
            ' The message is matched exactly against "001", "100" and "002", in that order. Any
            ' other text falls to the pass-through branch.
            Dim strErr As String = ex.Message
            If strErr = "001" Then
                _MarkStatDecRejectedTMA2004ResponseInfo.ErrorCode = "001"
                _MarkStatDecRejectedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
            ElseIf strErr = "100" Then
                _MarkStatDecRejectedTMA2004ResponseInfo.ErrorCode = "100"
                _MarkStatDecRejectedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            ElseIf strErr = "002" Then
                _MarkStatDecRejectedTMA2004ResponseInfo.ErrorCode = "002"
                _MarkStatDecRejectedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
            Else
                ' The server's error number and message are kept for SQL errors the checks above
                ' do not match.
                _MarkStatDecRejectedTMA2004ResponseInfo.ErrorCode = ex.Number
                _MarkStatDecRejectedTMA2004ResponseInfo.ErrorMessage = ex.Message
            End If
        Catch exp As Exception
            ' Catches everything that is not a SqlException and reports it as code 111 with the
            ' exception's message.
            _MarkStatDecRejectedTMA2004ResponseInfo.ErrorCode = "111"
            _MarkStatDecRejectedTMA2004ResponseInfo.ErrorMessage = exp.Message
        Finally
            ' Executed on success and on every handled failure, and it only drops the local array
            ' reference.
            parameters = Nothing
        End Try
    End Sub

End Class
End Namespace
