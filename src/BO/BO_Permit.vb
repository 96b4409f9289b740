' Holds the per-operation state of a permit business object. For each permit action it keeps a
' request object and a response object, each behind a read/write property that stores or returns
' the field with no checks. The constructor pre-creates most response objects and some request
' objects, so callers can use them without a null check. The rest stay Nothing until a caller
' assigns them through their property. Alongside these pairs sit payment and organisation settings
' that start at their type defaults, one lock object common to all instances, and a flag used with
' the IDisposable contract.
Imports torriZa.Common.BusinessLogic

Namespace BO
Partial Public Class BO_Permit
	Implements IDisposable


	''' <summary>
	''' Declared Shared, so a single lock object exists for the whole class rather than one per
	''' instance, and synchronizing on it serializes work across every BO_Permit object at once. The
	''' initializer runs once when the class is first used, and nothing here reassigns it.
	''' </summary>
	Private Shared _PermitAddLock As New Object
	''' <summary>
	''' Fields come in request/response pairs per operation, and each pair is wrapped by a matching
	''' pair of public properties further down. For pay, only the response half is created by the
	''' constructor.
	''' </summary>
	Private _payPermitRequestInfo As payPermitRequestInfo
	Private _payPermitResponseInfo As payPermitResponseInfo
	''' <summary>
	''' The add request field is left Nothing by the constructor, while its response partner is
	''' created, so a caller must assign a request before reading it.
	''' </summary>
	Private _addPermitRequestInfo As addPermitRequestInfo
	Private _addPermitResponseInfo As addPermitResponseInfo
	Private _EditPermitRequestInfo As EditPermitRequestInfo
	Private _EditPermitResponseInfo As EditPermitResponseInfo
	Private _autoGeneratePermitNumberRequestInfo As AutoGeneratePermitNumberRequestInfo
	Private _autoGeneratePermitNumberResponseInfo As AutoGeneratePermitNumberResponseInfo
	Private _EditViewPermitRequestInfo As EditViewPermitRequestInfo
	Private _EditViewPermitResponseInfo As EditViewPermitResponseInfo
	''' <summary>
	''' For revoke, the response field is declared before the request field, but both are created in
	''' the constructor, so the declaration order has no effect.
	''' </summary>
	Private _revokeResponseInfo As RevokePermitResponseInfo
	Private _revokeRequestInfo As RevokePermitRequestInfo
	Private _PermitletterOutRequestInfo As PermitletterOutRequestInfo
	Private _PermitletterOutResponseInfo As PermitletterOutResponseInfo
	Private _PermitletterInRequestInfo As PermitLetterInRequestInfo
	Private _PermitletterInResponseInfo As PermitLetterInResponseInfo
	''' <summary>
	''' The cancel pair uses ticket-named types and is one of the two pairs the constructor never
	''' creates, so both start as Nothing.
	''' </summary>
	Private _cancelRequestInfo As cancelTicketRequestInfo
	Private _cancelResponseInfo As cancelTicketResponseInfo
	Private _PrintPermitletterRequestInfo As PrintPermitletterRequestInfo
	Private _PrintPermitletterResponseInfo As PrintPermitletterResponseInfo
	Private _IssuePermitFromWaitingListRequestInfo As IssuePermitFromWaitingListRequestInfo
	Private _IssuePermitFromWaitingListResponseInfo As IssuePermitFromWaitingListResponseInfo
	Private _RenewPermitRequestInfo As RenewPermitRequestInfo
	Private _RenewPermitResponseInfo As RenewPermitResponseInfo
	Private _RefundPermitPaymentRequestInfo As RefundPermitPaymentRequestInfo
	Private _RefundPermitPaymentResponseInfo As RefundPermitPaymentResponseInfo
	Private _ReissuePermitRequestInfo As ReissuePermitRequestInfo
	Private _ReissuePermitResponseInfo As ReissuePermitResponseInfo
	Private _EditViewScratchCardPermitRequestInfo As EditViewScratchCardPermitRequestInfo
	Private _EditViewScratchCardPermitResponseInfo As EditViewScratchCardPermitResponseInfo
	Private _ReturnScratchCardBooksRequestInfo As ReturnScratchCardBooksRequestInfo
	Private _ReturnScratchCardBooksResponseInfo As ReturnScratchCardBooksResponseInfo
	Private _RevokePermitScratchCardBooksRequestInfo As RevokePermitScratchCardBooksRequestInfo
	Private _RevokePermitScratchCardBooksResponseInfo As RevokePermitScratchCardBooksResponseInfo
	''' <summary>
	''' From here through the organisation ID, the fields hold payment-processor and account
	''' settings. The constructor assigns none of them, so the Integer fields start at 0 and the
	''' String fields at Nothing until something sets them.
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
	''' These two are Integers, unlike the string settings around them, so an unset value reads as 0
	''' instead of Nothing.
	''' </summary>
	Private _intVerificationTimeout As Integer
	Private _intSmallestUnit As Integer
	Private _intOrganisationID As Integer
	''' <summary>
	''' The three password strings are private and no property declared in this class exposes them,
	''' so only code inside BO_Permit can read or change them.
	''' </summary>
	Private _nvrebatePassword As String
	Private _nvnormalPassword As String
	Private _nvrefundPassword As String
	''' <summary>
	''' This pair follows the same pattern as the earlier pairs. The constructor creates only its
	''' response object, so the request property returns Nothing until assigned.
	''' </summary>
	Private _AssociateSuspendedPaymentForPermitRequestInfo As AssociateSuspendedPaymentForPermitRequestInfo
	Private _AssociateSuspendedPaymentForPermitResponseInfo As AssociateSuspendedPaymentForPermitResponseInfo
	''' <summary>
	''' Both halves of the balance-adjustment, receipt and fixed-charge pairs below are created in
	''' the constructor.
	''' </summary>
	Private _AdjustPermitBalanceRequestInfo As AdjustPermitBalanceRequestInfo
	Private _AdjustPermitBalanceResponseInfo As AdjustPermitBalanceResponseInfo
	Private _AddPermitReceiptRequestInfo As AddPermitReceiptRequestInfo
	Private _AddPermitReceiptResponseInfo As AddPermitReceiptResponseInfo
	Private _AddFixedAdjustChargePermitRequestInfo As AddFixedAdjustChargePermitRequestInfo
	Private _AddFixedAdjustChargePermitResponseInfo As AddFixedAdjustChargePermitResponseInfo
	''' <summary>
	''' Neither grace-period object is created by the constructor, so both matching properties
	''' return Nothing until a caller assigns them.
	''' </summary>
	Private _EditPermitGracePeriodRequestInfo As EditPermitGracePeriodRequestInfo
	Private _EditPermitGracePeriodResponseInfo As EditPermitGracePeriodResponseInfo

	''' <summary>
	''' Pre-creates objects so callers can fill or read them straight away. The pay, add, edit,
	''' cancel, reissue-request, scratch-card-request, suspended-payment-request and grace-period
	''' fields are not touched here and stay Nothing. The scalar settings are also untouched and
	''' keep their defaults.
	''' </summary>
	Public Sub New()
		' The pay, add and edit operations get only their response object here. Their request
		' objects must come from the caller.
		_payPermitResponseInfo = New payPermitResponseInfo
		_addPermitResponseInfo = New addPermitResponseInfo
		_EditPermitResponseInfo = New EditPermitResponseInfo
		' Automatic numbering, edit-view, revoke, the two letter operations, printing, the waiting
		' list, renewal and refund all get both halves created here.
		_autoGeneratePermitNumberRequestInfo = New AutoGeneratePermitNumberRequestInfo
		_autoGeneratePermitNumberResponseInfo = New AutoGeneratePermitNumberResponseInfo
		_EditViewPermitRequestInfo = New EditViewPermitRequestInfo
		_EditViewPermitResponseInfo = New EditViewPermitResponseInfo
		_revokeRequestInfo = New RevokePermitRequestInfo
		_revokeResponseInfo = New RevokePermitResponseInfo
		_PermitletterOutRequestInfo = New PermitletterOutRequestInfo
		_PermitletterOutResponseInfo = New PermitletterOutResponseInfo
		' Goes through the property setter rather than the field. Because that setter only assigns
		' the field, the result is the same as the neighbouring field assignments.
		PermitletterInRequestInfo = New PermitLetterInRequestInfo
		_PermitletterInResponseInfo = New PermitLetterInResponseInfo
		_PrintPermitletterRequestInfo = New PrintPermitletterRequestInfo
		_PrintPermitletterResponseInfo = New PrintPermitletterResponseInfo
		_IssuePermitFromWaitingListRequestInfo = New IssuePermitFromWaitingListRequestInfo
		_IssuePermitFromWaitingListResponseInfo = New IssuePermitFromWaitingListResponseInfo
		_RenewPermitRequestInfo = New RenewPermitRequestInfo
		_RenewPermitResponseInfo = New RenewPermitResponseInfo
		_RefundPermitPaymentRequestInfo = New RefundPermitPaymentRequestInfo
		_RefundPermitPaymentResponseInfo = New RefundPermitPaymentResponseInfo
		' From reissue through the suspended-payment pair, only the response half is created. The
		' matching request fields stay Nothing until set through their properties.
		_ReissuePermitResponseInfo = New ReissuePermitResponseInfo
		_EditViewScratchCardPermitResponseInfo = New EditViewScratchCardPermitResponseInfo
		_ReturnScratchCardBooksResponseInfo = New ReturnScratchCardBooksResponseInfo
		_RevokePermitScratchCardBooksResponseInfo = New RevokePermitScratchCardBooksResponseInfo
		_AssociateSuspendedPaymentForPermitResponseInfo = New AssociateSuspendedPaymentForPermitResponseInfo
		' Both halves of the balance-adjustment, receipt and fixed-charge pairs are created, which
		' closes the constructor.
		_AdjustPermitBalanceRequestInfo = New AdjustPermitBalanceRequestInfo
		_AdjustPermitBalanceResponseInfo = New AdjustPermitBalanceResponseInfo
		_AddPermitReceiptRequestInfo = New AddPermitReceiptRequestInfo
		_AddPermitReceiptResponseInfo = New AddPermitReceiptResponseInfo
		_AddFixedAdjustChargePermitRequestInfo = New AddFixedAdjustChargePermitRequestInfo
		_AddFixedAdjustChargePermitResponseInfo = New AddFixedAdjustChargePermitResponseInfo
	End Sub

	''' <summary>
	''' Like every property in this class, the getter returns the stored field as is. The setter
	''' overwrites it with no validation, so assigning Nothing clears the slot.
	''' </summary>
	Public Property payPermitResponseInfo() As payPermitResponseInfo
		Get
			Return _payPermitResponseInfo
		End Get
		Set(ByVal value As payPermitResponseInfo)
			_payPermitResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' Returns Nothing unless a caller has assigned a request, since the constructor does not
	''' create one.
	''' </summary>
	Public Property payPermitRequestInfo() As payPermitRequestInfo
		Get
			Return _payPermitRequestInfo
		End Get
		Set(ByVal Value As payPermitRequestInfo)
			_payPermitRequestInfo = Value
		End Set
	End Property

	''' <summary>
	''' The add pair follows the same plain get/set shape as the pay pair, with no cross-checks
	''' between request and response.
	''' </summary>
	Public Property addPermitResponseInfo() As addPermitResponseInfo
		Get
			Return _addPermitResponseInfo
		End Get
		Set(ByVal value As addPermitResponseInfo)
			_addPermitResponseInfo = value
		End Set
	End Property

	Public Property addPermitRequestInfo() As addPermitRequestInfo
		Get
			Return _addPermitRequestInfo
		End Get
		Set(ByVal value As addPermitRequestInfo)
			_addPermitRequestInfo = value
		End Set
	End Property

	''' <summary>
	''' The response is created by the constructor, but the request read by the property below is
	''' not.
	''' </summary>
	Public Property EditPermitResponseInfo() As EditPermitResponseInfo
		Get
			Return _EditPermitResponseInfo
		End Get
		Set(ByVal value As EditPermitResponseInfo)
			_EditPermitResponseInfo = value
		End Set
	End Property

	Public Property EditPermitRequestInfo() As EditPermitRequestInfo
		Get
			Return _EditPermitRequestInfo
		End Get
		Set(ByVal value As EditPermitRequestInfo)
			_EditPermitRequestInfo = value
		End Set
	End Property

	''' <summary>
	''' The property name is capitalized differently from its lowercase backing field, but it reads
	''' and writes that same field. Both halves start as fresh objects.
	''' </summary>
	Public Property AutoGeneratePermitNumberResponseInfo() As AutoGeneratePermitNumberResponseInfo
		Get
			Return _autoGeneratePermitNumberResponseInfo
		End Get
		Set(ByVal value As AutoGeneratePermitNumberResponseInfo)
			_autoGeneratePermitNumberResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' Starts with a constructor-created object, so reading it before any assignment returns an
	''' empty request rather than Nothing.
	''' </summary>
	Public Property AutoGeneratePermitNumberRequestInfo() As AutoGeneratePermitNumberRequestInfo
		Get
			Return _autoGeneratePermitNumberRequestInfo
		End Get
		Set(ByVal value As AutoGeneratePermitNumberRequestInfo)
			_autoGeneratePermitNumberRequestInfo = value
		End Set
	End Property

	Public Property EditViewPermitResponseInfo() As EditViewPermitResponseInfo
		Get
			Return _EditViewPermitResponseInfo
		End Get
		Set(ByVal value As EditViewPermitResponseInfo)
			_EditViewPermitResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' Both edit-view objects exist from construction. Replacing one through its setter does not
	''' replace the other.
	''' </summary>
	Public Property EditViewPermitRequestInfo() As EditViewPermitRequestInfo
		Get
			Return _EditViewPermitRequestInfo
		End Get
		Set(ByVal value As EditViewPermitRequestInfo)
			_EditViewPermitRequestInfo = value
		End Set
	End Property

	''' <summary>
	''' The property is named revoke while its type is named RevokePermit. It stores and returns the
	''' same field the constructor filled.
	''' </summary>
	Public Property revokeRequestInfo() As RevokePermitRequestInfo
		Get
			Return _revokeRequestInfo
		End Get
		Set(ByVal Value As RevokePermitRequestInfo)
			_revokeRequestInfo = Value
		End Set
	End Property
	Public Property revokeResponseInfo() As RevokePermitResponseInfo
		Get
			Return _revokeResponseInfo
		End Get
		Set(ByVal Value As RevokePermitResponseInfo)
			_revokeResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' Both letter-out objects are created by the constructor, so either property can be read
	''' without a prior assignment.
	''' </summary>
	Public Property PermitletterOutRequestInfo() As PermitletterOutRequestInfo
		Get
			Return _PermitletterOutRequestInfo
		End Get
		Set(ByVal value As PermitletterOutRequestInfo)
			_PermitletterOutRequestInfo = value
		End Set
	End Property

	''' <summary>
	''' The property name differs in case from its type and field names. It still wraps the same
	''' letter-out response field.
	''' </summary>
	Public Property PermitLetterOutResponseInfo() As PermitletterOutResponseInfo
		Get
			Return _PermitletterOutResponseInfo
		End Get
		Set(ByVal Value As PermitletterOutResponseInfo)
			_PermitletterOutResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' This is the setter the constructor calls directly to create the initial letter-in request.
	''' </summary>
	Public Property PermitletterInRequestInfo() As PermitLetterInRequestInfo
		Get
			Return _PermitletterInRequestInfo
		End Get
		Set(ByVal value As PermitLetterInRequestInfo)
			_PermitletterInRequestInfo = value
		End Set
	End Property

	Public Property PermitletterInResponseInfo() As PermitLetterInResponseInfo
		Get
			Return _PermitletterInResponseInfo
		End Get
		Set(ByVal Value As PermitLetterInResponseInfo)
			_PermitletterInResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' Because neither cancel object is created at construction, both getters return Nothing until
	''' a caller sets them.
	''' </summary>
	Public Property cancelRequestInfo() As cancelTicketRequestInfo
		Get
			Return _cancelRequestInfo
		End Get
		Set(ByVal value As cancelTicketRequestInfo)
			_cancelRequestInfo = value
		End Set
	End Property
	Public Property cancelResponseInfo() As cancelTicketResponseInfo
		Get
			Return _cancelResponseInfo
		End Get
		Set(ByVal value As cancelTicketResponseInfo)
			_cancelResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' Both print objects are created by the constructor. The response property below spells its
	''' name with a capital L, but it still wraps the same field.
	''' </summary>
	Public Property PrintPermitletterRequestInfo() As PrintPermitletterRequestInfo
		Get
			Return _PrintPermitletterRequestInfo
		End Get
		Set(ByVal value As PrintPermitletterRequestInfo)
			_PrintPermitletterRequestInfo = value
		End Set
	End Property

	Public Property PrintPermitLetterResponseInfo() As PrintPermitletterResponseInfo
		Get
			Return _PrintPermitletterResponseInfo
		End Get
		Set(ByVal Value As PrintPermitletterResponseInfo)
			_PrintPermitletterResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' Both waiting-list objects exist from construction. The setter swaps in a caller's object
	''' without checking or merging its contents.
	''' </summary>
	Public Property IssuePermitFromWaitingListRequestInfo() As IssuePermitFromWaitingListRequestInfo
		Get
			Return _IssuePermitFromWaitingListRequestInfo
		End Get
		Set(ByVal Value As IssuePermitFromWaitingListRequestInfo)
			_IssuePermitFromWaitingListRequestInfo = Value
		End Set
	End Property
	Public Property IssuePermitFromWaitingListResponseInfo() As IssuePermitFromWaitingListResponseInfo
		Get
			Return _IssuePermitFromWaitingListResponseInfo
		End Get
		Set(ByVal Value As IssuePermitFromWaitingListResponseInfo)
			_IssuePermitFromWaitingListResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' Both renewal objects are created by the constructor, so they are available immediately after
	''' New.
	''' </summary>
	Public Property RenewPermitRequestInfo() As RenewPermitRequestInfo
		Get
			Return _RenewPermitRequestInfo
		End Get
		Set(ByVal Value As RenewPermitRequestInfo)
			_RenewPermitRequestInfo = Value
		End Set
	End Property
	Public Property RenewPermitResponseInfo() As RenewPermitResponseInfo
		Get
			Return _RenewPermitResponseInfo
		End Get
		Set(ByVal Value As RenewPermitResponseInfo)
			_RenewPermitResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' The property is named RefundPaymentPermit while its field and type say RefundPermitPayment.
	''' It is the same value under a reordered name.
	''' </summary>
	Public Property RefundPaymentPermitResponseInfo() As RefundPermitPaymentResponseInfo
		Get
			Return _RefundPermitPaymentResponseInfo
		End Get
		Set(ByVal Value As RefundPermitPaymentResponseInfo)
			_RefundPermitPaymentResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' This request is created in the constructor, so the getter returns an object even before a
	''' caller assigns one.
	''' </summary>
	Public Property RefundPaymentPermitRequestInfo() As RefundPermitPaymentRequestInfo
		Get
			Return _RefundPermitPaymentRequestInfo
		End Get
		Set(ByVal Value As RefundPermitPaymentRequestInfo)
			_RefundPermitPaymentRequestInfo = Value
		End Set
	End Property

	''' <summary>
	''' Only the response half of the reissue pair is created by the constructor. This getter
	''' returns Nothing until assigned.
	''' </summary>
	Public Property ReissuePermitRequestInfo() As ReissuePermitRequestInfo
		Get
			Return _ReissuePermitRequestInfo
		End Get
		Set(ByVal Value As ReissuePermitRequestInfo)
			_ReissuePermitRequestInfo = Value
		End Set
	End Property

	Public Property ReissuePermitResponseInfo() As ReissuePermitResponseInfo
		Get
			Return _ReissuePermitResponseInfo
		End Get
		Set(ByVal Value As ReissuePermitResponseInfo)
			_ReissuePermitResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' Only the response half of the scratch-card edit-view pair is created at construction. This
	''' request starts as Nothing.
	''' </summary>
	Public Property EditViewScratchCardPermitRequestInfo() As EditViewScratchCardPermitRequestInfo
		Get
			Return _EditViewScratchCardPermitRequestInfo
		End Get
		Set(ByVal value As EditViewScratchCardPermitRequestInfo)
			_EditViewScratchCardPermitRequestInfo = value
		End Set
	End Property

	Public Property EditViewScratchCardPermitResponseInfo() As EditViewScratchCardPermitResponseInfo
		Get
			Return _EditViewScratchCardPermitResponseInfo
		End Get
		Set(ByVal value As EditViewScratchCardPermitResponseInfo)
			_EditViewScratchCardPermitResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' Only the response half of the scratch-card return pair is created at construction. This
	''' request starts as Nothing.
	''' </summary>
	Public Property ReturnScratchCardBooksRequestInfo() As ReturnScratchCardBooksRequestInfo
		Get
			Return _ReturnScratchCardBooksRequestInfo
		End Get
		Set(ByVal value As ReturnScratchCardBooksRequestInfo)
			_ReturnScratchCardBooksRequestInfo = value
		End Set
	End Property

	Public Property ReturnScratchCardBooksResponseInfo() As ReturnScratchCardBooksResponseInfo
		Get
			Return _ReturnScratchCardBooksResponseInfo
		End Get
		Set(ByVal value As ReturnScratchCardBooksResponseInfo)
			_ReturnScratchCardBooksResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' Only the response half of the scratch-card revoke pair is created at construction. This
	''' request starts as Nothing.
	''' </summary>
	Public Property RevokePermitScratchCardBooksRequestInfo() As RevokePermitScratchCardBooksRequestInfo
		Get
			Return _RevokePermitScratchCardBooksRequestInfo
		End Get
		Set(ByVal value As RevokePermitScratchCardBooksRequestInfo)
			_RevokePermitScratchCardBooksRequestInfo = value
		End Set
	End Property

	Public Property RevokePermitScratchCardBooksResponseInfo() As RevokePermitScratchCardBooksResponseInfo
		Get
			Return _RevokePermitScratchCardBooksResponseInfo
		End Get
		Set(ByVal value As RevokePermitScratchCardBooksResponseInfo)
			_RevokePermitScratchCardBooksResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' Returns Nothing until assigned, since the constructor creates only the response half of the
	''' suspended-payment pair.
	''' </summary>
	Public Property AssociateSuspendedPaymentForPermitRequestInfo() As AssociateSuspendedPaymentForPermitRequestInfo
		Get
			Return _AssociateSuspendedPaymentForPermitRequestInfo
		End Get
		Set(ByVal value As AssociateSuspendedPaymentForPermitRequestInfo)
			_AssociateSuspendedPaymentForPermitRequestInfo = value
		End Set
	End Property

	Public Property AssociateSuspendedPaymentForPermitResponseInfo() As AssociateSuspendedPaymentForPermitResponseInfo
		Get
			Return _AssociateSuspendedPaymentForPermitResponseInfo
		End Get
		Set(ByVal value As AssociateSuspendedPaymentForPermitResponseInfo)
			_AssociateSuspendedPaymentForPermitResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' Both balance-adjustment objects exist from construction, so reading either one first yields
	''' a fresh object.
	''' </summary>
	Public Property AdjustPermitBalanceRequestInfo() As AdjustPermitBalanceRequestInfo
		Get
			Return _AdjustPermitBalanceRequestInfo
		End Get
		Set(ByVal Value As AdjustPermitBalanceRequestInfo)
			_AdjustPermitBalanceRequestInfo = Value
		End Set
	End Property

	Public Property AdjustPermitBalanceResponseInfo() As AdjustPermitBalanceResponseInfo
		Get
			Return _AdjustPermitBalanceResponseInfo
		End Get
		Set(ByVal Value As AdjustPermitBalanceResponseInfo)
			_AdjustPermitBalanceResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' Both receipt objects are created by the constructor, so neither getter returns Nothing on a
	''' new instance.
	''' </summary>
	Public Property AddPermitReceiptRequestInfo() As AddPermitReceiptRequestInfo
		Get
			Return _AddPermitReceiptRequestInfo
		End Get
		Set(ByVal Value As AddPermitReceiptRequestInfo)
			_AddPermitReceiptRequestInfo = Value
		End Set
	End Property

	Public Property AddPermitReceiptResponseInfo() As AddPermitReceiptResponseInfo
		Get
			Return _AddPermitReceiptResponseInfo
		End Get
		Set(ByVal Value As AddPermitReceiptResponseInfo)
			_AddPermitReceiptResponseInfo = Value
		End Set
	End Property

	''' <summary>
	''' Neither grace-period object is created at construction. Callers must assign the request, and
	''' the response starts as Nothing too.
	''' </summary>
	Public Property EditPermitGracePeriodRequestInfo() As EditPermitGracePeriodRequestInfo
		Get
			Return _EditPermitGracePeriodRequestInfo
		End Get
		Set(ByVal value As EditPermitGracePeriodRequestInfo)
			_EditPermitGracePeriodRequestInfo = value
		End Set
	End Property

	Public Property EditPermitGracePeriodResponseInfo() As EditPermitGracePeriodResponseInfo
		Get
			Return _EditPermitGracePeriodResponseInfo
		End Get
		Set(ByVal value As EditPermitGracePeriodResponseInfo)
			_EditPermitGracePeriodResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' Both fixed-charge objects are created by the constructor, so these properties are usable
	''' immediately after New.
	''' </summary>
	Public Property AddFixedAdjustChargePermitRequestInfo() As AddFixedAdjustChargePermitRequestInfo
		Get
			Return _AddFixedAdjustChargePermitRequestInfo
		End Get
		Set(ByVal value As AddFixedAdjustChargePermitRequestInfo)
			_AddFixedAdjustChargePermitRequestInfo = value
		End Set
	End Property

	Public Property AddFixedAdjustChargePermitResponseInfo() As AddFixedAdjustChargePermitResponseInfo
		Get
			Return _AddFixedAdjustChargePermitResponseInfo
		End Get
		Set(ByVal value As AddFixedAdjustChargePermitResponseInfo)
			_AddFixedAdjustChargePermitResponseInfo = value
		End Set
	End Property

	''' <summary>
	''' An instance field that starts False, so each BO_Permit object tracks its own disposal state,
	''' separately from the Shared lock.
	''' </summary>
	Private disposedValue As Boolean = False        ' To detect redundant calls

End Class
End Namespace
