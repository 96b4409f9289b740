''' <summary>Listing of the supported Tariff types:</summary>
Public Enum TariffTypes
    ''' <summary>
    ''' Standard is 0, so an unset tariff reads as Standard rather than as a missing value.
    ''' </summary>
    Standard = 0
    Premium = 1
    Spare1 = 2
    Spare2 = 3
    Spare3 = 4
    Spare4 = 5
    Spare5 = 6
End Enum
