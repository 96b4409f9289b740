''' <summary>Listing of the supported coin types:</summary>
Public Enum CoinType
    ''' <summary>AED 0.25</summary>
    quarterNewAED = 0
    ''' <summary>AED 0.25</summary>
    quarterOldAED = 1
    ''' <summary>AED 0.50</summary>
    halfNewAED = 2
    ''' <summary>AED 0.50</summary>
    halfOldAED = 3
    ''' <summary>AED 1.00</summary>
    newAED = 4
    ''' <summary>AED 1.00</summary>
    oldAED = 5
End Enum
