''' <summary>Listing of the supported operating modes:</summary>
Public Enum StatusTypes
    ''' <summary>The Permit machine is operating normally</summary>
    Good = 0
    ''' <summary>The Permit machine has requested a service</summary>
    OutOfService = 1
    ''' <summary>
    ''' Values run 0 to 8 without gaps. A .NET enum accepts any Integer, so a value read from
    ''' outside that range still converts and must be checked separately.
    ''' </summary>
    OutOfCommunication = 2
    ''' <summary>The Cash Box is nearly full and needs emptying</summary>
    CashBoxNearlyFull = 3
    ''' <summary>The Cash Box is full and cash can no longer be accepted</summary>
    CashBoxFull = 4
    ''' <summary>The coin acceptor has jamed and the machine cannot accept cash.</summary>
    CoinJam = 5
    ''' <summary>The Receipt printer has jammed and the machine will not be able to issue receipts or produce any log reports.</summary>
    PaperJam = 6
    ''' <summary>The Receipt printer is low on paper and needs re-supplying,</summary>
    PaperLow = 7
    ''' <summary>The Receipt printer is has run out out of paper and no longer as able to issue receipts or record entries to the log</summary>
    PaperOut = 8
End Enum
