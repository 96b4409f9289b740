''' <summary>Listing of the supported credit card types:</summary>
Public Enum CreditCardTypes
    ''' <summary>
    ''' Unknown is 0, the default of an unset Integer or enum, so an unassigned card type reads as
    ''' Unknown.
    ''' </summary>
    Unknown = 0
    Visa = 1
    Mastercard = 2
    AmericanExp = 3
    CreditSpare1 = 4
    CreditSpare2 = 5
    CreditSpare3 = 6
End Enum
