' Provides lookup data for a card-payment integration: a shared table mapping numeric response
' codes to readable messages, plus enums for card scheme, currency, APACS message type and
' version. The table is filled once by the shared constructor, which the runtime runs before the
' first access to any shared member, and nothing here changes it afterwards. Codes from 9000 up
' describe authentication, request-validation and processor errors. Codes in the 2000s describe
' the transaction result reported by the acquirer.
Imports torriZa.Constants
Imports torriZa.Entities.Business
Namespace PayservePaymentIntegration
Public NotInheritable Class PayServeEnums

    ''' <summary>
    ''' Typed as the non-generic IDictionary, so keys are Objects and a lookup must use a boxed
    ''' Integer such as 9004. A Long or the string "9004" is a different key type, and the indexer
    ''' returns Nothing for it, as it does for any code that was never added. A Nothing key throws.
    ''' </summary>
    Public Shared ResponseCodeMessages As IDictionary

    ''' <summary>
    ''' Runs once per AppDomain before first use. Add throws on a duplicate key, and inside a shared
    ''' constructor that surfaces as TypeInitializationException on every later access to the class,
    ''' so each code must stay unique.
    ''' </summary>
    Shared Sub New()
        ResponseCodeMessages = New Dictionary(Of Integer, String)

        ' 9000–9006 are authentication and availability failures raised before the request is
        ' processed.
        ResponseCodeMessages.Add(9000, "Generic error - The payment processor is unavailable at present. Please try again later. If this problem persists please contact your system administrator quoting this error.")
        ResponseCodeMessages.Add(9001, "Authentication object is not initialised.")
        ResponseCodeMessages.Add(9002, "LogonID not supplied.")
        ResponseCodeMessages.Add(9003, "Authentication key not supplied.")
        ResponseCodeMessages.Add(9004, "Authentication Failed.")
        ResponseCodeMessages.Add(9005, "Request cannot be read (probable SOAP packet incorrect format.")
        ResponseCodeMessages.Add(9006, "Merchant not authorised.")
        ' 9201–9218 are request-validation failures. 9216–9218 narrow down card-number problems,
        ' such as a failed Luhn check or a length outside 14–19 digits.
        ResponseCodeMessages.Add(9201, "Incorrect transaction flag.")
        ResponseCodeMessages.Add(9202, "Unsupported currency code.")
        ResponseCodeMessages.Add(9203, "Incorrect scheme type.")
        ResponseCodeMessages.Add(9204, "Incorrect version format in the request packet.")
        ResponseCodeMessages.Add(9205, "Transaction element not present or empty.")
        ResponseCodeMessages.Add(9206, "Card details element not present or empty.")
        ResponseCodeMessages.Add(9207, "Card Number value not present or empty.")
        ResponseCodeMessages.Add(9208, "Card Expiry Date value not present or empty.")
        ResponseCodeMessages.Add(9209, "Transaction Amount not present or empty.")
        ResponseCodeMessages.Add(9210, "Transaction APACS Message Type value not present or empty.")
        ResponseCodeMessages.Add(9211, "Transaction Date not present or empty.")
        ResponseCodeMessages.Add(9212, "Transaction Date not in proper format.")
        ResponseCodeMessages.Add(9213, "AVS Address Numerics not present or empty.")
        ResponseCodeMessages.Add(9214, "AVS PostCode Numerics not present or empty.")
        ResponseCodeMessages.Add(9215, "Transaction Amount is zero.")
        ResponseCodeMessages.Add(9216, "Card Details not valid.")
        ResponseCodeMessages.Add(9217, "Card Details not valid (Luhn check failed).")
        ResponseCodeMessages.Add(9218, "Card Details not valid (Credit Card Number length less then 14 or over 19 digits).")
        ResponseCodeMessages.Add(9401, "Response processing error.")

        ' 9600, 9602 and 9603 share the same text, so the message alone can't tell them apart and
        ' the code has to be kept alongside it.
        ResponseCodeMessages.Add(9600, "Generic error.")
        ResponseCodeMessages.Add(9601, "Malformed response packed.")
        ResponseCodeMessages.Add(9602, "Generic error.")
        ResponseCodeMessages.Add(9603, "Generic error.")
        ResponseCodeMessages.Add(9604, "Generic error - Internal connection difficulties.")
        ResponseCodeMessages.Add(9605, "Generic error - Merchant config not complete.")

        'Response Codes
        ResponseCodeMessages.Add(2000, "Accepted – Transaction has been authorised.")
        ' From 2000 (added just above) the codes are transaction results, and only 2000 reports an
        ' authorised payment. The list has gaps, for example 2004 and 2008, and those look up as
        ' Nothing.
        ResponseCodeMessages.Add(2001, "Referral - Transaction has been referred by the acquirer.")
        ResponseCodeMessages.Add(2002, "Declined - Transaction has been declined by the acquirer.")
        ResponseCodeMessages.Add(2003, "Retain Card - Merchant to retain the card.")
        ResponseCodeMessages.Add(2005, "Bad Card Data - Acquirer could not read the card details.")
        ResponseCodeMessages.Add(2006, "Exipred - The card has expired.")
        ResponseCodeMessages.Add(2007, "Bad APACS Message Type - Transaction flag combination resulted in an invalid APACS message number.")
        ResponseCodeMessages.Add(2010, "Bad PKT2 - Bad response packet from acquirer.")
        ResponseCodeMessages.Add(2011, "Data Short - Insufficient data returned from acquirer.")
        ResponseCodeMessages.Add(2012, "Terminal Id Mismatch - Terminal ID not recognised by acquirer.")
        ResponseCodeMessages.Add(2013, "Acquirer Problem - Acquirer failed to authorise transaction.")
        ResponseCodeMessages.Add(2015, "Invalid Merchant - Acquirer did not recognise the merchant ID.")
        ResponseCodeMessages.Add(2016, "Bad Amount - The amount is not valid.")
        ResponseCodeMessages.Add(2028, "Merchant Not Configured - Merchant not configured for that card scheme.")
        ResponseCodeMessages.Add(2030, "Bad Command Number - Merchant sent a bad command number.")
        ResponseCodeMessages.Add(2031, "Packet Bad Format - Command packet has formatting error(s).")
        ResponseCodeMessages.Add(2034, "Packet Bad Flags - The combination of transaction flags are invalid.")
        ResponseCodeMessages.Add(2041, "Amount Bad - The transaction amount is too large.")
        ResponseCodeMessages.Add(2042, "Expiry Date Not Numeric - The expiry date contains non-numeric characters.")
        ResponseCodeMessages.Add(2043, "Expiry Date Bad Month - The month part of the expiry date is invalid.")
        ResponseCodeMessages.Add(2044, "Expiry Date Too Long - The expiry date contains too many characters.")
        ResponseCodeMessages.Add(2045, "Issue Number Not Numeric - The issue number contains non-numeric characters.")
        ResponseCodeMessages.Add(2046, "Issue Number Too Long - The issue number contains too many characters.")
        ResponseCodeMessages.Add(2047, "Issue Number Bad - The issue number supplied is zero, which is invalid.")
        ResponseCodeMessages.Add(2048, "Start Date Too Long - The start date contains too many characters.")
        ResponseCodeMessages.Add(2049, "Start Date Not Numeric - The start date contains non-numeric characters.")
        ResponseCodeMessages.Add(2050, "Start Date Bad Month - The month part of the start date is invalid.")
        ResponseCodeMessages.Add(2052, "Service Code Not Numeric - The service codes in the swipe track contain non-numeric characters.")
        ResponseCodeMessages.Add(2053, "Transaction Date Out of Range - Part of the transaction date is invalid.")
        ResponseCodeMessages.Add(2054, "Transaction Date Bad - The transaction date could not be converted from a string to a date.")
        ResponseCodeMessages.Add(2056, "Track2 Insufficient Data - Insufficient characters after the expiry date in the card swipe track.")
        ResponseCodeMessages.Add(2057, "Track2 Parity - Parity error detected when converting swipe track data.")
        ResponseCodeMessages.Add(2058, "Track2 LRC Fail - The Longitudinal Redundancy Check (LRC) failed when converting swipe track data.")
        ResponseCodeMessages.Add(2059, "Track2 Start Sent - There is a problem with the swipe track start sentinel.")
        ResponseCodeMessages.Add(2060, "Track2 End Sent - There is a problem with the swipe track end sentinel.")
        ResponseCodeMessages.Add(2061, "Track2 Field Separator Not Found - A swipe track field separator was not found.")
        ResponseCodeMessages.Add(2062, "Sort Code Bad - The bank sort code is < 0 or greater than 999999.")
        ResponseCodeMessages.Add(2063, "Account Number Bad - The account number is less than 6 or greater than 10 characters.")
        ResponseCodeMessages.Add(2065, "Issue Number Wrong Length - The issue number is the wrong number of characters.")
        ResponseCodeMessages.Add(2070, "APACS Error - Login Invalid - Internal Error.")
        ResponseCodeMessages.Add(2071, "Currency Unsupported - Merchant is not configured for that currency.")
        ResponseCodeMessages.Add(2080, "Card Number is too short.")
        ResponseCodeMessages.Add(2081, "Scheme Unsupported - Merchant is not configured for this card scheme type.")
        ResponseCodeMessages.Add(2082, "Not Yet Valid - The card is not yet valid (start date not reached).")
        ResponseCodeMessages.Add(2083, "Scheme Invalid - The card scheme has not been recognised.")
        ResponseCodeMessages.Add(2084, "Card Number Wrong Length - The Card Number is not of the correct length for the card scheme.")
        ResponseCodeMessages.Add(2087, "Expiry Invalid- The Expiry is invalid as it is more than 20 years in the future, relative to the server time.")
        ResponseCodeMessages.Add(2088, "Card Number Not Numeric - The card number is not numeric.")
        ResponseCodeMessages.Add(2089, "Card Number Bad Luhn - The PAN Luhn check failed.")
        ResponseCodeMessages.Add(2090, "Sort Code Not Found - The sort code was not found.")
        ResponseCodeMessages.Add(2092, "Scheme Type Wrong - The card IIN does not match the scheme type supplied.")
        ResponseCodeMessages.Add(2093, "Start Date Missing - The card scheme requires a start date but one was not provided.")
        ResponseCodeMessages.Add(2101, "Ceiling Exceeded - The transaction amount exceeds the ceiling limit.")
        ' 2999 is the catch-all code for server faults.
        ResponseCodeMessages.Add(2999, "Server Fault - General error code for server faults.")

    End Sub

    ''' <summary>
    ''' Members take values from 0 in declaration order (American_Express = 0, Corporate_Mastercard
    ''' = 1, and so on). Inserting or reordering members changes the numbers of those after them, so
    ''' any stored number would then read as a different scheme.
    ''' </summary>
    Enum SchemeType
        American_Express
        Corporate_Mastercard
        Corporate_Visa_Credit
        Corporate_Visa_Debit
        Diners_Club
        Electron
        Maestro_Domestic
        Maestro_International
        Mastercard
        Solo
        Switch
        Visa
        Visa_Business
        Visa_Delta
        Visa_Purchasing
    End Enum

    ''' <summary>
    ''' The leading underscores match the enums below, whose names start with digits and need a
    ''' prefix to be valid VB identifiers. ToString keeps the underscore, e.g. "_GBP", so it must be
    ''' stripped to get the bare code.
    ''' </summary>
    Enum CurrencyCode
        _GBP
        _USD
        _EUR
    End Enum

    ''' <summary>
    ''' _09 and _49 need the underscore because an identifier can't start with a digit. The values
    ''' are 0–3 in declaration order.
    ''' </summary>
    Enum ApacsMessageType
        _B2
        _B4
        _09
        _49
    End Enum

    ''' <summary>
    ''' _00 = 0 and _01 = 1. The names carry the text codes, and the numeric values are only
    ''' positions.
    ''' </summary>
    Enum Versions
        _00
        _01
    End Enum

End Class
End Namespace
