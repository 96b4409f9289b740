Imports torriZa.BO
Imports System.Data.SqlClient
Imports EntityLayer
Imports Microsoft.VisualBasic
Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

#Region " Fields "
    ''' <summary>
    ''' Fields come in request and response pairs, one pair per ticket operation. A value left by
    ''' one operation stays until it is overwritten, so an instance reused across calls carries the
    ''' earlier request and response forward.
    ''' </summary>
    Private _changePVTRemovalStageRequest As ChangePVTRemovalStageRequestInfo
    ''' <summary>
    ''' This response pairs with the request field above it. The constructor creates both objects in
    ''' its last two lines, so this pair is filled even though the other request fields near it are
    ''' left alone.
    ''' </summary>
    Private _changePVTRemovalStageResponse As ChangePVTRemovalStageResponseInfo
    Private _addRequestInfo As addTicketRequestInfo
    Private _addResponseInfo As addTicketResponseInfo
    ''' <summary>
    ''' Like most request fields, the cancel request is not created by the constructor. Its response
    ''' partner on the next line is given an empty object there.
    ''' </summary>
    Private _cancelRequestInfo As cancelTicketRequestInfo
    Private _cancelResponseInfo As cancelTicketResponseInfo
    Private _cancelAndSendLetterRequestInfo As cancelAndSendLetterRequestInfo
    ''' <summary>
    ''' This field name spells sendLetter with a lowercase s and ends in Responce. The constructor
    ''' writes this field directly, not through the cancelAndSendLetterResponseInfo property, so
    ''' nothing a setter might do runs for it during construction.
    ''' </summary>
    Private _cancelAndsendLetterResponceInfo As cancelAndSendLetterResponseInfo
    Private _editRequestInfo As editTicketRequestInfo
    Private _editResponseInfo As editTicketResponseInfo
    Private _allowAdditionalDaysRequestInfo As allowAdditionalDaysRequestInfo
    Private _allowAdditionalDaysResponseInfo As allowAdditionalDaysResponseInfo
    Private _RestartStateRequestInfo As RestartStateRequestInfo
    Private _RestartStateResponseInfo As RestartStateResponseInfo
    Private _letterOutRequestInfo As letterOutRequestInfo
    Private _letterOutResponseInfo As letterOutResponseInfo
    Private _letterInRequestInfo As letterInRequestInfo
    Private _letterInResponseInfo As letterInResponseInfo
    ''' <summary>
    ''' The request half of this pair is not created by the constructor. The response half is
    ''' created among the first block of direct field assignments.
    ''' </summary>
    Private _stateMachineRequestInfo As stateMachineEngineRequestInfo
    Private _stateMachineResponseInfo As stateMachineEngineResponseInfo
    Private _saveHistoryDetailsRequestInfo As saveHistoryDetailsRequestInfo
    Private _saveHistoryDetailsResponseInfo As saveHistoryDetailsResponseInfo
    Private _PutTicketOnHoldRequestInfo As PutTicketOnHoldRequestInfo
    Private _PutTicketOnHoldResponseInfo As PutTicketOnHoldResponseInfo
    Private _RemoveHoldFromTicketRequestInfo As RemoveHoldFromTicketRequestInfo
    Private _RemoveHoldFromTicketResponseInfo As RemoveHoldFromTicketResponseInfo
    Private _AddPhotoRequestInfo As addPhotoRequestInfo
    Private _AddPhotoResponseInfo As addPhotoResponseInfo
    Private _AddAudioRequestInfo As addAudioRequestInfo
    Private _AddAudioResponseInfo As addAudioResponseInfo
    Private _MarkInRepresentationRequestInfo As MarkInRepresentationRequestInfo
    Private _MarkInRepresentationResponseInfo As MarkInRepresentationResponseInfo
    Private _AddDocumentRequestInfo As addDocumentRequestInfo
    Private _AddDocumentResponseInfo As addDocumentResponseInfo
    Private _AddVideoRequestInfo As addVideoRequestInfo
    Private _AddVideoResponseInfo As addVideoResponseInfo
    ''' <summary>
    ''' The constructor creates only the response half of the payPCN pair. The same holds for the
    ''' unPayPCN pair further down, so a caller reading either request gets whatever it last
    ''' assigned.
    ''' </summary>
    Private _payPCNRequestInfo As payPCNRequestInfo
    Private _payPCNResponseInfo As payPCNResponseInfo
    Private _ResubmitToLicensingAuthorityRequestInfo As ResubmitToLicensingAuthorityRequestInfo
    Private _ResubmitToLicensingAuthorityResponseInfo As ResubmitToLicensingAuthorityResponseInfo
    Private _unPayPCNRequestInfo As unPayPCNRequestInfo
    Private _unPayPCNResponseInfo As unPayPCNResponseInfo
    Private _MarkInAppealRequestInfo As MarkInAppealRequestInfo
    Private _MarkInAppealResponseInfo As MarkInAppealResponseInfo
    Private _WarrantIssuedBailiffInstrRequestInfo As WarrantIssuedBailiffInstrRequestInfo
    Private _WarrantIssuedBailiffInstrResponseInfo As WarrantIssuedBailiffInstrResponseInfo
    Private _AddWitnessRequestInfo As AddWitnessRequestInfo
    Private _AddWitnessResponseInfo As AddWitnessResponseInfo
    Private _RemoveWitnessRequestInfo As RemoveWitnessRequestInfo
    Private _RemoveWitnessResponseInfo As RemoveWitnessResponseInfo
    Private _MarkNoticeOfAcceptanceReadyRequestInfo As MarkNoticeOfAcceptanceReadyRequestInfo
    Private _MarkNoticeOfAcceptanceReadyResponseInfo As MarkNoticeOfAcceptanceReadyResponseInfo
    Private _MarkNoticeOfRejectionReadyRequestInfo As MarkNoticeOfRejectionReadyRequestInfo
    Private _MarkNoticeOfRejectionReadyResponseInfo As MarkNoticeOfRejectionReadyResponseInfo
    Private _MarkAppealAcceptanceReadyRequestInfo As MarkAppealAcceptanceReadyRequestInfo
    Private _MarkAppealAcceptanceReadyResponseInfo As MarkAppealAcceptanceReadyResponseInfo
    Private _MarkAppealRejectionReadyRequestInfo As MarkAppealRejectionReadyRequestInfo
    Private _MarkAppealRejectionReadyResponseInfo As MarkAppealRejectionReadyResponseInfo
    Private _ReIssuePCNRequestInfo As ReIssuePCNRequestInfo
    Private _ReIssuePCNResponseInfo As ReIssuePCNResponseInfo
    Private _ReturnFromWriteOffRequestInfo As ReturnFromWriteOffRequestInfo
    Private _ReturnFromWriteOffResponseInfo As ReturnFromWriteOffResponseInfo
    Private _MarkStatutoryDecReceivedRequestInfo As MarkStatutoryDecReceivedRequestInfo
    Private _MarkStatutoryDecReceivedResponseInfo As MarkStatutoryDecReceivedResponseInfo
    Private _GenericReportRequestInfo As GenericReportRequestInfo
    Private _GenericReportResponseInfo As GenericReportResponseInfo
    Private _AddNotesRequestInfo As AddNotesRequestInfo
    Private _AddNotesResponseInfo As AddNotesResponseInfo
    Private _SuspendedPaymentRequestInfo As SuspendedPaymentRequestInfo
    Private _SuspendedPaymentResponseInfo As SuspendedPaymentResponseInfo
    Private _RefundPaymentRequestInfo As RefundPaymentRequestInfo
    Private _RefundPaymentResponseInfo As RefundPaymentResponseInfo
    Private _ReturnFromStatDecRejectedRequestInfo As ReturnFromStatDecRejectedRequestInfo
    Private _ReturnFromStatDecRejectedResponseInfo As ReturnFromStatDecRejectedResponseInfo
    Private _ReturnToNTORequestInfo As ReturnToNTORequestInfo
    Private _ReturnToNTOResponseInfo As ReturnToNTOResponseInfo
    Private _AddHearingDateRequestInfo As AddHearingDateRequestInfo
    Private _AddHearingDateResponseInfo As AddHearingDateResponseInfo
    Private _MarkAppealWithdrawnRequestInfo As MarkAppealWithdrawnRequestInfo
    Private _MarkAppealWithdrawnResponseInfo As MarkAppealWithdrawnResponseInfo
    Private _MarkStatDecAcceptedRequestInfo As MarkStatDecAcceptedRequestInfo
    Private _MarkStatDecAcceptedResponseInfo As MarkStatDecAcceptedResponseInfo
    Private _MarkStatDecRejectedRequestInfo As MarkStatDecRejectedRequestInfo
    Private _MarkStatDecRejectedResponseInfo As MarkStatDecRejectedResponseInfo
    Private _MarkStatDecOOTAcceptedRequestInfo As MarkStatDecOOTAcceptedRequestInfo
    Private _MarkStatDecOOTAcceptedResponseInfo As MarkStatDecOOTAcceptedResponseInfo
    Private _MarkStatDecOOTRejectedRequestInfo As MarkStatDecOOTRejectedRequestInfo
    Private _MarkStatDecOOTRejectedResponseInfo As MarkStatDecOOTRejectedResponseInfo
    Private _VehicleMarkedForRemovalRequestInfo As VehicleMarkedForRemovalRequestInfo
    Private _VehicleMarkedForRemovalResponseInfo As VehicleMarkedForRemovalResponseInfo
    ''' <summary>
    ''' The constructor never assigns this request. The matching response is not assigned by field
    ''' name either: it is set through the VehicleReceivedResponseInfo property in the constructor's
    ''' property block.
    ''' </summary>
    Private _VehicleReceivedRequestInfo As VehicleReceivedRequestInfo
    ''' <summary>
    ''' The lowercase r in the name has no effect. Visual Basic identifiers are case-insensitive, so
    ''' any casing of this name reaches the same field.
    ''' </summary>
    Private _VehiclereceivedResponseInfo As VehicleReceivedResponseInfo
    ''' <summary>
    ''' As with VehicleReceived, only the response of this pair is created in the constructor, and
    ''' it is created through its property rather than through this field.
    ''' </summary>
    Private _VehicleRemovedRequestInfo As VehicleRemovedRequestInfo
    Private _VehicleRemovedResponseInfo As VehicleRemovedResponseInfo
    ''' <summary>
    ''' The field names start with an uppercase V, while both type names start with a lowercase v.
    ''' Because identifiers ignore case, the two spellings name the same types.
    ''' </summary>
    Private _VehicleRemovalCancellationRequestInfo As vehicleRemovalCancellationRequestInfo
    Private _VehicleRemovalCancellationResponseInfo As vehicleRemovalCancellationResponseInfo
    Private _DebtRegistrationConfirmedRequestInfo As DebtRegistrationConfirmedRequestInfo
    Private _DebtRegistrationConfirmedResponseInfo As DebtRegistrationConfirmedResponseInfo
    Private _WarrantRequestConfirmedRequestInfo As WarrantRequestConfirmedRequestInfo
    Private _WarrantRequestConfirmedResponseInfo As WarrantRequestConfirmedResponseInfo
    Private _ChangeOwnerAddressRequestInfo As ChangeOwnerAddressRequestInfo
    Private _ChangeOwnerAddressResponseInfo As ChangeOwnerAddressResponseInfo
    Private _ChangeDriverOrCorrespondenceAddressRequestInfo As ChangeDriverOrCorrespondenceAddressRequestInfo
    Private _ChangeDriverOrCorrespondenceAddressResponseInfo As ChangeDriverOrCorrespondenceAddressResponseInfo
    Private _AppealNotContestedRequestInfo As AppealNotContestedRequestInfo
    Private _AppealNotContestedResponseInfo As AppealNotContestedResponseInfo

    ''' <summary>
    ''' The field name is spelled Reqeust, and code inside this class must use that spelling to
    ''' reach it directly.
    ''' </summary>
    Private _WriteOffReqeustInfo As WriteOffRequestInfo
    ''' <summary>
    ''' The constructor creates this response directly through its field. It does not touch the
    ''' request field above, whose name is spelled Reqeust.
    ''' </summary>
    Private _WriteOffResponseInfo As WriteOffResponseInfo

    ''' <summary>
    ''' The word Request appears twice in these names. The first is part of the operation name
    ''' AppealPostponementRequest, and the second marks the request half. The constructor creates
    ''' both halves through properties.
    ''' </summary>
    Private _AppealPostponementRequestRequestInfo As AppealPostponementRequestRequestInfo
    Private _AppealPostponementRequestResponseInfo As AppealPostponementRequestResponseInfo

    ''' <summary>
    ''' The field is spelled Reqeust here as well, while the type it holds is spelled
    ''' AppealContestedRequestInfo.
    ''' </summary>
    Private _AppealContestedReqeustInfo As AppealContestedRequestInfo
    ''' <summary>
    ''' The constructor creates this response through the AppealContestedResponseInfo property. The
    ''' misspelled request field above is never named in the constructor; the constructor assigns
    ''' the AppealContestedRequestInfo property instead.
    ''' </summary>
    Private _AppealContestedResponseInfo As AppealContestedResponseInfo

    ''' <summary>
    ''' The letterOut part is lowercase in both the field names and the type names. The constructor
    ''' creates only the response of this rejection letter pair.
    ''' </summary>
    Private _NoticeOfRejectionletterOutRequestInfo As NoticeOfRejectionletterOutRequestInfo
    Private _NoticeOfRejectionletterOutResponseInfo As NoticeOfRejectionletterOutResponseInfo
    ''' <summary>
    ''' Unlike the rejection letter pair just above, both halves of this acceptance letter pair are
    ''' created in the constructor.
    ''' </summary>
    Private _NoticeOfAcceptanceLetterOutRequestInfo As NoticeOfAcceptanceLetterOutRequestInfo
    Private _NoticeOfAcceptanceLetterOutResponseInfo As NoticeOfAcceptanceLetterOutResponseInfo
    ''' <summary>
    ''' These fields spell rejection with a lowercase r, while their types use an uppercase R. The
    ''' constructor creates only the response.
    ''' </summary>
    Private _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo As NoticeOfRejectionLetterOutInformalRepresentationRequestInfo
    Private _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo As NoticeOfRejectionLetterOutInformalRepresentationResponseInfo
    ''' <summary>
    ''' The informal acceptance pair follows the common pattern: the constructor creates the
    ''' response and does not create the request.
    ''' </summary>
    Private _NoticeOfAcceptanceLetterOutInformalRequestInfo As NoticeOfAcceptanceLetterOutInformalRequestInfo
    Private _NoticeOfAcceptanceLetterOutInformalResponseInfo As NoticeOfAcceptanceLetterOutInformalResponseInfo
    Private _FinishStateRequestInfo As FinishStateRequestInfo
    Private _FinishStateResponseInfo As FinishStateResponseInfo
    ''' <summary>
    ''' The constructor does not create the WordLetterOut request, so the WordLetterOutRequestInfo
    ''' property returns whatever a caller last assigned. The response is created directly.
    ''' </summary>
    Private _WordLetterOutRequestInfo As WordLetterOutRequestInfo
    Private _WordLetterOutResponseInfo As WordLetterOutResponseInfo
    ''' <summary>
    ''' Both halves of the StatementOfTruthLetterOut pair are created in the constructor, one of the
    ''' few cases where a request starts filled.
    ''' </summary>
    Private _StatementOfTruthLetterOutRequestInfo As StatementOfTruthLetterOutRequestInfo
    Private _StatementOfTruthLetterOutResponseInfo As StatementOfTruthLetterOutResponseInfo
    Private _AdjustBalanceRequestInfo As AdjustBalanceRequestInfo
    Private _AdjustBalanceResponseInfo As AdjustBalanceResponseInfo
    ''' <summary>
    ''' The lowercase p in the name has no effect, because identifiers are matched without regard to
    ''' case. The response field just below uses the other casing and is still a separate field
    ''' because its name ends in Response.
    ''' </summary>
    Private _RemovephotoRequestInfo As RemovePhotoRequestInfo
    Private _RemovePhotoResponseInfo As RemovePhotoResponseInfo
    ''' <summary>
    ''' The ConfigurableMark, EvidencePack and ConfigurableAssign pairs below each get only their
    ''' response object in the constructor.
    ''' </summary>
    Private _ConfigurableMarkRequestInfo As ConfigurableMarkRequestInfo
    Private _ConfigurableMarkResponseInfo As ConfigurableMarkResponseInfo
    Private _EvidencePackRequestInfo As EvidencePackRequestInfo
    Private _EvidencePackResponseInfo As EvidencePackResponseInfo
    Private _ConfigurableAssignRequestInfo As ConfigurableAssignRequestInfo
    Private _ConfigurableAssignResponseInfo As ConfigurableAssignResponseInfo
    ''' <summary>
    ''' The constructor creates only the response of SetPCNToAlternateStage, and it does so through
    ''' the field.
    ''' </summary>
    Private _SetPCNToAlternateStageRequestInfo As SetPCNToAlternateStageRequestInfo
    Private _SetPCNToAlternateStageResponseInfo As SetPCNToAlternateStageResponseInfo
    ''' <summary>
    ''' The response of this pair is created near the end of the constructor, well after its place
    ''' in this declaration list. The request is not created.
    ''' </summary>
    Private _AddFixedAdjustChargeTicketRequestInfo As AddFixedAdjustChargeTicketRequestInfo
    Private _AddFixedAdjustChargeTicketResponseInfo As AddFixedAdjustChargeTicketResponseInfo
    ''' <summary>
    ''' From here to _nvrefundPassword the fields hold payment gateway settings rather than
    ''' per-operation data. The constructor sets none of them, so the integers start at 0 and the
    ''' strings at Nothing until assigned.
    ''' </summary>
    Private _intProcessorID As Integer
    Private _nvPaymentServerUrl As String
    Private _nvPayUrl As String
    Private _nvMerchantID As String
    Private _nvAccountLogon As String
    Private _nvSharedSecret As String
    Private _nvLocationName As String
    Private _nvCustomerName As String
    Private _nvCurrencyCode As String
    ''' <summary>
    ''' This integer starts at 0, as noted for this block. Nothing in this class assigns it a value
    ''' or gives it a unit.
    ''' </summary>
    Private _intVerificationTimeout As Integer
    Private _intSmallestUnit As Integer
    Private _intOrganisationID As Integer
    ''' <summary>
    ''' Three password strings follow, one for each kind named in the field names. The constructor
    ''' sets none of them, so each stays Nothing until assigned.
    ''' </summary>
    Private _nvrebatePassword As String
    Private _nvnormalPassword As String
    Private _nvrefundPassword As String
    ''' <summary>
    ''' The per-operation request and response pairs resume here after the payment settings block.
    ''' This pair gets only its response in the constructor.
    ''' </summary>
    Private _AddContactRequestInfo As AddContactRequestInfo
    Private _AddContactResponseInfo As AddContactResponseInfo
    ''' <summary>
    ''' The AutomatedPrinterConfiguration and PrintJobMonitor pairs follow the usual pattern: the
    ''' response is created directly through its field, and the request is left unassigned.
    ''' </summary>
    Private _AutomatedPrinterConfigurationRequestInfo As AutomatedPrinterConfigurationRequestInfo
    Private _AutomatedPrinterConfigurationResponseInfo As AutomatedPrinterConfigurationResponseInfo
    Private _PrintJobMonitorRequestInfo As PrintJobMonitorRequestInfo
    Private _PrintJobMonitorResponseInfo As PrintJobMonitorResponseInfo
    ''' <summary>
    ''' In this part of the list, DisposeOfVehicle is the pair whose response the constructor sets
    ''' through the DisposeOfVehicleResponseInfo property rather than through this field.
    ''' </summary>
    Private _DisposeOfVehicleRequestInfo As DisposeOfVehicleRequestInfo
    Private _DisposeOfVehicleResponseInfo As DisposeOfVehicleResponseInfo
    Private _VehicleMovedToAnotherLocationRequestInfo As VehicleMovedToAnotherLocationRequestInfo
    Private _VehicleMovedToAnotherLocationResponseInfo As VehicleMovedToAnotherLocationResponseInfo
    ''' <summary>
    ''' The field names here drop the Action part of the type names configurableActionRequestInfo
    ''' and configurableActionResponseInfo. The constructor creates only the response.
    ''' </summary>
    Private _configurableRequestInfo As configurableActionRequestInfo
    Private _configurableResponseInfo As configurableActionResponseInfo
    ''' <summary>
    ''' Neither half of this pair is created in the constructor, unlike every other response, so
    ''' both read as Nothing until assigned. Their types also drop the Info suffix that the other
    ''' pairs use.
    ''' </summary>
    Private _validateTicketRequestInfo As ValidateTicketRequest
    Private _validateTicketResponseInfo As ValidateTicketResponse
    ''' <summary>
    ''' The constructor creates only the ConfigurableClampRem response, directly through its field.
    ''' </summary>
    Private _configurableClampRemRequestInfo As ConfigurableClampRemRequestInfo
    Private _configurableClampRemResponseInfo As ConfigurableClampRemResponseInfo
    ''' <summary>
    ''' For both pound pairs, this one and the one below, the constructor creates the response and
    ''' leaves the request unassigned.
    ''' </summary>
    Private _vehicleAcceptedAtPoundRequestInfo As VehicleAcceptedAtPoundRequestInfo
    Private _vehicleAcceptedAtPoundResponseInfo As VehicleAcceptedAtPoundResponseInfo
    Private _vehicleReleasedFromPoundRequestInfo As VehicleReleasedFromPoundRequestInfo
    Private _vehicleReleasedFromPoundResponseInfo As VehicleReleasedFromPoundResponseInfo
    ''' <summary>
    ''' This pair is declared response first, the reverse of the other pairs. Declaration order has
    ''' no effect, and the constructor creates both objects.
    ''' </summary>
    Private _AddProofOfOwnershipResponseInfo As AddProofOfOwnershipResponseInfo
    Private _AddProofOfOwnershipRequestInfo As AddProofOfOwnershipRequestInfo
    ''' <summary>
    ''' The constructor creates both halves of this pair, directly through the fields.
    ''' </summary>
    Private _removalForceLogOutRequestInfo As RemovalForceLogOutRequestInfo
    Private _removalForceLogOutResponseInfo As RemovalForceLogOutResponseInfo
    ''' <summary>
    ''' This is False on each new instance, and the constructor does not change it.
    ''' </summary>
    Private disposedValue As Boolean = False

#End Region

#Region " Constructor "
    ''' <summary>
    ''' Every response field except the ValidateTicket one is given a new object here, some through
    ''' their properties. Only a few request fields are created here; every other request stays
    ''' Nothing until a caller assigns it, so reading one of those properties on a fresh instance
    ''' gives Nothing.
    ''' </summary>
    Public Sub New()
        ' The first block writes response fields one per line, each with a parameterless New. Once
        ' it runs, reading these responses on a fresh instance gives an object rather than
        ' Nothing, with no extra check needed.
        _addResponseInfo = New addTicketResponseInfo()
        _cancelResponseInfo = New cancelTicketResponseInfo()
        _editResponseInfo = New editTicketResponseInfo()
        _allowAdditionalDaysResponseInfo = New allowAdditionalDaysResponseInfo()
        _RestartStateResponseInfo = New RestartStateResponseInfo()
        _letterOutResponseInfo = New letterOutResponseInfo()
        _letterInResponseInfo = New letterInResponseInfo()
        _stateMachineResponseInfo = New stateMachineEngineResponseInfo()
        _saveHistoryDetailsResponseInfo = New saveHistoryDetailsResponseInfo()
        _PutTicketOnHoldResponseInfo = New PutTicketOnHoldResponseInfo()
        _RemoveHoldFromTicketResponseInfo = New RemoveHoldFromTicketResponseInfo()
        _AddPhotoResponseInfo = New addPhotoResponseInfo()
        _AddAudioResponseInfo = New addAudioResponseInfo()
        _MarkInRepresentationResponseInfo = New MarkInRepresentationResponseInfo()
        _AddDocumentResponseInfo = New addDocumentResponseInfo()
        _ResubmitToLicensingAuthorityResponseInfo = New ResubmitToLicensingAuthorityResponseInfo()
        _AddVideoResponseInfo = New addVideoResponseInfo()
        _payPCNResponseInfo = New payPCNResponseInfo()
        _unPayPCNResponseInfo = New unPayPCNResponseInfo()
        _MarkInAppealResponseInfo = New MarkInAppealResponseInfo()
        _WarrantIssuedBailiffInstrResponseInfo = New WarrantIssuedBailiffInstrResponseInfo()
        _AddWitnessResponseInfo = New AddWitnessResponseInfo()
        _RemoveWitnessResponseInfo = New RemoveWitnessResponseInfo()
        _MarkNoticeOfAcceptanceReadyResponseInfo = New MarkNoticeOfAcceptanceReadyResponseInfo()
        _MarkNoticeOfRejectionReadyResponseInfo = New MarkNoticeOfRejectionReadyResponseInfo()
        _MarkAppealAcceptanceReadyResponseInfo = New MarkAppealAcceptanceReadyResponseInfo()
        _MarkAppealRejectionReadyResponseInfo = New MarkAppealRejectionReadyResponseInfo()
        _ReIssuePCNResponseInfo = New ReIssuePCNResponseInfo()
        ' The WriteOff response is created here. The constructor leaves its request, held in the
        ' field spelled _WriteOffReqeustInfo, untouched.
        _WriteOffResponseInfo = New WriteOffResponseInfo()
        _ReturnFromWriteOffResponseInfo = New ReturnFromWriteOffResponseInfo()
        _MarkStatutoryDecReceivedResponseInfo = New MarkStatutoryDecReceivedResponseInfo()
        ' The GenericReport response is created here like the others. The GenericReport request is
        ' not.
        _GenericReportResponseInfo = New GenericReportResponseInfo()
        _AddNotesResponseInfo = New AddNotesResponseInfo()
        _SuspendedPaymentResponseInfo = New SuspendedPaymentResponseInfo()
        _ReturnFromStatDecRejectedResponseInfo = New ReturnFromStatDecRejectedResponseInfo()
        _RefundPaymentResponseInfo = New RefundPaymentResponseInfo()
        _ReturnToNTOResponseInfo = New ReturnToNTOResponseInfo()
        _AddHearingDateResponseInfo = New AddHearingDateResponseInfo()
        _MarkAppealWithdrawnResponseInfo = New MarkAppealWithdrawnResponseInfo()
        _MarkStatDecAcceptedResponseInfo = New MarkStatDecAcceptedResponseInfo()
        _MarkStatDecRejectedResponseInfo = New MarkStatDecRejectedResponseInfo()
        _MarkStatDecOOTAcceptedResponseInfo = New MarkStatDecOOTAcceptedResponseInfo()
        ' This is the last line of the first direct-field block. The lines that follow switch to
        ' assigning properties through Me.
        _MarkStatDecOOTRejectedResponseInfo = New MarkStatDecOOTRejectedResponseInfo()
        ' These lines assign through properties rather than fields, so whatever the setters of
        ' those properties do runs during construction. The lines that use fields bypass any
        ' setter.
        Me.VehicleRemovedResponseInfo = New VehicleRemovedResponseInfo()
        Me.VehicleReceivedResponseInfo = New VehicleReceivedResponseInfo()
        Me.VehicleMarkedForRemovalResponseInfo = New VehicleMarkedForRemovalResponseInfo()
        ' Without Me., the left side still binds to the property of this name. The type on the
        ' right differs only in case, and Visual Basic treats the two spellings as the same
        ' identifier.
        VehicleRemovalCancellationResponseInfo = New vehicleRemovalCancellationResponseInfo()
        ' The debt registration and warrant confirmation responses are also created through their
        ' properties, so each setter runs here.
        Me.DebtRegistrationConfirmedResponseInfo = New DebtRegistrationConfirmedResponseInfo()
        Me.WarrantRequestConfirmedResponseInfo = New WarrantRequestConfirmedResponseInfo()
        Me.ChangeOwnerAddressResponseInfo = New ChangeOwnerAddressResponseInfo()
        Me.ChangeDriverOrCorrespondenceAddressResponseInfo = New ChangeDriverOrCorrespondenceAddressResponseInfo()
        ' These request objects are created up front, unlike most requests, so their properties
        ' are non-Nothing from construction. The same holds for the NoticeOfAcceptanceLetterOut,
        ' StatementOfTruthLetterOut, VehicleMarkedForRemoval, AddProofOfOwnership,
        ' removalForceLogOut and changePVTRemovalStage requests below.
        Me.AppealNotContestedRequestInfo = New AppealNotContestedRequestInfo()
        Me.AppealNotContestedResponseInfo = New AppealNotContestedResponseInfo()
        Me.AppealPostponementRequestRequestInfo = New AppealPostponementRequestRequestInfo()
        Me.AppealPostponementRequestResponseInfo = New AppealPostponementRequestResponseInfo()
        ' The constructor assigns this request only through the AppealContestedRequestInfo
        ' property. It never names the misspelled _AppealContestedReqeustInfo field itself.
        Me.AppealContestedRequestInfo = New AppealContestedRequestInfo()
        Me.AppealContestedResponseInfo = New AppealContestedResponseInfo()
        ' The constructor creates only the response of the rejection letter pair. The acceptance
        ' letter pair on the next two lines gets both its request and its response.
        _NoticeOfRejectionletterOutResponseInfo = New NoticeOfRejectionletterOutResponseInfo()
        _NoticeOfAcceptanceLetterOutRequestInfo = New NoticeOfAcceptanceLetterOutRequestInfo()
        _NoticeOfAcceptanceLetterOutResponseInfo = New NoticeOfAcceptanceLetterOutResponseInfo()
        ' The field name uses a lowercase r and the type an uppercase R. Only the response of this
        ' informal rejection pair is created here.
        _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo = New NoticeOfRejectionLetterOutInformalRepresentationResponseInfo()
        _NoticeOfAcceptanceLetterOutInformalResponseInfo = New NoticeOfAcceptanceLetterOutInformalResponseInfo()
        _FinishStateResponseInfo = New FinishStateResponseInfo()
        ' This line writes the oddly spelled response field directly. The
        ' cancelAndSendLetterResponseInfo property reads this same field, so a fresh instance
        ' returns this object through it.
        _cancelAndsendLetterResponceInfo = New cancelAndSendLetterResponseInfo()
        _WordLetterOutResponseInfo = New WordLetterOutResponseInfo()
        ' StatementOfTruthLetterOut is one of the few pairs whose request is created up front.
        ' Both halves are written directly through their fields.
        _StatementOfTruthLetterOutRequestInfo = New StatementOfTruthLetterOutRequestInfo()
        _StatementOfTruthLetterOutResponseInfo = New StatementOfTruthLetterOutResponseInfo()
        ' The AdjustBalance and RemovePhoto responses are created here. Their requests, including
        ' the field spelled _RemovephotoRequestInfo, are not.
        _AdjustBalanceResponseInfo = New AdjustBalanceResponseInfo()
        _RemovePhotoResponseInfo = New RemovePhotoResponseInfo()
        _ConfigurableMarkResponseInfo = New ConfigurableMarkResponseInfo()
        _EvidencePackResponseInfo = New EvidencePackResponseInfo()
        _ConfigurableAssignResponseInfo = New ConfigurableAssignResponseInfo()
        _SetPCNToAlternateStageResponseInfo = New SetPCNToAlternateStageResponseInfo()
        ' The AddContact response is created directly. The AddContactRequestInfo property
        ' therefore returns nothing useful until a caller assigns a request.
        _AddContactResponseInfo = New AddContactResponseInfo()
        _AutomatedPrinterConfigurationResponseInfo = New AutomatedPrinterConfigurationResponseInfo()
        _PrintJobMonitorResponseInfo = New PrintJobMonitorResponseInfo()
        ' This is the only Me. assignment in this later run of field writes, so the
        ' DisposeOfVehicleResponseInfo setter runs during construction.
        Me.DisposeOfVehicleResponseInfo = New DisposeOfVehicleResponseInfo()
        _VehicleMovedToAnotherLocationResponseInfo = New VehicleMovedToAnotherLocationResponseInfo()
        ' The configurable action response is created here, out of its declaration order. The
        ' constructor's order does not follow the field list.
        _configurableResponseInfo = New configurableActionResponseInfo()
        _AddFixedAdjustChargeTicketResponseInfo = New AddFixedAdjustChargeTicketResponseInfo()
        _configurableClampRemResponseInfo = New ConfigurableClampRemResponseInfo()
        ' The request for this operation is set through its field here, while its response was set
        ' through the property at Me.VehicleMarkedForRemovalResponseInfo above.
        _VehicleMarkedForRemovalRequestInfo = New VehicleMarkedForRemovalRequestInfo()
        ' The pound responses are created directly. The vehicleAcceptedAtPoundRequestInfo and
        ' vehicleReleasedFromPoundRequestInfo properties stay unfilled until assigned.
        _vehicleAcceptedAtPoundResponseInfo = New VehicleAcceptedAtPoundResponseInfo()
        _vehicleReleasedFromPoundResponseInfo = New VehicleReleasedFromPoundResponseInfo()
        ' Both halves of AddProofOfOwnership are created, request first, even though the fields
        ' are declared response first.
        _AddProofOfOwnershipRequestInfo = New AddProofOfOwnershipRequestInfo()
        _AddProofOfOwnershipResponseInfo = New AddProofOfOwnershipResponseInfo()
        ' The removalForceLogOut request and response are both created here, directly through
        ' their fields.
        _removalForceLogOutRequestInfo = New RemovalForceLogOutRequestInfo()
        _removalForceLogOutResponseInfo = New RemovalForceLogOutResponseInfo()
        ' This pair is created last. Its field and property names omit the Info suffix that their
        ' types carry.
        _changePVTRemovalStageRequest = New ChangePVTRemovalStageRequestInfo()
        _changePVTRemovalStageResponse = New ChangePVTRemovalStageResponseInfo()
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' The properties from here on store and return their field as is. They do no checks and accept
    ''' Nothing, so assigning Nothing to a response discards the object made in the constructor, and
    ''' later reads return Nothing.
    ''' </summary>
    Public Property changePVTRemovalStageResponse() As ChangePVTRemovalStageResponseInfo
        Get
            ' Unless a caller has replaced it since, this returns the object created in the
            ' constructor's last lines.
            Return _changePVTRemovalStageResponse
        End Get
        Set(ByVal Value As ChangePVTRemovalStageResponseInfo)
            _changePVTRemovalStageResponse = Value
        End Set
    End Property
    Public Property changePVTRemovalStageRequest() As ChangePVTRemovalStageRequestInfo
        Get
            Return _changePVTRemovalStageRequest
        End Get
        Set(ByVal Value As ChangePVTRemovalStageRequestInfo)
            _changePVTRemovalStageRequest = Value
        End Set
    End Property
    ''' <summary>
    ''' The property name starts with a lowercase r, while its type starts with an uppercase R. A
    ''' property may share its type's name, and case does not tell the two apart.
    ''' </summary>
    Public Property removalForceLogOutRequestInfo() As RemovalForceLogOutRequestInfo
        Get
            Return _removalForceLogOutRequestInfo
        End Get
        Set(ByVal Value As RemovalForceLogOutRequestInfo)
            _removalForceLogOutRequestInfo = Value
        End Set
    End Property
    Public Property removalForceLogOutResponseInfo() As RemovalForceLogOutResponseInfo
        Get
            Return _removalForceLogOutResponseInfo
        End Get
        Set(ByVal Value As RemovalForceLogOutResponseInfo)
            _removalForceLogOutResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' This property has exactly the same name as its type. Inside this class, a bare
    ''' AddProofOfOwnershipResponseInfo can mean either one, and context decides which.
    ''' </summary>
    Public Property AddProofOfOwnershipResponseInfo() As AddProofOfOwnershipResponseInfo
        Get
            Return _AddProofOfOwnershipResponseInfo
        End Get
        Set(ByVal Value As AddProofOfOwnershipResponseInfo)
            _AddProofOfOwnershipResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' This request is created in the constructor, so the getter returns an object on a fresh
    ''' instance. Assigning Nothing here discards it.
    ''' </summary>
    Public Property AddProofOfOwnershipRequestInfo() As AddProofOfOwnershipRequestInfo
        Get
            Return _AddProofOfOwnershipRequestInfo
        End Get
        Set(ByVal Value As AddProofOfOwnershipRequestInfo)
            _AddProofOfOwnershipRequestInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor does not create this pound release request. Only the response below is
    ''' created up front.
    ''' </summary>
    Public Property vehicleReleasedFromPoundRequestInfo() As VehicleReleasedFromPoundRequestInfo
        Get
            Return _vehicleReleasedFromPoundRequestInfo
        End Get
        Set(ByVal Value As VehicleReleasedFromPoundRequestInfo)
            _vehicleReleasedFromPoundRequestInfo = Value
        End Set
    End Property
    Public Property vehicleReleasedFromPoundResponseInfo() As VehicleReleasedFromPoundResponseInfo
        Get
            Return _vehicleReleasedFromPoundResponseInfo
        End Get
        Set(ByVal Value As VehicleReleasedFromPoundResponseInfo)
            _vehicleReleasedFromPoundResponseInfo = Value
        End Set
    End Property


    ''' <summary>
    ''' The accepted-at-pound pair follows the same pattern as the release pair above: the response
    ''' is created and the request is left unassigned.
    ''' </summary>
    Public Property vehicleAcceptedAtPoundRequestInfo() As VehicleAcceptedAtPoundRequestInfo
        Get
            Return _vehicleAcceptedAtPoundRequestInfo
        End Get
        Set(ByVal Value As VehicleAcceptedAtPoundRequestInfo)
            _vehicleAcceptedAtPoundRequestInfo = Value
        End Set
    End Property
    Public Property vehicleAcceptedAtPoundResponseInfo() As VehicleAcceptedAtPoundResponseInfo
        Get
            Return _vehicleAcceptedAtPoundResponseInfo
        End Get
        Set(ByVal Value As VehicleAcceptedAtPoundResponseInfo)
            _vehicleAcceptedAtPoundResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The ConfigurableClampRem response property comes before its request property. Only the
    ''' response is created in the constructor.
    ''' </summary>
    Public Property configurableClampRemResponseInfo() As ConfigurableClampRemResponseInfo
        Get
            Return _configurableClampRemResponseInfo
        End Get
        Set(ByVal Value As ConfigurableClampRemResponseInfo)
            _configurableClampRemResponseInfo = Value
        End Set
    End Property
    Public Property configurableClampRemRequestInfo() As ConfigurableClampRemRequestInfo
        Get
            Return _configurableClampRemRequestInfo
        End Get
        Set(ByVal Value As ConfigurableClampRemRequestInfo)
            _configurableClampRemRequestInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the response created directly in the constructor, unless a caller has
    ''' replaced it since.
    ''' </summary>
    Public Property AddContactResponseInfo() As AddContactResponseInfo
        Get
            Return _AddContactResponseInfo
        End Get
        Set(ByVal Value As AddContactResponseInfo)
            _AddContactResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor does not create an AddContact request, so this getter returns only what a
    ''' caller has assigned.
    ''' </summary>
    Public Property AddContactRequestInfo() As AddContactRequestInfo
        Get
            Return _AddContactRequestInfo
        End Get
        Set(ByVal Value As AddContactRequestInfo)
            _AddContactRequestInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor does not create a WordLetterOut request, so this returns only what a caller
    ''' has assigned.
    ''' </summary>
    Public Property WordLetterOutRequestInfo() As WordLetterOutRequestInfo
        Get
            Return _WordLetterOutRequestInfo
        End Get
        Set(ByVal Value As WordLetterOutRequestInfo)
            _WordLetterOutRequestInfo = Value
        End Set
    End Property
    Public Property WordLetterOutResponseInfo() As WordLetterOutResponseInfo
        Get
            Return _WordLetterOutResponseInfo
        End Get
        Set(ByVal Value As WordLetterOutResponseInfo)
            _WordLetterOutResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The backing field here has the same spelling as the property, unlike the response property
    ''' just below. The request is not created in the constructor.
    ''' </summary>
    Public Property cancelAndSendLetterRequestInfo() As cancelAndSendLetterRequestInfo
        Get
            Return _cancelAndSendLetterRequestInfo
        End Get
        Set(ByVal Value As cancelAndSendLetterRequestInfo)
            _cancelAndSendLetterRequestInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The backing field is spelled _cancelAndsendLetterResponceInfo, which differs from the
    ''' property name. Search for that spelling when tracing writes that skip the property.
    ''' </summary>
    Public Property cancelAndSendLetterResponseInfo() As cancelAndSendLetterResponseInfo
        Get
            Return _cancelAndsendLetterResponceInfo
        End Get
        Set(ByVal Value As cancelAndSendLetterResponseInfo)
            _cancelAndsendLetterResponceInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' This request is Nothing on a new instance, while the matching addResponseInfo already holds
    ''' an empty object from the constructor.
    ''' </summary>
    Public Property addRequestInfo() As addTicketRequestInfo
        Get
            Return _addRequestInfo
        End Get
        Set(ByVal Value As addTicketRequestInfo)
            _addRequestInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning a new addTicketResponseInfo here replaces the one made in the constructor. This
    ''' instance then no longer holds the earlier object.
    ''' </summary>
    Public Property addResponseInfo() As addTicketResponseInfo
        Get
            Return _addResponseInfo
        End Get
        Set(ByVal Value As addTicketResponseInfo)
            _addResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor does not create a cancel request, so this getter returns only what a caller
    ''' has assigned.
    ''' </summary>
    Public Property cancelRequestInfo() As cancelTicketRequestInfo
        Get
            Return _cancelRequestInfo
        End Get
        Set(ByVal Value As cancelTicketRequestInfo)
            _cancelRequestInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' This getter returns the cancel response created directly in the constructor's first block.
    ''' </summary>
    Public Property cancelResponseInfo() As cancelTicketResponseInfo
        Get
            Return _cancelResponseInfo
        End Get
        Set(ByVal Value As cancelTicketResponseInfo)
            _cancelResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor does not create the edit request. Its response below is created in the first
    ''' block.
    ''' </summary>
    Public Property editRequestInfo() As editTicketRequestInfo
        Get
            Return _editRequestInfo
        End Get
        Set(ByVal Value As editTicketRequestInfo)
            _editRequestInfo = Value
        End Set
    End Property
    Public Property editResponseInfo() As editTicketResponseInfo
        Get
            Return _editResponseInfo
        End Get
        Set(ByVal Value As editTicketResponseInfo)
            _editResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor creates only the response of the allowAdditionalDays pair.
    ''' </summary>
    Public Property allowAdditionalDaysRequestInfo() As allowAdditionalDaysRequestInfo
        Get
            Return _allowAdditionalDaysRequestInfo
        End Get
        Set(ByVal Value As allowAdditionalDaysRequestInfo)
            _allowAdditionalDaysRequestInfo = Value
        End Set
    End Property
    Public Property allowAdditionalDaysResponseInfo() As allowAdditionalDaysResponseInfo
        Get
            Return _allowAdditionalDaysResponseInfo
        End Get
        Set(ByVal Value As allowAdditionalDaysResponseInfo)
            _allowAdditionalDaysResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The RestartState request is left unassigned by the constructor, and its response is created
    ''' directly.
    ''' </summary>
    Public Property RestartStateRequestInfo() As RestartStateRequestInfo
        Get
            Return _RestartStateRequestInfo
        End Get
        Set(ByVal Value As RestartStateRequestInfo)
            _RestartStateRequestInfo = Value
        End Set
    End Property
    Public Property RestartStateResponseInfo() As RestartStateResponseInfo
        Get
            Return _RestartStateResponseInfo
        End Get
        Set(ByVal Value As RestartStateResponseInfo)
            _RestartStateResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' Neither letter request, this letterOut one or the letterIn one below, is created by the
    ''' constructor. Both of their responses are created.
    ''' </summary>
    Public Property letterOutRequestInfo() As letterOutRequestInfo
        Get
            Return _letterOutRequestInfo
        End Get
        Set(ByVal Value As letterOutRequestInfo)
            _letterOutRequestInfo = Value
        End Set
    End Property
    Public Property letterOutResponseInfo() As letterOutResponseInfo
        Get
            Return _letterOutResponseInfo
        End Get
        Set(ByVal Value As letterOutResponseInfo)
            _letterOutResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' This getter returns only what a caller has assigned, because the constructor does not create
    ''' a letterIn request.
    ''' </summary>
    Public Property letterInRequestInfo() As letterInRequestInfo
        Get
            Return _letterInRequestInfo
        End Get
        Set(ByVal Value As letterInRequestInfo)
            _letterInRequestInfo = Value
        End Set
    End Property
    Public Property letterInResponseInfo() As letterInResponseInfo
        Get
            Return _letterInResponseInfo
        End Get
        Set(ByVal Value As letterInResponseInfo)
            _letterInResponseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' The property names drop the Engine part of the type names. The request is Nothing until
    ''' assigned, and the response is created in the constructor.
    ''' </summary>
    Public Property stateMachineRequestInfo() As stateMachineEngineRequestInfo
        Get
            Return _stateMachineRequestInfo
        End Get
        Set(ByVal Value As stateMachineEngineRequestInfo)
            _stateMachineRequestInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' This getter returns the state machine response that the constructor creates directly, unless
    ''' a caller has replaced it since.
    ''' </summary>
    Public Property stateMachineResponseInfo() As stateMachineEngineResponseInfo
        Get
            Return _stateMachineResponseInfo
        End Get
        Set(ByVal Value As stateMachineEngineResponseInfo)
            _stateMachineResponseInfo = Value
        End Set
    End Property
#End Region

End Class
End Namespace
