''' <summary>Listing of the supported payment types:</summary>
Public Enum PaymentTypes
    ''' <summary>
    ''' Unknown is 0, the default of an unset Integer or enum, so an unassigned payment type reads
    ''' as Unknown.
    ''' </summary>
    Unknown = 0
    Cash = 1
    CreditCard = 2
    DebitCard = 3
    PrepayCard = 4
    RechargableCard = 5
End Enum
