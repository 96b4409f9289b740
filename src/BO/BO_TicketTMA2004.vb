' Holds, for each ticket operation, a pair made of one request object and one response object, and
' exposes many of those pairs through public read/write properties. Each pair lives in two private
' fields. Most request fields start as Nothing, so a caller must assign one through its setter
' before reading from it. Every response field, and a few request fields, is created with New when
' the class is constructed, so its getter returns an instance from the start. The getters and
' setters add no checks, copying or side effects, so whatever is assigned is exactly what later
' reads return.
Imports System.Data.SqlClient
Imports torriZa.Framework.Utils
Imports torriZa.Framework.Data
Imports torriZa.Framework.SystemFramework
Imports torriZa.Framework
Imports torriZa.Framework.Data.SQLDatabase
Imports torriZa.BO.BO_Ticket

Namespace BO
Partial Public Class BO_TicketTMA2004
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Request fields declared without New, like this one, are Nothing when the object is built;
    ''' the matching getter returns Nothing until its setter has been called.
    ''' </summary>
    Private _MarkInRepresentationTMA2004RequestInfo As MarkInRepresentationTMA2004RequestInfo
    ''' <summary>
    ''' Response fields are created with New along with the object, so code can read from the
    ''' response property or write into it straight away without assigning one first.
    ''' </summary>
    Private _MarkInRepresentationTMA2004ResponseInfo As New MarkInRepresentationTMA2004ResponseInfo
    ''' <summary>
    ''' This field is read and written through the property MarkStatDecAcceptedRequestTMA2004Info,
    ''' whose word order differs from the field and type names; search by the property name when
    ''' tracing callers.
    ''' </summary>
    Private _MarkStatDecAcceptedTMA2004RequestInfo As MarkStatDecAcceptedTMA2004RequestInfo
    Private _MarkStatDecAcceptedTMA2004ResponseInfo As New MarkStatDecAcceptedTMA2004ResponseInfo
    ''' <summary>
    ''' Exposed through MarkStatDecRejectedRequestTMA2004Info, which follows the same altered word
    ''' order as the accepted pair above.
    ''' </summary>
    Private _MarkStatDecRejectedTMA2004RequestInfo As MarkStatDecRejectedTMA2004RequestInfo
    Private _MarkStatDecRejectedTMA2004ResponseInfo As New MarkStatDecRejectedTMA2004ResponseInfo
    ''' <summary>
    ''' Like the other requests without New, this stays Nothing until the
    ''' MarkNoticeOfAcceptanceReadyTMA2004RequestInfo setter assigns it.
    ''' </summary>
    Private _MarkNoticeOfAcceptanceReadyTMA2004RequestInfo As MarkNoticeOfAcceptanceReadyTMA2004RequestInfo
    Private _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo As New MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo
    ''' <summary>
    ''' Holds the request for the out-of-time accepted case, kept apart from the ordinary accepted
    ''' pair so each case keeps its own request and response objects.
    ''' </summary>
    Private _MarkStatDecOOTAcceptedTMA2004RequestInfo As MarkStatDecOOTAcceptedTMA2004RequestInfo
    Private _MarkStatDecOOTAcceptedTMA2004ResponseInfo As New MarkStatDecOOTAcceptedTMA2004ResponseInfo
    Private _MarkStatDecOOTRejectedTMA2004RequestInfo As MarkStatDecOOTRejectedTMA2004RequestInfo
    Private _MarkStatDecOOTRejectedTMA2004ResponseInfo As New MarkStatDecOOTRejectedTMA2004ResponseInfo
    ''' <summary>
    ''' The rejection-ready pair mirrors the acceptance-ready pair above; each has its own fields,
    ''' so setting one never affects the other.
    ''' </summary>
    Private _MarkNoticeOfRejectionReadyTMA2004RequestInfo As MarkNoticeOfRejectionReadyTMA2004RequestInfo
    Private _MarkNoticeOfRejectionReadyTMA2004ResponseInfo As New MarkNoticeOfRejectionReadyTMA2004ResponseInfo

    ''' <summary>
    ''' The pairs in this block follow the same rule as those above: requests start as Nothing and
    ''' responses start as new instances.
    ''' </summary>
    Private _MarkInAppealTMA2004RequestInfo As MarkInAppealTMA2004RequestInfo
    Private _MarkInAppealTMA2004ResponseInfo As New MarkInAppealTMA2004ResponseInfo
    Private _MarkAppealAcceptanceReadyTMA2004RequestInfo As MarkAppealAcceptanceReadyTMA2004RequestInfo
    Private _MarkAppealAcceptanceReadyTMA2004ResponseInfo As New MarkAppealAcceptanceReadyTMA2004ResponseInfo
    Private _MarkStatutoryDecReceivedTMA2004RequestInfo As MarkStatutoryDecReceivedTMA2004RequestInfo
    Private _MarkStatutoryDecReceivedTMA2004ResponseInfo As New MarkStatutoryDecReceivedTMA2004ResponseInfo
    ''' <summary>
    ''' Starts as Nothing and is reachable from outside only through the
    ''' ReturnFromStatDecRejectedTMA2004RequestInfo property.
    ''' </summary>
    Private _ReturnFromStatDecRejectedTMA2004RequestInfo As ReturnFromStatDecRejectedTMA2004RequestInfo
    Private _ReturnFromStatDecRejectedTMA2004ResponseInfo As New ReturnFromStatDecRejectedTMA2004ResponseInfo
    ''' <summary>
    ''' Has its own request and response pair, assigned through the AddHearingDateTMA2004
    ''' properties, like each other operation in the class.
    ''' </summary>
    Private _AddHearingDateTMA2004RequestInfo As AddHearingDateTMA2004RequestInfo
    Private _AddHearingDateTMA2004ResponseInfo As New AddHearingDateTMA2004ResponseInfo
    Private _MarkAppealRejectionReadyTMA2004RequestInfo As MarkAppealRejectionReadyTMA2004RequestInfo
    Private _MarkAppealRejectionReadyTMA2004ResponseInfo As New MarkAppealRejectionReadyTMA2004ResponseInfo

    ''' <summary>
    ''' Both fields of this pair are private; outside code reaches them only through the
    ''' MarkBailiffInstructionReady properties.
    ''' </summary>
    Private _MarkBailiffInstructionReadyTMA2004RequestInfo As MarkBailiffInstructionReadyTMA2004RequestInfo
    Private _MarkBailiffInstructionReadyTMA2004ResponseInfo As New MarkBailiffInstructionReadyTMA2004ResponseInfo

    ''' <summary>
    ''' Unlike most request fields, this one is created with New, so the
    ''' MarkAppealWithdrawnTMA2004RequestInfo getter returns an instance before any assignment.
    ''' </summary>
    Private _MarkAppealWithdrawnTMA2004RequestInfo As New MarkAppealWithdrawnTMA2004RequestInfo
    Private _MarkAppealWithdrawnTMA2004ResponseInfo As New MarkAppealWithdrawnTMA2004ResponseInfo

    ''' <summary>
    ''' Starts as Nothing; callers must assign it through
    ''' ResubmitToLicensingAuthorityTMA2004RequestInfo before reading from it.
    ''' </summary>
    Private _ResubmitToLicensingAuthorityTMA2004RequestInfo As ResubmitToLicensingAuthorityTMA2004RequestInfo
    Private _ResubmitToLicensingAuthorityTMA2004ResponseInfo As New ResubmitToLicensingAuthorityTMA2004ResponseInfo

    ''' <summary>
    ''' Created with New, so the ReIssuePCN request can be filled in place through its getter
    ''' without first calling the setter.
    ''' </summary>
    Private _ReIssuePCNTMA2004RequestInfo As New ReIssuePCNTMA2004RequestInfo
    Private _ReIssuePCNTMA2004ResponseInfo As New ReIssuePCNTMA2004ResponseInfo

    ''' <summary>
    ''' Also created with New, so the ReturnToNTO request getter does not return Nothing on a
    ''' freshly built object.
    ''' </summary>
    Private _ReturnToNTOTMA2004RequestInfo As New ReturnToNTOTMA2004RequestInfo
    Private _ReturnToNTOTMA2004ResponseInfo As New ReturnToNTOTMA2004ResponseInfo

    ''' <summary>
    ''' The response on the next line adds empty parentheses to New; in Visual Basic that calls the
    ''' same parameterless constructor as the other declarations.
    ''' </summary>
    Private _AppealNotContestedTMA2004RequestInfo As New AppealNotContestedTMA2004RequestInfo
    Private _AppealNotContestedTMA2004ResponseInfo As New AppealNotContestedTMA2004ResponseInfo()

    ''' <summary>
    ''' Created with New, so both objects of the postponement pair exist as soon as the class is
    ''' constructed.
    ''' </summary>
    Private _AppealPostponementRequestTMA2004RequestInfo As New AppealPostponementRequestTMA2004RequestInfo
    Private _AppealPostponementRequestTMA2004ResponseInfo As New AppealPostponementRequestTMA2004ResponseInfo


    ''' <summary>
    ''' The field name is spelled Reqeust, but its type is AppealContestedTMA2004RequestInfo; the
    ''' property AppealContestedTMA2004RequestInfo reads and writes this field, so a rename must
    ''' update both accessors.
    ''' </summary>
    Private _AppealContestedTMA2004ReqeustInfo As New AppealContestedTMA2004RequestInfo
    Private _AppealContestedTMA2004ResponseInfo As New AppealContestedTMA2004ResponseInfo

    ''' <summary>
    ''' Only the response of this pair has a public property; the request stays Nothing unless code
    ''' inside the class assigns it.
    ''' </summary>
    Private _DebtRegistrationConfirmedTMA2004RequestInfo As DebtRegistrationConfirmedTMA2004RequestInfo
    Private _DebtRegistrationConfirmedTMA2004ResponseInfo As New DebtRegistrationConfirmedTMA2004ResponseInfo

    ''' <summary>
    ''' Neither field of this pair has a property, so only members of this class can read or replace
    ''' them; the request starts as Nothing.
    ''' </summary>
    Private _WarrantRequestConfirmedTMA2004RequestInfo As WarrantRequestConfirmedTMA2004RequestInfo
    Private _WarrantRequestConfirmedTMA2004ResponseInfo As New WarrantRequestConfirmedTMA2004ResponseInfo

    ''' <summary>
    ''' The field name is spelled Acceptacen, while its type is
    ''' NoticeOfAcceptanceLetterOutTMA2004RequestInfo; it is created with New, unlike the
    ''' rejection-letter request below.
    ''' </summary>
    Private _NoticeOfAcceptacenLetterOutTMA2004RequestInfo As New NoticeOfAcceptanceLetterOutTMA2004RequestInfo
    Private _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo As New NoticeOfAcceptanceLetterOutTMA2004ResponseInfo

    ''' <summary>
    ''' Starts as Nothing and is private with no property, so it can be set only from inside the
    ''' class.
    ''' </summary>
    Private _NoticeOfRejectionletterOutTMA2004RequestInfo As NoticeOfRejectionletterOutTMA2004RequestInfo
    Private _NoticeOfRejectionletterOutTMA2004ResponseInfo As New NoticeOfRejectionletterOutTMA2004ResponseInfo

    ''' <summary>
    ''' The four pairs after this one are separate per-case variants, each with its own request and
    ''' response fields; a request in one pair never stands in for another.
    ''' </summary>
    Private _ChangeOwnerAddressTMA2004RequestInfo As ChangeOwnerAddressTMA2004RequestInfo
    Private _ChangeOwnerAddressTMA2004ResponseInfo As New ChangeOwnerAddressTMA2004ResponseInfo

    Private _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo As ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo
    Private _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo As New ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo

    Private _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo As ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo
    Private _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo As New ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo

    Private _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo As ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo
    Private _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo As New ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo

    ''' <summary>
    ''' Like the other address-change requests, this starts as Nothing, while its response is
    ''' created up front.
    ''' </summary>
    Private _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo As ChangeOwnerAddressPCNNotServedTMA2004RequestInfo
    Private _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo As New ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo

    ''' <summary>
    ''' The informal representation fields are set up in three pairs, one each for the received,
    ''' accepted and rejected cases, each with its own fields.
    ''' </summary>
    Private _MarkInformalRepresentationReceivedTMA2004RequestInfo As MarkInformalRepresentationReceivedTMA2004RequestInfo
    Private _MarkInformalRepresentationReceivedTMA2004ResponseInfo As New MarkInformalRepresentationReceivedTMA2004ResponseInfo

    Private _MarkInformalRepresentationAcceptedTMA2004RequestInfo As MarkInformalRepresentationAcceptedTMA2004RequestInfo
    Private _MarkInformalRepresentationAcceptedTMA2004ResponseInfo As New MarkInformalRepresentationAcceptedTMA2004ResponseInfo

    Private _MarkInformalRepresentationRejectedTMA2004RequestInfo As MarkInformalRepresentationRejectedTMA2004RequestInfo
    Private _MarkInformalRepresentationRejectedTMA2004ResponseInfo As New MarkInformalRepresentationRejectedTMA2004ResponseInfo

    ''' <summary>
    ''' This pair is kept apart from the plain MarkInRepresentation pair declared first, so the two
    ''' cases never share request or response objects.
    ''' </summary>
    Private _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo As MarkInRepresentationWithAcknowledgementTMA2004RequestInfo
    Private _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo As New MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo

    Private _MarkFormalRepresentationReceivedTMA2004RequestInfo As MarkFormalRepresentationReceivedTMA2004RequestInfo
    Private _MarkFormalRepresentationReceivedTMA2004ResponseInfo As New MarkFormalRepresentationReceivedTMA2004ResponseInfo

    ''' <summary>
    ''' Starts as Nothing; only its response exists when the object is constructed.
    ''' </summary>
    Private _ProcessDVLAVQ5TMA2004RequestInfo As ProcessDVLAVQ5TMA2004RequestInfo
    Private _ProcessDVLAVQ5TMA2004ResponseInfo As New ProcessDVLAVQ5TMA2004ResponseInfo

    ''' <summary>
    ''' Last pair in the class; like the others, the request starts as Nothing and the response
    ''' starts as a new instance.
    ''' </summary>
    Private _CancelLetterOutTMA2004RequestInfo As CancelLetterOutTMA2004RequestInfo
    Private _CancelLetterOutTMA2004ResponseInfo As New CancelLetterOutTMA2004ResponseInfo

    ''' <summary>
    ''' The getter returns the field as it is, which is Nothing until a caller has assigned a
    ''' request through this setter.
    ''' </summary>
    Public Property MarkInRepresentationTMA2004RequestInfo() As MarkInRepresentationTMA2004RequestInfo
        Get
            Return _MarkInRepresentationTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkInRepresentationTMA2004RequestInfo)
            _MarkInRepresentationTMA2004RequestInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the response created at construction unless the setter has replaced it, so a read
    ''' before any call still gets an object.
    ''' </summary>
    Public Property MarkInRepresentationTMA2004ResponseInfo() As MarkInRepresentationTMA2004ResponseInfo
        Get
            Return _MarkInRepresentationTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkInRepresentationTMA2004ResponseInfo)
            _MarkInRepresentationTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The property name puts Request before TMA2004, while the backing field and type put TMA2004
    ''' first; callers must use this exact name.
    ''' </summary>
    Public Property MarkStatDecAcceptedRequestTMA2004Info() As MarkStatDecAcceptedTMA2004RequestInfo
        Get
            Return _MarkStatDecAcceptedTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkStatDecAcceptedTMA2004RequestInfo)
            _MarkStatDecAcceptedTMA2004RequestInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Here the response name keeps the field's word order, so this pair's request and response
    ''' property names do not match each other.
    ''' </summary>
    Public Property MarkStatDecAcceptedTMA2004ResponseInfo() As MarkStatDecAcceptedTMA2004ResponseInfo
        Get
            Return _MarkStatDecAcceptedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkStatDecAcceptedTMA2004ResponseInfo)
            _MarkStatDecAcceptedTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Same reordered naming as the accepted request property; the value stored is
    ''' _MarkStatDecRejectedTMA2004RequestInfo.
    ''' </summary>
    Public Property MarkStatDecRejectedRequestTMA2004Info() As MarkStatDecRejectedTMA2004RequestInfo
        Get
            Return _MarkStatDecRejectedTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkStatDecRejectedTMA2004RequestInfo)
            _MarkStatDecRejectedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkStatDecRejectedTMA2004ResponseInfo() As MarkStatDecRejectedTMA2004ResponseInfo
        Get
            Return _MarkStatDecRejectedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkStatDecRejectedTMA2004ResponseInfo)
            _MarkStatDecRejectedTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns Nothing until this setter has been called, because the backing field has
    ''' no initializer.
    ''' </summary>
    Public Property MarkNoticeOfAcceptanceReadyTMA2004RequestInfo() As MarkNoticeOfAcceptanceReadyTMA2004RequestInfo
        Get
            Return _MarkNoticeOfAcceptanceReadyTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkNoticeOfAcceptanceReadyTMA2004RequestInfo)
            _MarkNoticeOfAcceptanceReadyTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo() As MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo
        Get
            Return _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo)
            _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the stored request, so whatever was there before can no longer be
    ''' reached through this property.
    ''' </summary>
    Public Property MarkStatDecOOTAcceptedTMA2004RequestInfo() As MarkStatDecOOTAcceptedTMA2004RequestInfo
        Get
            Return _MarkStatDecOOTAcceptedTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkStatDecOOTAcceptedTMA2004RequestInfo)
            _MarkStatDecOOTAcceptedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkStatDecOOTAcceptedTMA2004ResponseInfo() As MarkStatDecOOTAcceptedTMA2004ResponseInfo
        Get
            Return _MarkStatDecOOTAcceptedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkStatDecOOTAcceptedTMA2004ResponseInfo)
            _MarkStatDecOOTAcceptedTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property MarkNoticeOfRejectionReadyTMA2004RequestInfo() As MarkNoticeOfRejectionReadyTMA2004RequestInfo
        Get
            Return _MarkNoticeOfRejectionReadyTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkNoticeOfRejectionReadyTMA2004RequestInfo)
            _MarkNoticeOfRejectionReadyTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkNoticeOfRejectionReadyTMA2004ResponseInfo() As MarkNoticeOfRejectionReadyTMA2004ResponseInfo
        Get
            Return _MarkNoticeOfRejectionReadyTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkNoticeOfRejectionReadyTMA2004ResponseInfo)
            _MarkNoticeOfRejectionReadyTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' This property sits after the rejection-ready pair even though its field is declared before
    ''' it; the order of declarations has no effect on behaviour.
    ''' </summary>
    Public Property MarkStatDecOOTRejectedTMA2004RequestInfo() As MarkStatDecOOTRejectedTMA2004RequestInfo
        Get
            Return _MarkStatDecOOTRejectedTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkStatDecOOTRejectedTMA2004RequestInfo)
            _MarkStatDecOOTRejectedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkStatDecOOTRejectedTMA2004ResponseInfo() As MarkStatDecOOTRejectedTMA2004ResponseInfo
        Get
            Return _MarkStatDecOOTRejectedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkStatDecOOTRejectedTMA2004ResponseInfo)
            _MarkStatDecOOTRejectedTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by a field without New, so the caller must assign a request here before reading
    ''' through this property.
    ''' </summary>
    Public Property MarkInAppealTMA2004RequestInfo() As MarkInAppealTMA2004RequestInfo
        Get
            Return _MarkInAppealTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkInAppealTMA2004RequestInfo)
            _MarkInAppealTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkInAppealTMA2004ResponseInfo() As MarkInAppealTMA2004ResponseInfo
        Get
            Return _MarkInAppealTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkInAppealTMA2004ResponseInfo)
            _MarkInAppealTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns Nothing until a request is assigned, like the other properties in this
    ''' block.
    ''' </summary>
    Public Property MarkStatutoryDecReceivedTMA2004RequestInfo() As MarkStatutoryDecReceivedTMA2004RequestInfo
        Get
            Return _MarkStatutoryDecReceivedTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkStatutoryDecReceivedTMA2004RequestInfo)
            _MarkStatutoryDecReceivedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkStatutoryDecReceivedTMA2004ResponseInfo() As MarkStatutoryDecReceivedTMA2004ResponseInfo
        Get
            Return _MarkStatutoryDecReceivedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkStatutoryDecReceivedTMA2004ResponseInfo)
            _MarkStatutoryDecReceivedTMA2004ResponseInfo = Value
        End Set
    End Property

    Public Property MarkAppealAcceptanceReadyTMA2004RequestInfo() As MarkAppealAcceptanceReadyTMA2004RequestInfo
        Get
            Return _MarkAppealAcceptanceReadyTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkAppealAcceptanceReadyTMA2004RequestInfo)
            _MarkAppealAcceptanceReadyTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkAppealAcceptanceReadyTMA2004ResponseInfo() As MarkAppealAcceptanceReadyTMA2004ResponseInfo
        Get
            Return _MarkAppealAcceptanceReadyTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkAppealAcceptanceReadyTMA2004ResponseInfo)
            _MarkAppealAcceptanceReadyTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The request getter returns Nothing until assigned, while the response property below always
    ''' starts with a usable instance.
    ''' </summary>
    Public Property ReturnFromStatDecRejectedTMA2004RequestInfo() As ReturnFromStatDecRejectedTMA2004RequestInfo
        Get
            Return _ReturnFromStatDecRejectedTMA2004RequestInfo
        End Get
        Set(ByVal Value As ReturnFromStatDecRejectedTMA2004RequestInfo)
            _ReturnFromStatDecRejectedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property ReturnFromStatDecRejectedTMA2004ResponseInfo() As ReturnFromStatDecRejectedTMA2004ResponseInfo
        Get
            Return _ReturnFromStatDecRejectedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As ReturnFromStatDecRejectedTMA2004ResponseInfo)
            _ReturnFromStatDecRejectedTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until a request object is assigned through this setter.
    ''' </summary>
    Public Property AddHearingDateTMA2004RequestInfo() As AddHearingDateTMA2004RequestInfo
        Get
            Return _AddHearingDateTMA2004RequestInfo
        End Get
        Set(ByVal Value As AddHearingDateTMA2004RequestInfo)
            _AddHearingDateTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property AddHearingDateTMA2004ResponseInfo() As AddHearingDateTMA2004ResponseInfo
        Get
            Return _AddHearingDateTMA2004ResponseInfo
        End Get
        Set(ByVal Value As AddHearingDateTMA2004ResponseInfo)
            _AddHearingDateTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by a field without New, so reading it before any assignment gives Nothing.
    ''' </summary>
    Public Property MarkAppealRejectionReadyTMA2004RequestInfo() As MarkAppealRejectionReadyTMA2004RequestInfo
        Get
            Return _MarkAppealRejectionReadyTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkAppealRejectionReadyTMA2004RequestInfo)
            _MarkAppealRejectionReadyTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkAppealRejectionReadyTMA2004ResponseInfo() As MarkAppealRejectionReadyTMA2004ResponseInfo
        Get
            Return _MarkAppealRejectionReadyTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkAppealRejectionReadyTMA2004ResponseInfo)
            _MarkAppealRejectionReadyTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The response property of this pair is declared before the request property; callers do not
    ''' depend on that order.
    ''' </summary>
    Public Property MarkAppealWithdrawnTMA2004ResponseInfo() As MarkAppealWithdrawnTMA2004ResponseInfo
        Get
            Return _MarkAppealWithdrawnTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkAppealWithdrawnTMA2004ResponseInfo)
            _MarkAppealWithdrawnTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Because the backing field is created with New, this getter returns an instance even if the
    ''' setter is never called.
    ''' </summary>
    Public Property MarkAppealWithdrawnTMA2004RequestInfo() As MarkAppealWithdrawnTMA2004RequestInfo
        Get
            Return _MarkAppealWithdrawnTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkAppealWithdrawnTMA2004RequestInfo)
            _MarkAppealWithdrawnTMA2004RequestInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until assigned, since the backing field has no initializer.
    ''' </summary>
    Public Property MarkBailiffInstructionReadyTMA2004RequestInfo() As MarkBailiffInstructionReadyTMA2004RequestInfo
        Get
            Return _MarkBailiffInstructionReadyTMA2004RequestInfo
        End Get
        Set(ByVal Value As MarkBailiffInstructionReadyTMA2004RequestInfo)
            _MarkBailiffInstructionReadyTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property MarkBailiffInstructionReadyTMA2004ResponseInfo() As MarkBailiffInstructionReadyTMA2004ResponseInfo
        Get
            Return _MarkBailiffInstructionReadyTMA2004ResponseInfo
        End Get
        Set(ByVal Value As MarkBailiffInstructionReadyTMA2004ResponseInfo)
            _MarkBailiffInstructionReadyTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading this before the setter has run gives Nothing, so callers should assign a request
    ''' first.
    ''' </summary>
    Public Property ResubmitToLicensingAuthorityTMA2004RequestInfo() As ResubmitToLicensingAuthorityTMA2004RequestInfo
        Get
            Return _ResubmitToLicensingAuthorityTMA2004RequestInfo
        End Get
        Set(ByVal Value As ResubmitToLicensingAuthorityTMA2004RequestInfo)
            _ResubmitToLicensingAuthorityTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property ResubmitToLicensingAuthorityTMA2004ResponseInfo() As ResubmitToLicensingAuthorityTMA2004ResponseInfo
        Get
            Return _ResubmitToLicensingAuthorityTMA2004ResponseInfo
        End Get
        Set(ByVal Value As ResubmitToLicensingAuthorityTMA2004ResponseInfo)
            _ResubmitToLicensingAuthorityTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is created with New, so this getter always has an instance to return
    ''' unless the setter stores Nothing.
    ''' </summary>
    Public Property ReturnToNTOTMA2004RequestInfo() As ReturnToNTOTMA2004RequestInfo
        Get
            Return _ReturnToNTOTMA2004RequestInfo
        End Get
        Set(ByVal Value As ReturnToNTOTMA2004RequestInfo)
            _ReturnToNTOTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property ReturnToNTOTMA2004ResponseInfo() As ReturnToNTOTMA2004ResponseInfo
        Get
            Return _ReturnToNTOTMA2004ResponseInfo
        End Get
        Set(ByVal Value As ReturnToNTOTMA2004ResponseInfo)
            _ReturnToNTOTMA2004ResponseInfo = Value
        End Set
    End Property


    ''' <summary>
    ''' The ReIssuePCN request exists from construction, so callers can fill it through this getter
    ''' without assigning a new one.
    ''' </summary>
    Public Property ReIssuePCNTMA2004RequestInfo() As ReIssuePCNTMA2004RequestInfo
        Get
            Return _ReIssuePCNTMA2004RequestInfo
        End Get
        Set(ByVal Value As ReIssuePCNTMA2004RequestInfo)
            _ReIssuePCNTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property ReIssuePCNTMA2004ResponseInfo() As ReIssuePCNTMA2004ResponseInfo
        Get
            Return _ReIssuePCNTMA2004ResponseInfo
        End Get
        Set(ByVal Value As ReIssuePCNTMA2004ResponseInfo)
            _ReIssuePCNTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the instance created at construction until this setter replaces it.
    ''' </summary>
    Public Property AppealNotContestedTMA2004RequestInfo() As AppealNotContestedTMA2004RequestInfo
        Get
            Return _AppealNotContestedTMA2004RequestInfo
        End Get
        Set(ByVal Value As AppealNotContestedTMA2004RequestInfo)
            _AppealNotContestedTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property AppealNotContestedTMA2004ResponseInfo() As AppealNotContestedTMA2004ResponseInfo
        Get
            Return _AppealNotContestedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As AppealNotContestedTMA2004ResponseInfo)
            _AppealNotContestedTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by a field created with New, so the first read returns an instance, not Nothing.
    ''' </summary>
    Public Property AppealPostponementRequestTMA2004RequestInfo() As AppealPostponementRequestTMA2004RequestInfo
        Get
            Return _AppealPostponementRequestTMA2004RequestInfo
        End Get
        Set(ByVal Value As AppealPostponementRequestTMA2004RequestInfo)
            _AppealPostponementRequestTMA2004RequestInfo = Value
        End Set
    End Property

    Public Property AppealPostponementRequestTMA2004ResponseInfo() As AppealPostponementRequestTMA2004ResponseInfo
        Get
            Return _AppealPostponementRequestTMA2004ResponseInfo
        End Get
        Set(ByVal Value As AppealPostponementRequestTMA2004ResponseInfo)
            _AppealPostponementRequestTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes _AppealContestedTMA2004ReqeustInfo; the field and the property are spelled
    ''' differently, so search for both names when tracing use.
    ''' </summary>
    Public Property AppealContestedTMA2004RequestInfo() As AppealContestedTMA2004RequestInfo
        Get
            Return _AppealContestedTMA2004ReqeustInfo
        End Get
        Set(ByVal Value As AppealContestedTMA2004RequestInfo)
            _AppealContestedTMA2004ReqeustInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the response created with New unless a caller has replaced it through this setter.
    ''' </summary>
    Public Property AppealContestedTMA2004ResponseInfo() As AppealContestedTMA2004ResponseInfo
        Get
            Return _AppealContestedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As AppealContestedTMA2004ResponseInfo)
            _AppealContestedTMA2004ResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes only the response side of the debt registration pair; the request field has no
    ''' accessor and is Nothing when the object is built.
    ''' </summary>
    Public Property DebtRegistrationConfirmedTMA2004ResponseInfo() As DebtRegistrationConfirmedTMA2004ResponseInfo
        Get
            Return _DebtRegistrationConfirmedTMA2004ResponseInfo
        End Get
        Set(ByVal Value As DebtRegistrationConfirmedTMA2004ResponseInfo)
            _DebtRegistrationConfirmedTMA2004ResponseInfo = Value
        End Set
    End Property

End Class
End Namespace
