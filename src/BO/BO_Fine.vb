' Handles three fine operations through SQL Server stored procedures: producing the next fine
' number from a configured pattern, importing a fine record, and closing a fine. Each public
' operation reads a request object the caller has set through its property. It then writes
' ErrorCode, ErrorMessage and result fields into the matching response object, turning most
' failures into codes instead of throwing. For numbering, AutoGenerateFineNumber reads the
' organisation's pattern, current number, prefix and start number, and checks them with
' isCurrentNumberValid. It then hands off to generateFineNumber, which increments the number,
' appends a check character from CreateCRC when the pattern ends in C, and recurses past any value
' listed in the skip file. Request and response objects live as long as the instance, so a
' response keeps the fields of the last call until a later call overwrites them.
Imports torriZa.DAL
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.HttpContext
Namespace BO
Public Class BO_Fine
    Implements IDisposable

    ''' <summary>
    ''' The request/response pairs are created once per instance and reused, so each method
    ''' overwrites only the fields it sets; a field a call leaves untouched, such as intFineId after
    ''' a failed import, keeps its earlier value.
    ''' </summary>
    Private _ImportFineRequestInfo As New ImportFineRequestInfo
    Private _ImportFineResponseInfo As New ImportFineResponseInfo
    Private _autoGenerateFineNumberRequestInfo As New AutoGenerateFineNumberRequestInfo
    Private _autoGenerateFineNumberResponseInfo As New AutoGenerateFineNumberResponseInfo
    Private _CloseFineRequestInfo As New CloseFineRequestInfo
    Private _CloseFineResponseInfo As New CloseFineResponseInfo
    Private disposedValue As Boolean = False        ' To detect redundant calls


    ''' <summary>
    ''' Callers fill the request object through these properties before calling the matching method
    ''' and read the response afterwards; assigning a new object replaces the one the methods write
    ''' into.
    ''' </summary>
    Public Property AutoGenerateFineNumberResponseInfo() As AutoGenerateFineNumberResponseInfo
        Set(ByVal Value As AutoGenerateFineNumberResponseInfo)
            _autoGenerateFineNumberResponseInfo = Value
        End Set
        Get
            Return _autoGenerateFineNumberResponseInfo
        End Get
    End Property
    Public Property AutoGenerateFineNumberRequestInfo() As AutoGenerateFineNumberRequestInfo
        Set(ByVal Value As AutoGenerateFineNumberRequestInfo)
            _autoGenerateFineNumberRequestInfo = Value
        End Set
        Get
            Return _autoGenerateFineNumberRequestInfo
        End Get
    End Property
    Public Property ImportFineResponseInfo() As ImportFineResponseInfo
        Set(ByVal Value As ImportFineResponseInfo)
            _ImportFineResponseInfo = Value
        End Set
        Get
            Return _ImportFineResponseInfo
        End Get
    End Property
    Public Property ImportFineRequestInfo() As ImportFineRequestInfo
        Set(ByVal Value As ImportFineRequestInfo)
            _ImportFineRequestInfo = Value
        End Set
        Get
            Return _ImportFineRequestInfo
        End Get
    End Property

    Public Property CloseFineResponseInfo() As CloseFineResponseInfo
        Set(ByVal Value As CloseFineResponseInfo)
            _CloseFineResponseInfo = Value
        End Set
        Get
            Return _CloseFineResponseInfo
        End Get
    End Property

    Public Property CloseFineRequestInfo() As CloseFineRequestInfo
        Set(ByVal Value As CloseFineRequestInfo)
            _CloseFineRequestInfo = Value
        End Set
        Get
            Return _CloseFineRequestInfo
        End Get
    End Property

    ''' <summary>
    ''' Response codes: 000 success, 003 prefix and pattern mismatch, 004 start number not matching
    ''' the pattern, 111 any other exception, plus 002 and 003 set by generateFineNumber. The
    ''' configuration procedure is asked for one row of fine-numbering settings for the
    ''' organisation.
    ''' </summary>
    Public Sub AutoGenerateFineNumber()
        Dim params(1) As SqlParameter
        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        params(0).Value = "getAutoGenerateFineDetails"
        params(1) = New SqlParameter("@intOrganisationId", SqlDbType.Int)
        params(1).Value = _autoGenerateFineNumberRequestInfo.intOrganisationID

        Try


            Using dr As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", params)
                ' The return value of Read is not checked; when no row comes back, the column
                ' reads below throw and the Catch reports code 111.
                dr.Read()
                Dim arPattern As Char()
                Dim strCurrentNumber, strPrefix, strStartsFromNumber As String

                ' Uppercasing lets a lower-case pattern match the uppercase tests that follow: F
                ' marks a prefix position, 9 a digit, A a letter, / - _ # literal separators, and
                ' a final C a check character.
                arPattern = dr("nv_FineNumPattern").ToString.ToUpper.ToCharArray()
                strCurrentNumber = dr("nv_FineNumber").ToString()
                ' DBNull.ToString returns an empty string, so a null prefix or start number ends
                ' up as String.Empty on both branches of IIf.
                strPrefix = IIf(IsDBNull(dr("nv_FinePrefix").ToString()), String.Empty, dr("nv_FinePrefix").ToString())
                strStartsFromNumber = IIf(IsDBNull(dr("nv_FineNumStartsFrom").ToString()), String.Empty, dr("nv_FineNumStartsFrom").ToString())

                ' Both are uppercased so the case-sensitive prefix comparison in
                ' isCurrentNumberValid can match; the start number is not uppercased, so its
                ' prefix positions must already be uppercase.
                strCurrentNumber = strCurrentNumber.ToUpper
                strPrefix = strPrefix.ToUpper

                If arPattern(0) = "F" Then
                    ' The span from the first to the last F must equal the prefix length minus
                    ' one. Example: pattern FFF-9999 with prefix ABC gives 2 - 0 = 2 = 3 - 1 and
                    ' passes; prefix AB gives 2 against 1 and fails with 003. An empty prefix
                    ' always fails, since the span is never below zero.
                    If System.Convert.ToString(arPattern).LastIndexOf("F") - System.Convert.ToString(arPattern).IndexOf("F") <> strPrefix.Length - 1 Then
                        _autoGenerateFineNumberResponseInfo.ErrorCode = "003"
                        _autoGenerateFineNumberResponseInfo.ErrorMessage = "Prefix in Fine pattern is not consistent with the prefix provided in the configuration.Please contact your System Administrator, quoting this error."
                        _autoGenerateFineNumberResponseInfo.strFineNumber = String.Empty
                        Exit Sub
                    End If
                End If
                ' A valid current number is incremented. An invalid one means the pattern changed:
                ' with no start number a fresh series begins from the pattern; with a valid start
                ' number that number is returned as is, without increment, check character or
                ' skip-file lookup.
                If Not String.Equals(strCurrentNumber, String.Empty) Then
                    If isCurrentNumberValid(strCurrentNumber, arPattern, strPrefix) Then
                        generateFineNumber(arPattern, strCurrentNumber, strPrefix)
                    Else
                        If String.Equals(strStartsFromNumber, String.Empty) Then
                            generateFineNumber(arPattern, String.Empty, strPrefix)
                        Else
                            If isCurrentNumberValid(strStartsFromNumber, arPattern, strPrefix) Then
                                _autoGenerateFineNumberResponseInfo.ErrorCode = "000"
                                _autoGenerateFineNumberResponseInfo.ErrorMessage = String.Empty
                                _autoGenerateFineNumberResponseInfo.strFineNumber = strStartsFromNumber
                            Else
                                _autoGenerateFineNumberResponseInfo.ErrorCode = "004"
                                _autoGenerateFineNumberResponseInfo.ErrorMessage = "Fine number can not be autogenerated as the Fine pattern has been changed, and the new Fine number received from configuration settings which was supposed to start the new Fine number series, is not matching with the pattern available. Please contact your System Administrator, quoting this error."
                                _autoGenerateFineNumberResponseInfo.strFineNumber = String.Empty
                            End If
                            Exit Sub
                        End If
                    End If
                Else
                    ' An empty current number means no series yet, so generateFineNumber builds
                    ' the first value from the pattern itself.
                    generateFineNumber(arPattern, strCurrentNumber, strPrefix)
                End If

            End Using
        Catch ex As Exception
            ' Any exception here, including one raised inside generateFineNumber before its own
            ' Try, becomes code 111.
            _autoGenerateFineNumberResponseInfo.ErrorCode = "111"
            _autoGenerateFineNumberResponseInfo.ErrorMessage = ex.Message
            _autoGenerateFineNumberResponseInfo.strFineNumber = String.Empty
        End Try


    End Sub

    ''' <summary>
    ''' The caller passes the pattern as a Char array, which Visual Basic converts to this String.
    ''' strCurrentNumber is the last issued number; the method writes the next number, or an error,
    ''' into the response object and recurses when the result is in the skip file.
    ''' </summary>
    Public Sub generateFineNumber(ByVal strPattern As String, ByVal strCurrentNumber As String, ByVal strPrefix As String)
        Dim intIndex, intIterator As Int32
        Dim strPermitNumber, strNewPermitNumber As String
        Dim strGeneratedPermitNumber As String = String.Empty
        Dim strremaningString As String = String.Empty

        Dim ischarGen As Boolean

        strPermitNumber = String.Empty
        strNewPermitNumber = String.Empty
        ischarGen = False
        intIterator = 0

        'if numbers series is not generated yet then 
        'replace 9 in the pattern with 0 to get the current number.
        'Replace the f chars in the pattern with f chars from prefix
        If String.IsNullOrEmpty(strCurrentNumber) Then

            ' Example: pattern AA999 becomes AA000, so the first issued number is AA001; pattern
            ' FF-999C with prefix AB becomes AB-000C, whose placeholder C is dropped below before
            ' incrementing.
            strCurrentNumber = strPattern.Replace("9", "0")
            Dim strTemp As String = String.Empty
            ' This runs outside the Try below, so if the prefix is shorter than the leading run of
            ' F, Chars throws to the caller, whose Catch reports 111.
            Do While strCurrentNumber.Chars(intIterator) = "F"
                strTemp = strTemp + strPrefix.Chars(intIterator)
                intIterator = intIterator + 1
            Loop
            strCurrentNumber = strTemp + strCurrentNumber.Substring(strTemp.Length)
        End If

        Try
            ' With a prefix and an F-led pattern the prefix is copied unchanged and only the rest
            ' is incremented, so the prefix never takes a carry. Substring needs the current
            ' number to be at least as long as the prefix; a shorter one throws and is reported as
            ' 111.
            If (Not String.IsNullOrEmpty(strPrefix)) And strPattern.ToUpper.StartsWith("F") Then
                strGeneratedPermitNumber = strPrefix
                strPermitNumber = strCurrentNumber.Substring(strPrefix.Length)
                ' A trailing C is a check character; it is stripped only when the number has the
                ' full pattern length, so it is recomputed rather than incremented. A number
                ' already lacking it is incremented whole.
                If strPattern.Chars(strPattern.Length - 1) = "C" Then
                    If strPattern.Length = strCurrentNumber.Length Then
                        strPermitNumber = strPermitNumber.Substring(0, strPermitNumber.Length - 1)
                    End If
                End If
            Else
                strPermitNumber = strCurrentNumber
                If strPattern.Chars(strPattern.Length - 1) = "C" Then
                    If strPattern.Length = strCurrentNumber.Length Then
                        strPermitNumber = strPermitNumber.Substring(0, strPermitNumber.Length - 1)
                    End If
                End If
            End If


            ' Walks the number from right to left and builds it reversed. A 9 becomes 0 and a Z
            ' becomes A, and in both cases the carry moves left. The first other digit or letter is
            ' raised by one code point and ends the carry. Non-alphanumerics are copied unchanged.
            ' Example: "A9Z" becomes "B0A".
            For intIndex = strPermitNumber.Length - 1 To 0 Step -1
                ' Once a position absorbs the carry, every remaining character is copied.
                ' Separators do not stop the carry: 1-99 becomes 2-00.
                If Not ischarGen Then
                    If Char.IsLetter(strPermitNumber.Chars(intIndex)) Then
                        If Not strPermitNumber.Chars(intIndex) = "Z" Then
                            strNewPermitNumber = strNewPermitNumber + ChrW(Asc(strPermitNumber.Chars(intIndex)) + 1)
                            ischarGen = True
                        Else
                            strNewPermitNumber = strNewPermitNumber + "A"
                        End If
                    ElseIf Char.IsDigit(strPermitNumber.Chars(intIndex)) Then
                        If Not strPermitNumber.Chars(intIndex) = "9" Then
                            strNewPermitNumber = strNewPermitNumber + ChrW(Asc(strPermitNumber.Chars(intIndex)) + 1)
                            ischarGen = True
                        Else
                            strNewPermitNumber = strNewPermitNumber + "0"
                        End If
                    Else
                        strNewPermitNumber = strNewPermitNumber + strPermitNumber.Chars(intIndex)
                    End If
                Else
                    strNewPermitNumber = strNewPermitNumber + strPermitNumber.Chars(intIndex)
                End If
            Next

            ' If no position absorbed the carry, every digit was 9 and every letter Z (or there
            ' were none), so the series is exhausted and 002 is returned instead of wrapping to
            ' zeros.
            If ischarGen Then
                strGeneratedPermitNumber = strGeneratedPermitNumber + StrReverse(strNewPermitNumber)
                _autoGenerateFineNumberResponseInfo.ErrorCode = "000"
                _autoGenerateFineNumberResponseInfo.ErrorMessage = String.Empty
                If strPattern.Chars(strPattern.Length - 1) = "C" Then
                    Dim strCRCValue As String = String.Empty
                    ' The check character is the last decimal digit of CreateCRC over prefix plus
                    ' body. Example: a checksum byte of 137 appends 7.
                    strCRCValue = CreateCRC(strGeneratedPermitNumber)
                    strGeneratedPermitNumber = strGeneratedPermitNumber + strCRCValue.Substring(strCRCValue.Length - 1, 1)
                End If
                ' ErrorCode 000 is already set before this lookup. When the number is listed, the
                ' recursive call starts from it and overwrites the response, so a run of listed
                ' numbers costs one call per entry. A failed read of the skip file lands in the
                ' Catch below as 111.
                If ValidatePermitNumberIfExists(strGeneratedPermitNumber) = True Then
                    _autoGenerateFineNumberResponseInfo.strFineNumber = strGeneratedPermitNumber
                Else
                    generateFineNumber(strPattern, strGeneratedPermitNumber, strPrefix)
                End If

            Else
                _autoGenerateFineNumberResponseInfo.ErrorCode = "002"
                _autoGenerateFineNumberResponseInfo.ErrorMessage = "Due to the template '" & System.Convert.ToString(strPattern) & "’, the Fine number cannot be issued as no available numbers remain. Unfortunately no further action is possible until the template is updated or other appropriate action taken. Please contact your System Administrator, quoting this error."
                _autoGenerateFineNumberResponseInfo.strFineNumber = String.Empty
            End If
        Catch ex As Exception
            ' FormatException maps to 003; every other exception, such as an out-of-range
            ' Substring, maps to 111.
            If TypeOf (ex) Is FormatException Then
                _autoGenerateFineNumberResponseInfo.ErrorCode = "003"
                _autoGenerateFineNumberResponseInfo.ErrorMessage = "Fine number can not be autogenerated as the current Fine number and the Fine number pattern for this organization is mismatching. Please contact your System Administrator, quoting this error."
                _autoGenerateFineNumberResponseInfo.strFineNumber = String.Empty
            Else
                _autoGenerateFineNumberResponseInfo.ErrorCode = "111"
                _autoGenerateFineNumberResponseInfo.ErrorMessage = ex.Message
                _autoGenerateFineNumberResponseInfo.strFineNumber = String.Empty
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Records an auto-generation event for the issued number through a stored procedure. Every
    ''' exception is caught and discarded, so the method returns normally whether or not the row was
    ''' written.
    ''' </summary>
    Public Sub GenerateEventForAutoFineNumber(ByVal intOrganisationId As Integer, ByVal intAttendantId As Integer, ByVal strGeneratedNumber As String)

        Dim params(2) As SqlParameter
        params(0) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        params(0).Value = intOrganisationId
        params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(1).Value = intAttendantId
        params(2) = New SqlParameter("@strPermitNumber", SqlDbType.NVarChar, 50)
        params(2).Value = strGeneratedNumber
        Try
            SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_FineAutoGenerateEvent]", params)
        Catch ex As Exception
        Finally
            params = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Checks a number position by position against the pattern: F must equal the prefix character
    ''' at the same index, 9 must be numeric, A a letter, and / - _ # the same separator. Any other
    ''' pattern character, such as a trailing C, accepts anything. Example: pattern FF-999C, prefix
    ''' AB: AB-0017 passes, AB-00X7 fails at the third 9.
    ''' </summary>
    Private Function isCurrentNumberValid(ByVal strCurrentNumber As String, ByVal strPattern As String, ByVal strPrefix As String) As Boolean
        Dim strcharPattern As Char
        Dim strcharPatternLowerCase As String
        Dim intSeqnumInPattern As Int16


        'Current number and pattern length should always match
        If strCurrentNumber.Length <> strPattern.Length Then
            isCurrentNumberValid = False
            Exit Function
        End If

        For intSeqnumInPattern = 0 To strPattern.Length - 1
            strcharPattern = strPattern.Chars(intSeqnumInPattern)
            strcharPatternLowerCase = strcharPattern.ToString.ToLower
            If strcharPatternLowerCase = "f" Then
                ' Prefix characters are indexed by absolute position in the pattern and compared
                ' case-sensitively; an F beyond the prefix length throws, which the caller's Catch
                ' reports as 111.
                If Not String.Equals(CChar(strPrefix.Chars(intSeqnumInPattern)), CChar(strCurrentNumber.Chars(intSeqnumInPattern))) Then
                    isCurrentNumberValid = False
                    Exit Function
                End If
            ElseIf strcharPatternLowerCase = "9" Then
                ' Char.IsNumber accepts any Unicode numeric character, not only 0 to 9.
                If Not Char.IsNumber(CChar(strCurrentNumber.Chars(intSeqnumInPattern))) Then
                    isCurrentNumberValid = False
                    Exit Function
                End If
            ElseIf strcharPatternLowerCase = "a" Then
                If Not Char.IsLetter(CChar(strCurrentNumber.Chars(intSeqnumInPattern))) Then
                    isCurrentNumberValid = False
                    Exit Function
                End If
            ElseIf strcharPatternLowerCase = "/" OrElse strcharPatternLowerCase = "-" OrElse strcharPatternLowerCase = "_" OrElse strcharPatternLowerCase = "#" Then
                strcharPattern = strPattern.Chars(intSeqnumInPattern)
                If strcharPattern.ToString <> CChar(strCurrentNumber.Chars(intSeqnumInPattern)) Then
                    isCurrentNumberValid = False
                    Exit Function
                End If
            End If
        Next
        isCurrentNumberValid = True

    End Function

    ''' <summary>
    ''' Returns True only when the skip file was read and no entry matched, ignoring case. A read
    ''' failure is passed on to the caller as an exception.
    ''' </summary>
    Public Function ValidatePermitNumberIfExists(ByVal strNewGeneratedNumber As String) As Boolean

        ' HttpContext.Current must be set, so this works only during a web request; the file sits
        ' under the application's physical root.
        Using sr As StreamReader = New StreamReader(HttpContext.Current.Request.PhysicalApplicationPath + "PermitNumberSkipFile\PermitNumberSkipFile.txt")
            Dim line As String = String.Empty
            Dim strSplitArr As String()
            line = sr.ReadToEnd()
            ' Entries are split on commas only, so spaces or line breaks around an entry become
            ' part of it: in "AB-0017, AB-0018" the second entry will not match AB-0018.
            strSplitArr = line.Split(New Char() {","c})

            For Each value As String In strSplitArr
                If value.ToLower() = strNewGeneratedNumber.ToLower() Then
                    Return False
                End If
            Next
            Return True
        End Using

    End Function

    ''' <summary>
    ''' Builds a one-byte checksum over the UTF-16 little-endian bytes of the input: each step
    ''' doubles the running byte, keeps its low 8 bits, adds the overflow flag and XORs in the next
    ''' byte. The result is returned as decimal text from 0 to 255; empty input or any exception
    ''' gives an empty string.
    ''' </summary>
    Private Function CreateCRC(ByVal InString As String) As String
        Dim ResultByte(0) As Byte
        Dim CRCByte As Byte
        Dim LastChar As Byte
        Dim CurrentChar() As Byte = Nothing

        Dim i As Byte
        Dim overflow As Byte
        Dim ResultString As String = String.Empty

        Try
            If String.CompareOrdinal(InString, String.Empty) <> 0 Then
                CurrentChar = Encoding.Unicode.GetBytes(InString)
                LastChar = CurrentChar.GetUpperBound(0)
                ' Example: A encodes as bytes 65, 0; the byte goes 0 to 65, then 130 XOR 0 = 130,
                ' so the result is "130". From 128 characters on the byte count reaches 256, the
                ' Byte counters overflow, and the Catch returns an empty string.
                For i = 0 To LastChar
                    overflow = 0
                    ' CRCByte \ 255 is non-zero only when the byte is 255, so the overflow bit is
                    ' added only then; doubling 255 and masking gives 254, plus 1 gives 255, which
                    ' still fits a Byte.
                    If CRCByte \ CByte(255) <> 0 Then overflow = 1
                    CRCByte = ((CRCByte * 2 And &HFFL) + overflow) Xor CurrentChar(i)
                Next
                ResultByte(0) = CRCByte
                ResultString = CStr(ResultByte.GetValue(0))
            Else
                ResultString = String.Empty
            End If
            Return ResultString
        Catch ex As Exception
            ResultString = String.Empty
            Return ResultString
        Finally
            ResultByte = Nothing
            CurrentChar = Nothing
            LastChar = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sends the request's fields to the import procedure, passing empty strings as SQL NULL while
    ''' dates, amounts and IDs go as they are. The procedure's scalar result is expected in the form
    ''' ID~message.
    ''' </summary>
    Public Sub ImportFine()

        Dim params(34) As SqlParameter
        params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _ImportFineRequestInfo.intAttendantID
        params(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        params(1).Value = _ImportFineRequestInfo.intOrganisationID
        params(2) = New SqlParameter("@intStageId", SqlDbType.Int)
        params(2).Value = _ImportFineRequestInfo.intStageID
        params(3) = New SqlParameter("@intFineID", SqlDbType.Int)
        params(3).Value = _ImportFineRequestInfo.intFineID
        params(4) = New SqlParameter("@intFineBatchFileID", SqlDbType.Int)
        params(4).Value = _ImportFineRequestInfo.intFineBatchFileID
        params(5) = New SqlParameter("@dtDueDate", SqlDbType.DateTime)
        params(5).Value = _ImportFineRequestInfo.dtDueDate
        params(6) = New SqlParameter("@dtCourtDate", SqlDbType.DateTime)
        params(6).Value = _ImportFineRequestInfo.dtCourtDate
        params(7) = New SqlParameter("@dtImportedDateTime", SqlDbType.DateTime)
        params(7).Value = _ImportFineRequestInfo.dtImportedDateTime
        params(8) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(8).Value = _ImportFineRequestInfo.dtEventDateTime
        params(9) = New SqlParameter("@nvFineNumber", SqlDbType.NVarChar, 50)
        params(9).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvFineNumber), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvFineNumber)
        params(10) = New SqlParameter("@nvStatusType", SqlDbType.NVarChar, 20)
        params(10).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvStatusType), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvStatusType)
        params(11) = New SqlParameter("@nvCompanyCode", SqlDbType.NVarChar, 20)
        params(11).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvCompanyCode), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvCompanyCode)
        params(12) = New SqlParameter("@nvDistrictCourtCode", SqlDbType.NVarChar, 20)
        params(12).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvDistrictCourtCode), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvDistrictCourtCode)
        params(13) = New SqlParameter("@nvDCOfficeName", SqlDbType.NVarChar, 20)
        params(13).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvDCOfficeName), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvDCOfficeName)
        params(14) = New SqlParameter("@nvDefaulterACcode", SqlDbType.NVarChar, 20)
        params(14).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvDefaulterACcode), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvDefaulterACcode)
        params(15) = New SqlParameter("@nvDefaulterID", SqlDbType.NVarChar, 20)
        params(15).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvDefaulterID), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvDefaulterID)
        params(16) = New SqlParameter("@nvCaseNumber", SqlDbType.NVarChar, 20)
        params(16).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvCaseNumber), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvCaseNumber)
        params(17) = New SqlParameter("@nvOffenceCode", SqlDbType.NVarChar, 100)
        params(17).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvOffenceCode), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvOffenceCode)
        params(18) = New SqlParameter("@nvOffenceDescription", SqlDbType.NVarChar, 100)
        params(18).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvOffenceDescription), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvOffenceDescription)
        params(19) = New SqlParameter("@nvFineID", SqlDbType.NVarChar, 20)
        params(19).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvFineID), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvFineID)
        params(20) = New SqlParameter("@nvCourtVenueCode", SqlDbType.NVarChar, 20)
        params(20).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvCourtVenueCode), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvCourtVenueCode)
        params(21) = New SqlParameter("@nvCourtVenueDesc", SqlDbType.NVarChar, 50)
        params(21).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvCourtVenueDesc), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvCourtVenueDesc)
        params(22) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
        params(22).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvStatus), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvStatus)
        params(23) = New SqlParameter("@ntxtNotes", SqlDbType.NVarChar, 1000)
        params(23).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.ntxtNotes), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.ntxtNotes)
        params(24) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        params(24).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvLocaleID), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvLocaleID)
        params(25) = New SqlParameter("@monAmount", SqlDbType.Money)
        params(25).Value = _ImportFineRequestInfo.monAmount
        params(26) = New SqlParameter("@monBalance", SqlDbType.Money)
        params(26).Value = _ImportFineRequestInfo.monBalance
        params(27) = New SqlParameter("@dtExtractDate", SqlDbType.DateTime)
        params(27).Value = _ImportFineRequestInfo.dtExtractDate
        params(28) = New SqlParameter("@nvContactName", SqlDbType.NVarChar, 100)
        params(28).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvContactName), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvContactName)
        params(29) = New SqlParameter("@nvContactAddr1", SqlDbType.NVarChar, 100)
        params(29).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvContactAddr1), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvContactAddr1)
        params(30) = New SqlParameter("@EventStatus", SqlDbType.NVarChar, 10)
        params(30).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.EventStatus), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.EventStatus)
        params(31) = New SqlParameter("@EventDescCol", SqlDbType.NVarChar, 50)
        params(31).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.EventDescCol), System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.EventDescCol)
        params(32) = New SqlParameter("@EventTypeID", SqlDbType.Int)
        params(32).Value = _ImportFineRequestInfo.EventTypeID
        params(33) = New SqlParameter("@EventDescID", SqlDbType.Int)
        params(33).Value = _ImportFineRequestInfo.EventDescID
        params(34) = New SqlParameter("@nvFileName", SqlDbType.NVarChar, 100)
        params(34).Value = IIf(String.IsNullOrEmpty(_ImportFineRequestInfo.nvFileName), _
                           System.Data.SqlTypes.SqlString.Null, _ImportFineRequestInfo.nvFileName)

        Dim intFineID As Integer
        Dim strResult As String
        Try

            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ImportFine]", params)
            ' Example: 42~Imported sets intFineId to 42 and ErrorMessage to Imported. A result
            ' without ~ makes index 1 throw, which the last Catch reports as 111, leaving
            ' intFineId unchanged.
            intFineID = Int32.Parse(strResult.Split("~"c)(0))
            strResult = strResult.Split("~"c)(1).ToString()

            _ImportFineResponseInfo.ErrorCode = "000"
            _ImportFineResponseInfo.ErrorMessage = strResult
            _ImportFineResponseInfo.intFineId = intFineID

        Catch sqlEx As SqlException
            strResult = sqlEx.Message
            ' The procedure signals a duplicate fine number by raising an error whose message is
            ' exactly 001; any other SQL error reports its number as the code.
            If (strResult = "001") Then
                _ImportFineResponseInfo.ErrorCode = "001"
                _ImportFineResponseInfo.ErrorMessage = "DuplicateFineNumber"
            Else
                _ImportFineResponseInfo.ErrorCode = sqlEx.Number
                _ImportFineResponseInfo.ErrorMessage = sqlEx.Message
            End If

        Catch ex As Exception
            _ImportFineResponseInfo.ErrorCode = "111"
            _ImportFineResponseInfo.ErrorMessage = ex.Message
        Finally
            params = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Unlike ImportFine, only SqlException is caught here, so any other failure propagates to the
    ''' caller and leaves the response untouched.
    ''' </summary>
    Public Sub CloseFine()

        Dim params(13) As SqlParameter
        params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _CloseFineRequestInfo.intAttendantId
        params(1) = New SqlParameter("@intFineId", SqlDbType.BigInt)
        params(1).Value = _CloseFineRequestInfo.intFineId
        params(2) = New SqlParameter("@intStageId", SqlDbType.Int)
        params(2).Value = _CloseFineRequestInfo.intStageID
        params(3) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 means none and is sent as NULL.
        params(3).Value = IIf(_CloseFineRequestInfo.intReasonID = 0, Convert.DBNull, _CloseFineRequestInfo.intReasonID)
        params(4) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
        params(4).Value = _CloseFineRequestInfo.nvStatus
        params(5) = New SqlParameter("@strNotes", SqlDbType.NText)
        params(5).Value = _CloseFineRequestInfo.strNotes
        params(6) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
        params(6).Value = _CloseFineRequestInfo.nvDesc
        params(7) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        params(7).Value = _CloseFineRequestInfo.intEventTypeID
        params(8) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        params(8).Value = _CloseFineRequestInfo.intEventDescID
        params(9) = New SqlParameter("@intNextStageID", SqlDbType.Int)
        params(9).Value = _CloseFineRequestInfo.intNextStageID
        params(10) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
        params(10).Value = _CloseFineRequestInfo.bitSaveStageID
        params(11) = New SqlParameter("@intOperationID", SqlDbType.Int)
        params(11).Value = _CloseFineRequestInfo.intOperationId
        params(12) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
        params(12).Value = _CloseFineRequestInfo.nvLocaleID

        Dim strResult As String
        Dim nvErrorMessage As String
        Try
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_CloseFine]", params)

            ' On success the scalar result becomes ErrorMessage; CloseFineResponseInfo returns the
            ' same object as _CloseFineResponseInfo.
            CloseFineResponseInfo.ErrorCode = "000"
            CloseFineResponseInfo.ErrorMessage = strResult

        Catch sqlEx As SqlException
            nvErrorMessage = sqlEx.Message
            ' An error message of exactly 001 from the procedure means the close is not allowed.
            If (nvErrorMessage = "001") Then
                _CloseFineResponseInfo.ErrorCode = "001"
                _CloseFineResponseInfo.ErrorMessage = "ActionNotPermitted"
            Else
                _CloseFineResponseInfo.ErrorCode = sqlEx.Number
                _CloseFineResponseInfo.ErrorMessage = sqlEx.Message
            End If
        Finally
            params = Nothing
        End Try
    End Sub
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The instance keeps no connection or reader beyond each call's own Using block, so
        ' disposing only sets the flag.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
