Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

    ' Parameter Information and Responses
    ' Mark Ticket On Hold Requests and Responses
    Public Property saveHistoryDetailsRequestInfo() As saveHistoryDetailsRequestInfo
        Get

            ' The getter hands back the stored reference itself, not a copy, so a caller that
            ' changes a field on the returned object changes what every later reader of this
            ' property sees.
            Return _saveHistoryDetailsRequestInfo
        End Get
        Set(ByVal value As saveHistoryDetailsRequestInfo)
            ' The setter stores the value as given, with no null check and no check against other
            ' properties. Nothing is ever assigned here in advance, so a read before any set
            ' returns Nothing and readers must allow for that.
            _saveHistoryDetailsRequestInfo = value
        End Set
    End Property
    ''' <summary>
    ''' Request and response for an action are held in separate fields. Assigning a new request
    ''' leaves the earlier response in place until its own setter is called.
    ''' </summary>
    Public Property saveHistoryDetailsResponseInfo() As saveHistoryDetailsResponseInfo
        Get

            ' Reading the response never looks at the request slot, so after a new request is
            ' assigned this still returns the response stored for the earlier one until the setter
            ' below runs.
            Return _saveHistoryDetailsResponseInfo
        End Get
        Set(ByVal value As saveHistoryDetailsResponseInfo)
            ' Storing a response neither checks nor clears the request, and no event is raised, so
            ' code holding an earlier read of this property is not told that the value changed.
            _saveHistoryDetailsResponseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Each action has exactly one request slot on this object. Setting it a second time replaces
    ''' the first value, and nothing keeps the earlier one.
    ''' </summary>
    Public Property PutTicketOnHoldRequestInfo() As PutTicketOnHoldRequestInfo
        Get

            ' The getter has no side effect: any number of reads between two sets return the same
            ' value, and reading never builds a request when none was stored.
            Return _PutTicketOnHoldRequestInfo
        End Get
        Set(ByVal value As PutTicketOnHoldRequestInfo)
            ' Nothing is accepted here and empties the slot; a later get then yields Nothing, so
            ' assigning Nothing is the only way this class offers to clear a stored request.
            _PutTicketOnHoldRequestInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The request and response for putting a hold are paired only by their names; neither property
    ''' reads or updates the other.
    ''' </summary>
    Public Property PutTicketOnHoldResponseInfo() As PutTicketOnHoldResponseInfo
        Get

            ' The value returned is exactly the last one stored by the setter, or the field's
            ' initial value if no set has run yet.
            Return _PutTicketOnHoldResponseInfo
        End Get
        Set(ByVal value As PutTicketOnHoldResponseInfo)
            ' Last write wins: if response r1 is stored and then r2, a get returns r2 and this
            ' object keeps no trace of r1.
            _PutTicketOnHoldResponseInfo = value
        End Set
    End Property
    ' Unmark Ticket On Hold Requests and Responses
    Public Property RemoveHoldFromTicketRequestInfo() As RemoveHoldFromTicketRequestInfo
        Get

            ' Removing a hold has its own request slot, separate from the put-on-hold request, so
            ' both can be set at once and storing one never clears the other.
            Return _RemoveHoldFromTicketRequestInfo
        End Get
        Set(ByVal value As RemoveHoldFromTicketRequestInfo)
            ' No lock guards this assignment or the matching read; if two threads set it together,
            ' the value kept is whichever write lands last.
            _RemoveHoldFromTicketRequestInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The response is a public read-write property, so any caller holding a BO_Ticket can
    ''' overwrite it, not only the code that performs the action.
    ''' </summary>
    Public Property RemoveHoldFromTicketResponseInfo() As RemoveHoldFromTicketResponseInfo
        Get

            Return _RemoveHoldFromTicketResponseInfo
        End Get
        Set(ByVal value As RemoveHoldFromTicketResponseInfo)
            ' Storing a hold-removal response leaves PutTicketOnHoldResponseInfo as it was, so a
            ' reader comparing the two cannot tell from these slots alone which action ran last.
            _RemoveHoldFromTicketResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' The property starts with a lower-case letter and its backing field with a capital. Case is
    ''' ignored, so they are one name.
    ''' </summary>
    Public Property addPhotoRequestInfo() As addPhotoRequestInfo
        Get
            ' Photo, audio and video each have their own request slot, so preparing one kind of
            ' upload does not overwrite a pending request for another kind.
            Return _AddPhotoRequestInfo
        End Get
        Set(ByVal value As addPhotoRequestInfo)
            ' The setter applies no checks to the photo request's content; any value of the
            ' declared type, Nothing included, is kept as given.
            _AddPhotoRequestInfo = value
        End Set
    End Property

    Public Property addPhotoResponseInfo() As addPhotoResponseInfo
        Get
            ' The add-photo response stays set after a photo is removed, because
            ' RemovePhotoResponseInfo is a separate slot further down and neither setter touches
            ' the other.
            Return _AddPhotoResponseInfo
        End Get
        Set(ByVal value As addPhotoResponseInfo)
            _AddPhotoResponseInfo = value
        End Set
    End Property

    Public Property addAudioRequestInfo() As addAudioRequestInfo
        Get
            ' Returns whatever audio request was last stored; the getter does not build or default
            ' one when the slot is empty.
            Return _AddAudioRequestInfo
        End Get
        Set(ByVal value As addAudioRequestInfo)
            ' As with the photo setter, any audio request of this type is kept without inspection
            ' and replaces the previous one.
            _AddAudioRequestInfo = value
        End Set
    End Property

    Public Property addAudioResponseInfo() As addAudioResponseInfo
        Get
            ' Returns the audio response as stored; this getter does not run or wait for the audio
            ' action itself.
            Return _AddAudioResponseInfo
        End Get
        Set(ByVal value As addAudioResponseInfo)
            ' The audio response slot is independent of the photo and video response slots, so all
            ' three may be non-null together.
            _AddAudioResponseInfo = value
        End Set
    End Property
    ' Mark Ticket In Representation Requests and Responses
    Public Property MarkInRepresentationRequestInfo() As MarkInRepresentationRequestInfo
        Get
            ' The representation request is read back unchanged; nothing here derives it from the
            ' ticket or from other stored requests.
            Return _MarkInRepresentationRequestInfo
        End Get
        Set(ByVal value As MarkInRepresentationRequestInfo)
            ' Storing a representation request does not touch the appeal request slots, so a
            ' ticket object can hold both at the same time.
            _MarkInRepresentationRequestInfo = value
        End Set
    End Property

    Public Property MarkInRepresentationResponseInfo() As MarkInRepresentationResponseInfo
        Get
            Return _MarkInRepresentationResponseInfo
        End Get
        Set(ByVal value As MarkInRepresentationResponseInfo)
            ' The response is replaced whole on each set; members of a previous response are not
            ' merged into the new one.
            _MarkInRepresentationResponseInfo = value
        End Set
    End Property
    ' Add Document Requests and Responses
    Public Property AddDocumentRequestInfo() As addDocumentRequestInfo
        Get
            ' Here the property is capitalised while its type is written addDocumentRequestInfo;
            ' since casing is ignored, both spellings resolve to the same declarations.
            Return _AddDocumentRequestInfo
        End Get
        Set(ByVal value As addDocumentRequestInfo)
            _AddDocumentRequestInfo = value
        End Set
    End Property

    Public Property AddDocumentResponseInfo() As addDocumentResponseInfo
        Get
            ' The document response is kept apart from the photo, audio and video responses, so a
            ' document result never overwrites a media result.
            Return _AddDocumentResponseInfo
        End Get
        Set(ByVal value As addDocumentResponseInfo)
            _AddDocumentResponseInfo = value
        End Set
    End Property
    ' Resubmit To licensing Authority Requests and Responses
    Public Property ResubmitToLicensingAuthorityRequestInfo() As ResubmitToLicensingAuthorityRequestInfo
        Get

            ' The resubmission request is returned as stored; no check is made that a response or
            ' any other request slot is also set.
            Return _ResubmitToLicensingAuthorityRequestInfo
        End Get
        Set(ByVal value As ResubmitToLicensingAuthorityRequestInfo)
            _ResubmitToLicensingAuthorityRequestInfo = value
        End Set
    End Property

    Public Property ResubmitToLicensingAuthorityResponseInfo() As ResubmitToLicensingAuthorityResponseInfo
        Get

            Return _ResubmitToLicensingAuthorityResponseInfo
        End Get
        Set(ByVal value As ResubmitToLicensingAuthorityResponseInfo)
            ' Assigning a resubmission response replaces any earlier one in full; repeating the
            ' action means the earlier result is lost unless the caller kept it.
            _ResubmitToLicensingAuthorityResponseInfo = value
        End Set
    End Property
    Public Property addVideoRequestInfo() As addVideoRequestInfo
        Get

            ' Reading this does not reset it; the same video request stays available until a
            ' setter call replaces it.
            Return _AddVideoRequestInfo
        End Get
        Set(ByVal value As addVideoRequestInfo)
            _AddVideoRequestInfo = value
        End Set
    End Property

    Public Property addVideoResponseInfo() As addVideoResponseInfo
        Get

            ' The video response is read back unchanged; an earlier photo or audio response plays
            ' no part in what is returned.
            Return _AddVideoResponseInfo
        End Get
        Set(ByVal value As addVideoResponseInfo)
            _AddVideoResponseInfo = value
        End Set
    End Property
    ' Pay PCN Requests and Responses
    Public Property payPCNRequestInfo() As payPCNRequestInfo
        Get
            ' Paying and reversing a payment keep separate request slots, so after pay then unpay
            ' both are populated and these slots do not record which came last.
            Return _payPCNRequestInfo
        End Get
        Set(ByVal value As payPCNRequestInfo)
            _payPCNRequestInfo = value
        End Set
    End Property

    Public Property payPCNResponseInfo() As payPCNResponseInfo
        Get
            ' The payment response is returned exactly as stored; this property does not compare
            ' it with the matching request.
            Return _payPCNResponseInfo
        End Get
        Set(ByVal value As payPCNResponseInfo)
            _payPCNResponseInfo = value
        End Set
    End Property
    ' unPay PCN Requests and Responses
    Public Property unPayPCNRequestInfo() As unPayPCNRequestInfo
        Get
            ' The reversal request is stored independently of payPCNRequestInfo, so setting it
            ' does not clear or alter the earlier payment request.
            Return _unPayPCNRequestInfo
        End Get
        Set(ByVal value As unPayPCNRequestInfo)
            _unPayPCNRequestInfo = value
        End Set
    End Property

    Public Property unPayPCNResponseInfo() As unPayPCNResponseInfo
        Get
            ' Returns the stored reversal response; it is not cross-checked against the payment
            ' response above.
            Return _unPayPCNResponseInfo
        End Get
        Set(ByVal value As unPayPCNResponseInfo)
            _unPayPCNResponseInfo = value
        End Set
    End Property
    ' Mark In Appeal Request and Responses
    Public Property MarkInAppealRequestInfo() As MarkInAppealRequestInfo
        Get

            ' The appeal request slot is separate from the withdrawn, contested, not-contested and
            ' postponement slots declared later; each holds its own value.
            Return _MarkInAppealRequestInfo
        End Get
        Set(ByVal value As MarkInAppealRequestInfo)
            _MarkInAppealRequestInfo = value
        End Set
    End Property

    Public Property MarkInAppealResponseInfo() As MarkInAppealResponseInfo
        Get

            ' A stored appeal response stays readable after later appeal-related pairs are set,
            ' because none of their setters write here.
            Return _MarkInAppealResponseInfo
        End Get
        Set(ByVal value As MarkInAppealResponseInfo)
            _MarkInAppealResponseInfo = value
        End Set
    End Property
    Public Property WarrantIssuedBailiffInstrRequestInfo() As WarrantIssuedBailiffInstrRequestInfo
        Get

            ' Returns the last stored warrant request; WarrantRequestConfirmedRequestInfo is a
            ' different slot and is not consulted.
            Return _WarrantIssuedBailiffInstrRequestInfo
        End Get
        Set(ByVal value As WarrantIssuedBailiffInstrRequestInfo)
            _WarrantIssuedBailiffInstrRequestInfo = value
        End Set
    End Property

    Public Property WarrantIssuedBailiffInstrResponseInfo() As WarrantIssuedBailiffInstrResponseInfo
        Get

            ' The response field is overwritten on each set, with no guard against replacing a
            ' value that is already non-null.
            Return _WarrantIssuedBailiffInstrResponseInfo
        End Get
        Set(ByVal value As WarrantIssuedBailiffInstrResponseInfo)
            _WarrantIssuedBailiffInstrResponseInfo = value
        End Set
    End Property
    Public Property AddWitnessRequestInfo() As AddWitnessRequestInfo
        Get

            ' Adding and removing a witness use separate slots, so after both actions each request
            ' stays set until replaced.
            Return _AddWitnessRequestInfo
        End Get
        Set(ByVal value As AddWitnessRequestInfo)
            _AddWitnessRequestInfo = value
        End Set
    End Property

    Public Property AddWitnessResponseInfo() As AddWitnessResponseInfo
        Get

            ' The add-witness response is independent of the remove-witness response, so both can
            ' be non-null together.
            Return _AddWitnessResponseInfo
        End Get
        Set(ByVal value As AddWitnessResponseInfo)
            _AddWitnessResponseInfo = value
        End Set
    End Property
    Public Property RemoveWitnessRequestInfo() As RemoveWitnessRequestInfo
        Get

            ' The removal request is read back as stored; it is not matched against
            ' AddWitnessRequestInfo.
            Return _RemoveWitnessRequestInfo
        End Get
        Set(ByVal value As RemoveWitnessRequestInfo)
            _RemoveWitnessRequestInfo = value
        End Set
    End Property

    Public Property RemoveWitnessResponseInfo() As RemoveWitnessResponseInfo
        Get

            Return _RemoveWitnessResponseInfo
        End Get
        Set(ByVal value As RemoveWitnessResponseInfo)
            _RemoveWitnessResponseInfo = value
        End Set
    End Property
    Public Property MarkNoticeOfAcceptanceReadyRequestInfo() As MarkNoticeOfAcceptanceReadyRequestInfo
        Get

            ' Acceptance-ready and rejection-ready notices, and their appeal counterparts below,
            ' are four distinct pairs; setting one never clears another.
            Return _MarkNoticeOfAcceptanceReadyRequestInfo
        End Get
        Set(ByVal value As MarkNoticeOfAcceptanceReadyRequestInfo)
            _MarkNoticeOfAcceptanceReadyRequestInfo = value
        End Set
    End Property

    Public Property MarkNoticeOfAcceptanceReadyResponseInfo() As MarkNoticeOfAcceptanceReadyResponseInfo
        Get

            Return _MarkNoticeOfAcceptanceReadyResponseInfo
        End Get
        Set(ByVal value As MarkNoticeOfAcceptanceReadyResponseInfo)
            _MarkNoticeOfAcceptanceReadyResponseInfo = value
        End Set
    End Property
    Public Property MarkNoticeOfRejectionReadyRequestInfo() As MarkNoticeOfRejectionReadyRequestInfo
        Get

            ' This returns the rejection-ready request independently of the acceptance-ready slot,
            ' so both can be non-null at once.
            Return _MarkNoticeOfRejectionReadyRequestInfo
        End Get
        Set(ByVal value As MarkNoticeOfRejectionReadyRequestInfo)
            _MarkNoticeOfRejectionReadyRequestInfo = value
        End Set
    End Property

    Public Property MarkNoticeOfRejectionReadyResponseInfo() As MarkNoticeOfRejectionReadyResponseInfo
        Get

            ' Returns the rejection-ready response; the acceptance-ready response is kept in its
            ' own field and left as it was.
            Return _MarkNoticeOfRejectionReadyResponseInfo
        End Get
        Set(ByVal value As MarkNoticeOfRejectionReadyResponseInfo)
            _MarkNoticeOfRejectionReadyResponseInfo = value
        End Set
    End Property
    Public Property MarkAppealAcceptanceReadyRequestInfo() As MarkAppealAcceptanceReadyRequestInfo
        Get

            ' The appeal acceptance-ready request is kept apart from the notice acceptance-ready
            ' request above, even though the two names are alike.
            Return _MarkAppealAcceptanceReadyRequestInfo
        End Get
        Set(ByVal value As MarkAppealAcceptanceReadyRequestInfo)
            _MarkAppealAcceptanceReadyRequestInfo = value
        End Set
    End Property

    Public Property MarkAppealAcceptanceReadyResponseInfo() As MarkAppealAcceptanceReadyResponseInfo
        Get

            Return _MarkAppealAcceptanceReadyResponseInfo
        End Get
        Set(ByVal value As MarkAppealAcceptanceReadyResponseInfo)
            _MarkAppealAcceptanceReadyResponseInfo = value
        End Set
    End Property
    Public Property MarkAppealRejectionReadyRequestInfo() As MarkAppealRejectionReadyRequestInfo
        Get

            ' Returns the stored appeal rejection-ready request; assigning it does not change the
            ' appeal acceptance-ready slot.
            Return _MarkAppealRejectionReadyRequestInfo
        End Get
        Set(ByVal value As MarkAppealRejectionReadyRequestInfo)
            _MarkAppealRejectionReadyRequestInfo = value
        End Set
    End Property

    Public Property MarkAppealRejectionReadyResponseInfo() As MarkAppealRejectionReadyResponseInfo
        Get

            Return _MarkAppealRejectionReadyResponseInfo
        End Get
        Set(ByVal value As MarkAppealRejectionReadyResponseInfo)
            _MarkAppealRejectionReadyResponseInfo = value
        End Set
    End Property
    Public Property ReIssuePCNRequestInfo() As ReIssuePCNRequestInfo
        Get

            ' The reissue request is returned unchanged; storing it leaves the pay and unpay slots
            ' as they were.
            Return _ReIssuePCNRequestInfo
        End Get
        Set(ByVal value As ReIssuePCNRequestInfo)
            _ReIssuePCNRequestInfo = value
        End Set
    End Property

    Public Property ReIssuePCNResponseInfo() As ReIssuePCNResponseInfo
        Get

            ' Returns the stored reissue response; a later reissue response that is stored
            ' replaces it entirely.
            Return _ReIssuePCNResponseInfo
        End Get
        Set(ByVal value As ReIssuePCNResponseInfo)
            _ReIssuePCNResponseInfo = value
        End Set
    End Property

    Public Property ReturnFromWriteOffRequestInfo() As ReturnFromWriteOffRequestInfo
        Get

            ' Returning from write-off has its own slot, separate from the write-off request
            ' further down, so both can be held at the same time.
            Return _ReturnFromWriteOffRequestInfo
        End Get
        Set(ByVal value As ReturnFromWriteOffRequestInfo)
            _ReturnFromWriteOffRequestInfo = value
        End Set
    End Property

    Public Property ReturnFromWriteOffResponseInfo() As ReturnFromWriteOffResponseInfo
        Get

            Return _ReturnFromWriteOffResponseInfo
        End Get
        Set(ByVal value As ReturnFromWriteOffResponseInfo)
            _ReturnFromWriteOffResponseInfo = value
        End Set
    End Property
    Public Property MarkStatutoryDecReceivedRequestInfo() As MarkStatutoryDecReceivedRequestInfo
        Get
            ' Received is one of several statutory declaration slots; the accepted, rejected and
            ' OOT pairs below and ReturnFromStatDecRejected are all stored apart from it.
            Return _MarkStatutoryDecReceivedRequestInfo
        End Get
        Set(ByVal value As MarkStatutoryDecReceivedRequestInfo)
            _MarkStatutoryDecReceivedRequestInfo = value
        End Set
    End Property

    Public Property MarkStatutoryDecReceivedResponseInfo() As MarkStatutoryDecReceivedResponseInfo
        Get
            Return _MarkStatutoryDecReceivedResponseInfo
        End Get
        Set(ByVal value As MarkStatutoryDecReceivedResponseInfo)
            _MarkStatutoryDecReceivedResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' The report request and response follow the same pattern as the ticket actions. Each set
    ''' replaces the previous value with no validation.
    ''' </summary>
    Public Property GenericReportRequestInfo() As GenericReportRequestInfo
        Get
            ' The report request is returned as stored and is unrelated to every ticket action
            ' slot; setting it leaves them all unchanged.
            Return _GenericReportRequestInfo
        End Get
        Set(ByVal value As GenericReportRequestInfo)
            _GenericReportRequestInfo = value
        End Set
    End Property

    Public Property GenericReportResponseInfo() As GenericReportResponseInfo
        Get
            ' A report response stays until replaced; storing the result of another report before
            ' this one is read drops the earlier result.
            Return _GenericReportResponseInfo
        End Get
        Set(ByVal value As GenericReportResponseInfo)
            _GenericReportResponseInfo = value
        End Set
    End Property
    Public Property AddNotesRequestInfo() As AddNotesRequestInfo
        Get

            ' The notes request holds a single value; a second set replaces the first rather than
            ' adding to it.
            Return _AddNotesRequestInfo
        End Get
        Set(ByVal value As AddNotesRequestInfo)
            _AddNotesRequestInfo = value
        End Set
    End Property

    Public Property AddNotesResponseInfo() As AddNotesResponseInfo
        Get

            Return _AddNotesResponseInfo
        End Get
        Set(ByVal value As AddNotesResponseInfo)
            _AddNotesResponseInfo = value
        End Set
    End Property
    Public Property SuspendedPaymentRequestInfo() As SuspendedPaymentRequestInfo
        Get

            ' The suspended-payment request is separate from the payment, reversal and refund
            ' slots, so setting it leaves those values in place.
            Return _SuspendedPaymentRequestInfo
        End Get
        Set(ByVal value As SuspendedPaymentRequestInfo)
            _SuspendedPaymentRequestInfo = value
        End Set
    End Property

    Public Property SuspendedPaymentResponseInfo() As SuspendedPaymentResponseInfo
        Get

            Return _SuspendedPaymentResponseInfo
        End Get
        Set(ByVal value As SuspendedPaymentResponseInfo)
            _SuspendedPaymentResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' The response property is declared before its request here. Declaration order has no effect
    ''' on how either is read or written.
    ''' </summary>
    Public Property RefundPaymentResponseInfo() As RefundPaymentResponseInfo
        Get
            ' Returns the last stored refund response; it is not derived from
            ' RefundPaymentRequestInfo below.
            Return _RefundPaymentResponseInfo
        End Get
        Set(ByVal value As RefundPaymentResponseInfo)
            _RefundPaymentResponseInfo = value
        End Set
    End Property
    Public Property RefundPaymentRequestInfo() As RefundPaymentRequestInfo
        Get
            ' The refund request is read back unchanged and can be set before or after the
            ' response without either affecting the other.
            Return _RefundPaymentRequestInfo
        End Get
        Set(ByVal value As RefundPaymentRequestInfo)
            _RefundPaymentRequestInfo = value
        End Set
    End Property

    Public Property ReturnFromStatDecRejectedRequestInfo() As ReturnFromStatDecRejectedRequestInfo
        Get

            ' This slot is distinct from MarkStatDecRejectedRequestInfo further down; storing one
            ' does not clear or copy into the other.
            Return _ReturnFromStatDecRejectedRequestInfo
        End Get
        Set(ByVal value As ReturnFromStatDecRejectedRequestInfo)
            _ReturnFromStatDecRejectedRequestInfo = value
        End Set
    End Property

    Public Property ReturnFromStatDecRejectedResponseInfo() As ReturnFromStatDecRejectedResponseInfo
        Get

            Return _ReturnFromStatDecRejectedResponseInfo
        End Get
        Set(ByVal value As ReturnFromStatDecRejectedResponseInfo)
            _ReturnFromStatDecRejectedResponseInfo = value
        End Set
    End Property
    Public Property ReturnToNTORequestInfo() As ReturnToNTORequestInfo
        Get
            ' Returns the stored ReturnToNTO request; no other slot in this class is read to
            ' produce it.
            Return _ReturnToNTORequestInfo
        End Get
        Set(ByVal value As ReturnToNTORequestInfo)
            _ReturnToNTORequestInfo = value
        End Set
    End Property

    Public Property ReturnToNTOResponseInfo() As ReturnToNTOResponseInfo
        Get

            ' The response is returned as stored, with no check that a ReturnToNTO request was set
            ' first.
            Return _ReturnToNTOResponseInfo
        End Get
        Set(ByVal value As ReturnToNTOResponseInfo)
            _ReturnToNTOResponseInfo = value
        End Set
    End Property
    Public Property AddHearingDateRequestInfo() As AddHearingDateRequestInfo
        Get

            ' Returns the stored hearing date request; the getter performs no check on it.
            Return _AddHearingDateRequestInfo
        End Get
        Set(ByVal value As AddHearingDateRequestInfo)
            _AddHearingDateRequestInfo = value
        End Set
    End Property

    Public Property AddHearingDateResponseInfo() As AddHearingDateResponseInfo
        Get

            Return _AddHearingDateResponseInfo
        End Get
        Set(ByVal value As AddHearingDateResponseInfo)
            _AddHearingDateResponseInfo = value
        End Set
    End Property
    Public Property MarkAppealWithdrawnResponseInfo() As MarkAppealWithdrawnResponseInfo
        Get
            ' The withdrawn response is independent of the general appeal response, so a reader
            ' must choose which slot reflects the outcome it needs.
            Return _MarkAppealWithdrawnResponseInfo
        End Get
        Set(ByVal value As MarkAppealWithdrawnResponseInfo)
            _MarkAppealWithdrawnResponseInfo = value
        End Set
    End Property
    Public Property MarkAppealWithdrawnRequestInfo() As MarkAppealWithdrawnRequestInfo
        Get
            Return _MarkAppealWithdrawnRequestInfo
        End Get
        Set(ByVal value As MarkAppealWithdrawnRequestInfo)
            _MarkAppealWithdrawnRequestInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The accepted, rejected, out-of-time accepted and out-of-time rejected results each have
    ''' their own pair of fields. Storing one result does not clear the others, so several can be
    ''' non-null at the same time.
    ''' </summary>
    Public Property MarkStatDecAcceptedRequestInfo() As MarkStatDecAcceptedRequestInfo
        Get
            ' Returns the accepted request only; the rejected and OOT slots are not consulted even
            ' when they are also set.
            Return _MarkStatDecAcceptedRequestInfo
        End Get
        Set(ByVal value As MarkStatDecAcceptedRequestInfo)
            _MarkStatDecAcceptedRequestInfo = value
        End Set
    End Property

    Public Property MarkStatDecAcceptedResponseInfo() As MarkStatDecAcceptedResponseInfo
        Get
            Return _MarkStatDecAcceptedResponseInfo
        End Get
        Set(ByVal value As MarkStatDecAcceptedResponseInfo)
            _MarkStatDecAcceptedResponseInfo = value
        End Set
    End Property
    Public Property MarkStatDecRejectedRequestInfo() As MarkStatDecRejectedRequestInfo
        Get

            ' Storing a rejected request leaves the accepted request in place, so both may be read
            ' back non-null afterwards.
            Return _MarkStatDecRejectedRequestInfo
        End Get
        Set(ByVal value As MarkStatDecRejectedRequestInfo)
            _MarkStatDecRejectedRequestInfo = value
        End Set
    End Property

    Public Property MarkStatDecRejectedResponseInfo() As MarkStatDecRejectedResponseInfo
        Get

            Return _MarkStatDecRejectedResponseInfo
        End Get
        Set(ByVal value As MarkStatDecRejectedResponseInfo)
            _MarkStatDecRejectedResponseInfo = value
        End Set
    End Property
    Public Property MarkStatDecOOTAcceptedRequestInfo() As MarkStatDecOOTAcceptedRequestInfo
        Get

            ' The OOT accepted request is kept apart from the plain accepted request above;
            ' nothing keeps the two in step.
            Return _MarkStatDecOOTAcceptedRequestInfo
        End Get
        Set(ByVal value As MarkStatDecOOTAcceptedRequestInfo)
            _MarkStatDecOOTAcceptedRequestInfo = value
        End Set
    End Property

    Public Property MarkStatDecOOTAcceptedResponseInfo() As MarkStatDecOOTAcceptedResponseInfo
        Get

            Return _MarkStatDecOOTAcceptedResponseInfo
        End Get
        Set(ByVal value As MarkStatDecOOTAcceptedResponseInfo)
            _MarkStatDecOOTAcceptedResponseInfo = value
        End Set
    End Property
    Public Property MarkStatDecOOTRejectedRequestInfo() As MarkStatDecOOTRejectedRequestInfo
        Get

            ' Returns the OOT rejected request as stored; it shares no storage with
            ' MarkStatDecRejectedRequestInfo.
            Return _MarkStatDecOOTRejectedRequestInfo
        End Get
        Set(ByVal value As MarkStatDecOOTRejectedRequestInfo)
            _MarkStatDecOOTRejectedRequestInfo = value
        End Set
    End Property

    Public Property MarkStatDecOOTRejectedResponseInfo() As MarkStatDecOOTRejectedResponseInfo
        Get

            Return _MarkStatDecOOTRejectedResponseInfo
        End Get
        Set(ByVal value As MarkStatDecOOTRejectedResponseInfo)
            _MarkStatDecOOTRejectedResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' Marked-for-removal, received, removed and cancellation each keep their own request and
    ''' response. Setting a later stage does not reset an earlier one.
    ''' </summary>
    Public Property VehicleMarkedForRemovalRequestInfo() As VehicleMarkedForRemovalRequestInfo
        Get
            ' Returns the marked-for-removal request as stored; reading it has no effect on the
            ' received or removed stages.
            Return _VehicleMarkedForRemovalRequestInfo
        End Get
        Set(ByVal value As VehicleMarkedForRemovalRequestInfo)
            _VehicleMarkedForRemovalRequestInfo = value
        End Set
    End Property

    Public Property VehicleMarkedForRemovalResponseInfo() As VehicleMarkedForRemovalResponseInfo
        Get
            Return _VehicleMarkedForRemovalResponseInfo
        End Get
        Set(ByVal value As VehicleMarkedForRemovalResponseInfo)
            _VehicleMarkedForRemovalResponseInfo = value
        End Set
    End Property

    Public Property VehicleReceivedRequestInfo() As VehicleReceivedRequestInfo
        Get
            ' The received request is independent of the marked-for-removal request, so reading it
            ' says nothing about whether the earlier stage was set.
            Return _VehicleReceivedRequestInfo
        End Get
        Set(ByVal value As VehicleReceivedRequestInfo)
            _VehicleReceivedRequestInfo = value
        End Set
    End Property

    Public Property VehicleReceivedResponseInfo() As VehicleReceivedResponseInfo
        Get
            ' Visual Basic identifiers ignore case, so _VehiclereceivedResponseInfo and
            ' _VehicleReceivedResponseInfo are one field. A second field differing only in case
            ' would not compile.
            Return _VehiclereceivedResponseInfo
        End Get
        Set(ByVal value As VehicleReceivedResponseInfo)
            _VehiclereceivedResponseInfo = value
        End Set
    End Property
    Public Property VehicleRemovedRequestInfo() As VehicleRemovedRequestInfo
        Get
            ' The removed request is read back unchanged; cancellation has its own slot and does
            ' not clear this one.
            Return _VehicleRemovedRequestInfo
        End Get
        Set(ByVal value As VehicleRemovedRequestInfo)
            _VehicleRemovedRequestInfo = value
        End Set
    End Property

    Public Property VehicleRemovedResponseInfo() As VehicleRemovedResponseInfo
        Get
            Return _VehicleRemovedResponseInfo
        End Get
        Set(ByVal value As VehicleRemovedResponseInfo)
            _VehicleRemovedResponseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The type is written vehicleRemovalCancellationRequestInfo. Because names ignore case, it
    ''' binds to whatever type has that name in any casing.
    ''' </summary>
    Public Property VehicleRemovalCancellationRequestInfo() As vehicleRemovalCancellationRequestInfo
        Get
            ' Returns the cancellation request; earlier removal stages remain stored, so code
            ' checking them must also read this slot.
            Return _VehicleRemovalCancellationRequestInfo
        End Get
        Set(ByVal value As vehicleRemovalCancellationRequestInfo)
            _VehicleRemovalCancellationRequestInfo = value
        End Set
    End Property

    Public Property VehicleRemovalCancellationResponseInfo() As vehicleRemovalCancellationResponseInfo
        Get
            Return _VehicleRemovalCancellationResponseInfo
        End Get
        Set(ByVal value As vehicleRemovalCancellationResponseInfo)
            _VehicleRemovalCancellationResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' The response is declared before the request here as well. The two fields stay independent
    ''' whatever their order.
    ''' </summary>
    Public Property DebtRegistrationConfirmedResponseInfo() As DebtRegistrationConfirmedResponseInfo
        Get
            ' The debt registration response is stored alone; nothing here ties it to the warrant
            ' confirmation pair that follows.
            Return _DebtRegistrationConfirmedResponseInfo
        End Get
        Set(ByVal value As DebtRegistrationConfirmedResponseInfo)
            _DebtRegistrationConfirmedResponseInfo = value
        End Set
    End Property
    Public Property DebtRegistrationConfirmedRequestInfo() As DebtRegistrationConfirmedRequestInfo
        Get
            ' Returns the stored debt registration request as is; setting the response above does
            ' not change it.
            Return _DebtRegistrationConfirmedRequestInfo
        End Get
        Set(ByVal value As DebtRegistrationConfirmedRequestInfo)
            _DebtRegistrationConfirmedRequestInfo = value
        End Set
    End Property
    ''' <summary>
    ''' The warrant confirmation pair is declared response first. Setting either one never touches
    ''' the other.
    ''' </summary>
    Public Property WarrantRequestConfirmedResponseInfo() As WarrantRequestConfirmedResponseInfo
        Get
            ' Returns the stored warrant confirmation response; it shares no field with the
            ' WarrantIssuedBailiffInstr pair earlier in the class.
            Return _WarrantRequestConfirmedResponseInfo
        End Get
        Set(ByVal value As WarrantRequestConfirmedResponseInfo)
            _WarrantRequestConfirmedResponseInfo = value
        End Set
    End Property

    Public Property WarrantRequestConfirmedRequestInfo() As WarrantRequestConfirmedRequestInfo
        Get
            Return _WarrantRequestConfirmedRequestInfo
        End Get
        Set(ByVal value As WarrantRequestConfirmedRequestInfo)
            _WarrantRequestConfirmedRequestInfo = value
        End Set
    End Property
    ''' <summary>
    ''' The owner address pair and the driver or correspondence address pair below are separate
    ''' fields. A change stored in one is not reflected in the other.
    ''' </summary>
    Public Property ChangeOwnerAddressResponseInfo() As ChangeOwnerAddressResponseInfo
        Get
            ' Returns the owner address response as stored; the driver or correspondence address
            ' slots are not read.
            Return _ChangeOwnerAddressResponseInfo
        End Get
        Set(ByVal value As ChangeOwnerAddressResponseInfo)
            _ChangeOwnerAddressResponseInfo = value
        End Set
    End Property
    Public Property ChangeOwnerAddressRequestInfo() As ChangeOwnerAddressRequestInfo
        Get
            ' A new owner address request replaces the previous one in full; parts of the old
            ' request are not kept.
            Return _ChangeOwnerAddressRequestInfo
        End Get
        Set(ByVal value As ChangeOwnerAddressRequestInfo)
            _ChangeOwnerAddressRequestInfo = value
        End Set
    End Property

    Public Property ChangeDriverOrCorrespondenceAddressResponseInfo() As ChangeDriverOrCorrespondenceAddressResponseInfo
        Get
            Return _ChangeDriverOrCorrespondenceAddressResponseInfo
        End Get
        Set(ByVal value As ChangeDriverOrCorrespondenceAddressResponseInfo)
            _ChangeDriverOrCorrespondenceAddressResponseInfo = value
        End Set
    End Property
    Public Property ChangeDriverOrCorrespondenceAddressRequestInfo() As ChangeDriverOrCorrespondenceAddressRequestInfo
        Get
            ' Returns the driver or correspondence address request; storing it leaves the owner
            ' address request unchanged.
            Return _ChangeDriverOrCorrespondenceAddressRequestInfo
        End Get
        Set(ByVal value As ChangeDriverOrCorrespondenceAddressRequestInfo)
            _ChangeDriverOrCorrespondenceAddressRequestInfo = value
        End Set
    End Property
    Public Property AppealNotContestedRequestInfo() As AppealNotContestedRequestInfo
        Get
            ' Not-contested and contested outcomes each have their own pair, so both request slots
            ' can be set at once and neither setter clears the other.
            Return _AppealNotContestedRequestInfo
        End Get
        Set(ByVal value As AppealNotContestedRequestInfo)
            _AppealNotContestedRequestInfo = value
        End Set
    End Property

    Public Property AppealNotContestedResponseInfo() As AppealNotContestedResponseInfo
        Get
            Return _AppealNotContestedResponseInfo
        End Get
        Set(ByVal value As AppealNotContestedResponseInfo)
            _AppealNotContestedResponseInfo = value
        End Set
    End Property
    Public Property WriteOffRequestInfo() As WriteOffRequestInfo
        Get
            ' The backing field is spelled _WriteOffReqeustInfo. A search for _WriteOffRequestInfo
            ' will not find where this value is held.
            Return _WriteOffReqeustInfo
        End Get
        Set(ByVal value As WriteOffRequestInfo)
            ' The setter writes the same field the getter reads, so renaming that field means
            ' changing both lines together to keep get and set on one slot.
            _WriteOffReqeustInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The property is named WriteOfftResponseInfo while its type is WriteOffResponseInfo. Callers
    ''' must use the property spelling to reach the write-off response.
    ''' </summary>
    Public Property WriteOfftResponseInfo() As WriteOffResponseInfo
        Get
            ' This response field is separate from ReturnFromWriteOffResponseInfo, so a write-off
            ' followed by a return from it leaves both responses stored.
            Return _WriteOffResponseInfo
        End Get
        Set(ByVal value As WriteOffResponseInfo)
            _WriteOffResponseInfo = value
        End Set
    End Property

    Public Property AppealPostponementRequestRequestInfo() As AppealPostponementRequestRequestInfo
        Get
            ' The doubled Request is part of the identifier; the property, its type and its field
            ' all carry it, while the response below has a single Request.
            Return _AppealPostponementRequestRequestInfo
        End Get
        Set(ByVal value As AppealPostponementRequestRequestInfo)
            _AppealPostponementRequestRequestInfo = value
        End Set
    End Property

    Public Property AppealPostponementRequestResponseInfo() As AppealPostponementRequestResponseInfo
        Get
            Return _AppealPostponementRequestResponseInfo
        End Get
        Set(ByVal value As AppealPostponementRequestResponseInfo)
            _AppealPostponementRequestResponseInfo = value
        End Set
    End Property
    Public Property AppealContestedRequestInfo() As AppealContestedRequestInfo
        Get
            ' The backing field is spelled _AppealContestedReqeustInfo. A search for
            ' _AppealContestedRequestInfo will not find where this value is held.
            Return _AppealContestedReqeustInfo
        End Get
        Set(ByVal value As AppealContestedRequestInfo)
            ' As with the write-off request, get and set both use the _AppealContestedReqeustInfo
            ' spelling, so they stay on the same slot.
            _AppealContestedReqeustInfo = value
        End Set
    End Property

    Public Property AppealContestedResponseInfo() As AppealContestedResponseInfo
        Get
            Return _AppealContestedResponseInfo
        End Get
        Set(ByVal value As AppealContestedResponseInfo)
            _AppealContestedResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' The request and response properties for this letter are cased differently,
    ''' NoticeOfRejectionLetterOut and NoticeOfRejectionletterOut. Both resolve regardless of
    ''' casing, so either spelling reaches them.
    ''' </summary>
    Public Property NoticeOfRejectionLetterOutRequestInfo() As NoticeOfRejectionletterOutRequestInfo
        Get
            ' Returns the rejection letter request; it is stored apart from the informal
            ' representation rejection letter pair further down.
            Return _NoticeOfRejectionletterOutRequestInfo
        End Get
        Set(ByVal value As NoticeOfRejectionletterOutRequestInfo)
            _NoticeOfRejectionletterOutRequestInfo = value
        End Set
    End Property

    Public Property NoticeOfRejectionletterOutResponseInfo() As NoticeOfRejectionletterOutResponseInfo
        Get
            Return _NoticeOfRejectionletterOutResponseInfo
        End Get
        Set(ByVal value As NoticeOfRejectionletterOutResponseInfo)
            _NoticeOfRejectionletterOutResponseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The formal and informal acceptance letters use separate properties. Assigning one does not
    ''' affect the other.
    ''' </summary>
    Public Property NoticeOfAcceptanceLetterOutRequestInfo() As NoticeOfAcceptanceLetterOutRequestInfo
        Get
            ' Returns the formal acceptance letter request; the informal letter slots below are
            ' neither read nor written here.
            Return _NoticeOfAcceptanceLetterOutRequestInfo
        End Get
        Set(ByVal value As NoticeOfAcceptanceLetterOutRequestInfo)
            _NoticeOfAcceptanceLetterOutRequestInfo = value
        End Set
    End Property

    Public Property NoticeOfAcceptanceLetterOutResponseInfo() As NoticeOfAcceptanceLetterOutResponseInfo
        Get
            Return _NoticeOfAcceptanceLetterOutResponseInfo
        End Get
        Set(ByVal value As NoticeOfAcceptanceLetterOutResponseInfo)
            _NoticeOfAcceptanceLetterOutResponseInfo = value
        End Set
    End Property
    Public Property NoticeOfAcceptanceLetterOutInformalRequestInfo() As NoticeOfAcceptanceLetterOutInformalRequestInfo
        Get
            ' The informal letter request is returned as stored and never falls back to the formal
            ' request when it is empty.
            Return _NoticeOfAcceptanceLetterOutInformalRequestInfo
        End Get
        Set(ByVal value As NoticeOfAcceptanceLetterOutInformalRequestInfo)
            _NoticeOfAcceptanceLetterOutInformalRequestInfo = value
        End Set
    End Property

    Public Property NoticeOfAcceptanceLetterOutInformalResponseInfo() As NoticeOfAcceptanceLetterOutInformalResponseInfo
        Get
            Return _NoticeOfAcceptanceLetterOutInformalResponseInfo
        End Get
        Set(ByVal value As NoticeOfAcceptanceLetterOutInformalResponseInfo)
            _NoticeOfAcceptanceLetterOutInformalResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' RemovephotoRequestInfo and RemovePhotoRequestInfo differ only in case, so the property and
    ''' its type share a name. Visual Basic allows this, and callers may write either casing.
    ''' </summary>
    Public Property RemovephotoRequestInfo() As RemovePhotoRequestInfo
        Get
            ' Returns the stored photo removal request; it does not read or clear the add-photo
            ' request.
            Return _RemovephotoRequestInfo
        End Get
        Set(ByVal value As RemovePhotoRequestInfo)
            _RemovephotoRequestInfo = value
        End Set
    End Property

    Public Property RemovePhotoResponseInfo() As RemovePhotoResponseInfo
        Get
            Return _RemovePhotoResponseInfo
        End Get
        Set(ByVal value As RemovePhotoResponseInfo)
            _RemovePhotoResponseInfo = value
        End Set
    End Property
    Public Property FinishStateRequestInfo() As FinishStateRequestInfo
        Get
            ' Returns the finish state request as stored; setting it does not reset any of the
            ' action slots above.
            Return _FinishStateRequestInfo
        End Get
        Set(ByVal value As FinishStateRequestInfo)
            _FinishStateRequestInfo = value
        End Set
    End Property
    Public Property FinishStateResponseInfo() As FinishStateResponseInfo
        Get
            ' The finish state response is replaced on each set and is not linked to any other
            ' response slot.
            Return _FinishStateResponseInfo
        End Get
        Set(ByVal value As FinishStateResponseInfo)
            _FinishStateResponseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The property begins NoticeOfrejection and its type NoticeOfRejection. Case is ignored, so
    ''' this compiles and callers may use either form.
    ''' </summary>
    Public Property NoticeOfrejectionLetterOutInformalRepresentationRequestInfo() As NoticeOfRejectionLetterOutInformalRepresentationRequestInfo
        Get
            ' Returns the informal representation rejection letter request; it is stored apart
            ' from the NoticeOfRejectionLetterOut pair above.
            Return _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo
        End Get
        Set(ByVal value As NoticeOfRejectionLetterOutInformalRepresentationRequestInfo)
            _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo = value
        End Set
    End Property

    Public Property NoticeOfrejectionLetterOutInformalRepresentationResponseInfo() As NoticeOfRejectionLetterOutInformalRepresentationResponseInfo
        Get
            Return _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo
        End Get
        Set(ByVal value As NoticeOfRejectionLetterOutInformalRepresentationResponseInfo)
            _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo = value
        End Set
    End Property
    Public Property StatementOfTruthLetterOutRequestInfo() As StatementOfTruthLetterOutRequestInfo
        Get
            ' Returns the statement of truth letter request as stored; the getter does not create
            ' one when none was set.
            Return _StatementOfTruthLetterOutRequestInfo
        End Get
        Set(ByVal value As StatementOfTruthLetterOutRequestInfo)
            _StatementOfTruthLetterOutRequestInfo = value
        End Set
    End Property
    Public Property StatementOfTruthLetterOutResponseInfo() As StatementOfTruthLetterOutResponseInfo
        Get
            Return _StatementOfTruthLetterOutResponseInfo
        End Get
        Set(ByVal value As StatementOfTruthLetterOutResponseInfo)
            _StatementOfTruthLetterOutResponseInfo = value
        End Set
    End Property

    Public Property AdjustBalanceRequestInfo() As AdjustBalanceRequestInfo
        Get
            ' Returns the last stored balance adjustment request; the payment and refund slots do
            ' not feed into it.
            Return _AdjustBalanceRequestInfo
        End Get
        Set(ByVal value As AdjustBalanceRequestInfo)
            _AdjustBalanceRequestInfo = value
        End Set
    End Property

    Public Property AdjustBalanceResponseInfo() As AdjustBalanceResponseInfo
        Get
            ' Each set replaces the adjustment response in full; the class keeps no history of
            ' earlier adjustment results.
            Return _AdjustBalanceResponseInfo
        End Get
        Set(ByVal value As AdjustBalanceResponseInfo)
            _AdjustBalanceResponseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Like every other pair in this class, these properties store and return the reference exactly
    ''' as given.
    ''' </summary>
    Public Property ConfigurableMarkRequestInfo() As ConfigurableMarkRequestInfo
        Get
            ' Returns the stored configurable mark request; it is not shared with any of the named
            ' Mark request slots above.
            Return _ConfigurableMarkRequestInfo
        End Get
        Set(ByVal value As ConfigurableMarkRequestInfo)
            _ConfigurableMarkRequestInfo = value
        End Set
    End Property

    Public Property ConfigurableMarkResponseInfo() As ConfigurableMarkResponseInfo
        Get
            ' Like the other response slots, this holds a single value, and the last set before a
            ' read decides what that read returns.
            Return _ConfigurableMarkResponseInfo
        End Get
        Set(ByVal value As ConfigurableMarkResponseInfo)
            _ConfigurableMarkResponseInfo = value
        End Set
    End Property
End Class

End Namespace
