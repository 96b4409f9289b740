' Writes permit edits to the database and produces the next permit number for an organisation from
' a configured pattern. EditPermit copies the shared edit request object into stored-procedure
' parameters, then records the returned permit ID and message, or an error code, in the edit
' response object. AutoGeneratePermitNumber reads the organisation's pattern, prefix, last issued
' number and optional start number, checks them with isCurrentNumberValid, and hands off to
' generatePermitNumber. That routine increments with carry and appends a check character from
' CreateCRC when the pattern ends in C. It then asks ValidatePermitNumberIfExists whether the
' result is on the skip list, and retries from that result if it is. The public subs report
' outcomes through the response fields rather than through return values.
Imports System.Data.SqlClient
Imports System.Configuration
Imports torriZa.DAL
Imports System.IO
Imports System.Web

Namespace BO
    Partial Public Class BO_Permit
        Implements IDisposable

        ''' <summary>
        ''' Sends every field of the edit request to the edit stored procedure and fills the edit
        ''' response. On success ErrorCode is 000, intPermitId holds the ID the procedure returned
        ''' and ErrorMessage holds its message text. The failure paths leave intPermitId as it was.
        ''' </summary>
        Public Sub EditPermit()
            Dim strmsg As String
            Dim _intPermitID As Integer
            Dim sqlError As String = ""
            Dim arParams(45) As SqlParameter
            arParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int) 'AttendantId
            arParams(0).Value = _EditPermitRequestInfo.intAttendantID
            arParams(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int) 'OrgId
            arParams(1).Value = _EditPermitRequestInfo.intOrganisationID
            arParams(2) = New SqlParameter("@strPermitNumber", SqlDbType.NVarChar, 50) 'Permit Number
            ' Empty or Nothing text is sent as SQL NULL rather than as an empty string, and the
            ' optional text fields below use the same IIf mapping.
            arParams(2).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strPermitNumber), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strPermitNumber)
            arParams(3) = New SqlParameter("@intPermitTypeId", SqlDbType.Int) 'Permit Type ID
            arParams(3).Value = _EditPermitRequestInfo.intPermitTypeId
            arParams(4) = New SqlParameter("@intPermitZoneId", SqlDbType.Int) 'Permit ZoneId
            arParams(4).Value = _EditPermitRequestInfo.intPermitZoneId
            arParams(5) = New SqlParameter("@dtIssueDate", SqlDbType.DateTime) 'Permit Issue Date
            arParams(5).Value = _EditPermitRequestInfo.dtIssueDate
            arParams(6) = New SqlParameter("@dtValidUntil", SqlDbType.DateTime) 'Permit Valid Until
            arParams(6).Value = _EditPermitRequestInfo.dtValidUntil
            arParams(7) = New SqlParameter("@dtDOA", SqlDbType.DateTime) 'Date of Application
            arParams(7).Value = _EditPermitRequestInfo.dtDOA
            arParams(8) = New SqlParameter("@strSalutation", SqlDbType.NVarChar, 50) ' Salutation
            arParams(8).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strSalutation), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strSalutation)
            arParams(9) = New SqlParameter("@strFirstName", SqlDbType.NVarChar, 50) 'First Name
            arParams(9).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strFirstName), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strFirstName)
            arParams(10) = New SqlParameter("@strSurName", SqlDbType.NVarChar, 50) 'Last Name
            arParams(10).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strSurName), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strSurName)
            arParams(11) = New SqlParameter("@strBusinessName", SqlDbType.NVarChar, 50) 'Business Name
            arParams(11).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strBusinessName), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strBusinessName)
            arParams(12) = New SqlParameter("@strFlatAppNo", SqlDbType.NVarChar, 50) 'Appartment No
            arParams(12).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strFlatAppNo), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strFlatAppNo)
            arParams(13) = New SqlParameter("@strFlatAppType", SqlDbType.NVarChar, 50) 'Appartment Type
            arParams(13).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strFlatAppType), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strFlatAppType)
            arParams(14) = New SqlParameter("@strHouseNameNo", SqlDbType.NVarChar, 50) 'House Name
            arParams(14).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strHouseNameNo), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strHouseNameNo)
            arParams(15) = New SqlParameter("@strStreetName", SqlDbType.NVarChar, 50) 'Street Name
            arParams(15).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strStreetName), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strStreetName)
            arParams(16) = New SqlParameter("@strContactAddr2", SqlDbType.NVarChar, 100) 'Contact Addr2
            arParams(16).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strContactAddr2), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strContactAddr2)
            arParams(17) = New SqlParameter("@strContactAddr3", SqlDbType.NVarChar, 100) 'Contact Addr3
            arParams(17).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strContactAddr3), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strContactAddr3)
            arParams(18) = New SqlParameter("@strContactAddr4", SqlDbType.NVarChar, 100) 'Contact Addr4
            arParams(18).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strContactAddr4), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strContactAddr4)
            arParams(19) = New SqlParameter("@strContactPostCode", SqlDbType.NVarChar, 100) 'Contact Post Code
            arParams(19).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strContactPostCode), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strContactPostCode)
            arParams(20) = New SqlParameter("@strContactPhone", SqlDbType.NVarChar, 100) 'Contact Phone
            arParams(20).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strContactPhone), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strContactPhone)
            arParams(21) = New SqlParameter("@strContactMobile", SqlDbType.NVarChar, 100) 'Contact Mobile
            arParams(21).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strContactMobile), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strContactMobile)
            arParams(22) = New SqlParameter("@strContactEmail", SqlDbType.NVarChar, 100) 'Contact Email
            arParams(22).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strContactEmail), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strContactEmail)
            arParams(23) = New SqlParameter("@nvDocumentList", SqlDbType.NVarChar, 1000) 'Attached document list
            arParams(23).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strDocumentList), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strDocumentList)
            arParams(24) = New SqlParameter("@strNotes", SqlDbType.NText) 'Permit Notes
            arParams(24).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strNotes), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strNotes)
            arParams(25) = New SqlParameter("@intStageId", SqlDbType.Int) 'Permit status
            arParams(25).Value = _EditPermitRequestInfo.intStageID
            arParams(26) = New SqlParameter("@strEventNotes", SqlDbType.NVarChar, 1000) 'Event Notes
            ' Event notes are passed as given, without the empty-to-NULL mapping used for the
            ' other text fields, so an empty string stays an empty string.
            arParams(26).Value = _EditPermitRequestInfo.strEventNotes
            arParams(27) = New SqlParameter("@bitOverrideAddressQuota", SqlDbType.Bit) 'OverrideAddressQuota
            arParams(27).Value = _EditPermitRequestInfo.bitOverrideAddressQuota
            arParams(28) = New SqlParameter("@intAddressMatchCount", SqlDbType.Int) 'AddressMatchCount
            arParams(28).Value = _EditPermitRequestInfo.intAddressMatchCount
            arParams(29) = New SqlParameter("@strVehicleDetails", SqlDbType.NVarChar, 4000)
            arParams(29).Value = IIf(String.IsNullOrEmpty(_EditPermitRequestInfo.strVehicleDetails), SqlTypes.SqlString.Null, _EditPermitRequestInfo.strVehicleDetails)
            arParams(30) = New SqlParameter("@monPermitCost", SqlDbType.Money) 'Permit cost
            arParams(30).Value = _EditPermitRequestInfo.monPermitCost
            arParams(31) = New SqlParameter("@isAutoRenew", SqlDbType.Bit)  'flag value to identify auto renew.
            arParams(31).Value = _EditPermitRequestInfo.isAutoRenew
            arParams(33) = New SqlParameter("@intNoOfVehiclesAdded", SqlDbType.Int)  'No of vehicles added
            arParams(33).Value = _EditPermitRequestInfo.intNoOfVehiclesAdded
            arParams(34) = New SqlParameter("@intNextStage", SqlDbType.Int) ' form allowed stage
            arParams(34).Value = _EditPermitRequestInfo.intNextStage
            arParams(35) = New SqlParameter("@IsSaveStage", SqlDbType.Bit)
            arParams(35).Value = _EditPermitRequestInfo.IsSaveStage
            arParams(36) = New SqlParameter("@intNextStageIfBalanceHigh", SqlDbType.Int)
            arParams(36).Value = _EditPermitRequestInfo.intNextStageIfBalanceHigh
            arParams(37) = New SqlParameter("@intOperationID", SqlDbType.Int)
            arParams(37).Value = _EditPermitRequestInfo.intOperationID

            arParams(38) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar)
            arParams(38).Value = _EditPermitRequestInfo.pstrDescCol
            arParams(39) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar)
            arParams(39).Value = _EditPermitRequestInfo.pstrStatus
            arParams(40) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
            arParams(40).Value = _EditPermitRequestInfo.pintEventTypeID
            arParams(41) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
            arParams(41).Value = _EditPermitRequestInfo.pintEventDescID
            arParams(42) = New SqlParameter("@CountIssuedToThisAddress", SqlDbType.Int)
            arParams(42).Value = _EditPermitRequestInfo.CountIssuedToThisAddress
            arParams(43) = New SqlParameter("@intPermitID", SqlDbType.Int) 'PermitId
            arParams(43).Value = _EditPermitRequestInfo.intPermitID

            arParams(44) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
            arParams(44).Value = _EditPermitRequestInfo.nvLocaleID

            Try
                ' The procedure returns one scalar shaped as "<permitId>~<message>". For example,
                ' "1234~Saved" yields permit ID 1234 and message "Saved".
                strmsg = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_EditPermit]", arParams)
                ' If the result has no tilde, Split returns one element and the (1) index below
                ' throws. A non-numeric ID makes Integer.Parse throw. Both cases land in the
                ' general catch with code 111.
                _intPermitID = Integer.Parse(strmsg.Split("~"c)(0))
                strmsg = strmsg.Split("~"c)(1).ToString
                _EditPermitResponseInfo.ErrorCode = "000"
                _EditPermitResponseInfo.ErrorMessage = strmsg
                _EditPermitResponseInfo.intPermitId = _intPermitID

            Catch ex As System.Data.SqlClient.SqlException
                ' A SQL error whose message is exactly "100" is read as the permit having moved to
                ' another stage, and is reported as code 100 with the fixed text below.
                If ex.Message = "100" Then
                    _EditPermitResponseInfo.ErrorCode = "100"
                    _EditPermitResponseInfo.ErrorMessage = "WSPermitMovedToAnotherStage"

                Else
                    ' Any other SQL error reports the server's error number, converted to text, as
                    ' the code, with sqlError as the message.
                    _EditPermitResponseInfo.ErrorCode = ex.Number
                    _EditPermitResponseInfo.ErrorMessage = sqlError
                End If
            Catch ex As Exception
                ' Failures that are not SQL errors, including a malformed return value, report
                ' code 111 and the exception text.
                _EditPermitResponseInfo.ErrorCode = "111"
                _EditPermitResponseInfo.ErrorMessage = ex.Message
            Finally
                arParams = Nothing
            End Try
        End Sub
        ''' <summary>
        ''' Builds the next permit number for the organisation in the request and puts it, or an
        ''' error, in the auto-generate response. The codes are 000 for success, 002 when numbers
        ''' are exhausted, 003 for a prefix or pattern mismatch, 004 when the start number does not
        ''' fit the pattern, and 111 for other exceptions.
        ''' </summary>
        Public Sub AutoGeneratePermitNumber()
            Dim ArParams(1) As SqlParameter
            ArParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            ArParams(0).Value = "getAutoGeneratePermitDetails"
            ArParams(1) = New SqlParameter("@intOrganisationId", SqlDbType.Int)
            ArParams(1).Value = _autoGeneratePermitNumberRequestInfo.intOrganisationID
            Try
                ' The configuration procedure is called with an operation name and the
                ' organisation ID. Using disposes the reader even when Exit Sub or an exception
                ' leaves the block.
                Using rdrConfig As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", ArParams)
                    Dim strCurrentNumber As String
                    ' Only the first row is read. If the procedure returns none, the column reads
                    ' below throw and the catch reports 111.
                    rdrConfig.Read()
                    Dim strPrefix As String

                    ' The pattern is upper-cased so its codes (P prefix, 9 digit, A letter, C
                    ' check character, and literal separators) compare against upper-case
                    ' characters throughout.
                    Dim strPattern() As Char = rdrConfig("nv_PermitNumPattern").ToString().ToUpper().ToCharArray()
                    strCurrentNumber = rdrConfig("nv_PermitNumber").ToString
                    Dim strConfigPrefix As String = IIf(IsDBNull(rdrConfig("nv_PermitPrefix").ToString()), String.Empty, rdrConfig("nv_PermitPrefix").ToString())
                    ' The start number is a configured first number for a new series, used below
                    ' only when the stored current number no longer fits the pattern.
                    Dim strNumStartsFrom As String = IIf(IsDBNull(rdrConfig("nv_PermitNumStartsFrom").ToString()), String.Empty, rdrConfig("nv_PermitNumStartsFrom").ToString())
                    strCurrentNumber = strCurrentNumber.ToUpper
                    strPrefix = strConfigPrefix.ToUpper
                    ' When the pattern opens with P, the span from the first P to the last P must
                    ' match the prefix length. For example, "PP-9999" gives 1 - 0 = 1, which fits
                    ' prefix "AB" (2 - 1) but fails "ABC" with code 003.
                    If strPattern(0) = "P" Then
                        If Convert.ToString(New String(strPattern)).LastIndexOf("P") - Convert.ToString(New String(strPattern)).IndexOf("P") <> strPrefix.Length - 1 Then
                            _autoGeneratePermitNumberResponseInfo.ErrorCode = "003"
                            _autoGeneratePermitNumberResponseInfo.ErrorMessage = "Prefix in permit pattern is not consistant with the prefix provided in the configuration.Please contact your System Administrator, quoting this error."
                            _autoGeneratePermitNumberResponseInfo.strPermitNumber = String.Empty
                            Exit Sub
                        End If
                    End If
                    ' A current number that fits the pattern is incremented. One that does not fit
                    ' falls back to a fresh series when no start number is configured. Otherwise
                    ' the configured start number is issued as is when it fits the pattern, or
                    ' error 004 is reported.
                    If Not String.Equals(strCurrentNumber, String.Empty) Then
                        If isCurrentNumberValid(strCurrentNumber, New String(strPattern), strPrefix) Then
                            generatePermitNumber(New String(strPattern), strCurrentNumber, strPrefix)
                        ElseIf String.Equals(strNumStartsFrom, String.Empty) Then
                            generatePermitNumber(New String(strPattern), String.Empty, strPrefix)
                        ElseIf isCurrentNumberValid(strNumStartsFrom, New String(strPattern), strPrefix) Then
                            _autoGeneratePermitNumberResponseInfo.ErrorCode = "000"
                            _autoGeneratePermitNumberResponseInfo.ErrorMessage = String.Empty
                            ' The start number is returned without incrementing, without a check
                            ' character and without the skip-list lookup.
                            _autoGeneratePermitNumberResponseInfo.strPermitNumber = strNumStartsFrom
                        Else
                            _autoGeneratePermitNumberResponseInfo.ErrorCode = "004"
                            _autoGeneratePermitNumberResponseInfo.ErrorMessage = "Permit number can not be autogenerated as the permit pattern has been changed, and the new permit number received from configuration settings which was supposed to start the new permit number series, is not matching with the pattern available. Please contact your System Administrator, quoting this error."
                            _autoGeneratePermitNumberResponseInfo.strPermitNumber = String.Empty
                        End If
                    Else
                        ' When no number has been issued yet, the empty string makes
                        ' generatePermitNumber seed a number from the pattern itself.
                        generatePermitNumber(New String(strPattern), strCurrentNumber, strPrefix)
                    End If

                End Using

            Catch ex As Exception
                _autoGeneratePermitNumberResponseInfo.ErrorCode = "111"
                _autoGeneratePermitNumberResponseInfo.ErrorMessage = ex.Message
                _autoGeneratePermitNumberResponseInfo.strPermitNumber = String.Empty
            End Try
        End Sub

        ''' <summary>
        ''' Tests a number position by position against the pattern. Lengths must match, P positions
        ''' must equal the prefix character at the same index, 9 needs a digit and A needs a letter.
        ''' The separators /, -, _ and # must appear literally, and any other pattern character,
        ''' such as C, accepts anything. For example, pattern "PP-99A" with prefix "AB" accepts
        ''' "AB-12X" but rejects "AB-1XX" at index 4.
        ''' </summary>
        Private Function isCurrentNumberValid(strCurrentNumber As String, strPattern As String, strPrefix As String) As Boolean
            Dim i As Short

            If strCurrentNumber.Length <> strPattern.Length Then
                Return False
            Else
                For i = 0 To strPattern.Length - 1
                    Dim ch As Char = strPattern(i)
                    Select Case ch.ToString().ToLower()
                        Case "p"
                            ' strPrefix is indexed by pattern position, so P positions are
                            ' expected at the front of the pattern, in line with the prefix check
                            ' in AutoGeneratePermitNumber.
                            If Not String.Equals(strPrefix(i), strCurrentNumber(i)) Then
                                Return False
                            End If
                        Case "9"
                            If Not Char.IsNumber(strCurrentNumber(i)) Then
                                Return False
                            End If
                        Case "a"
                            If Not Char.IsLetter(strCurrentNumber(i)) Then
                                Return False
                            End If
                        Case "/", "-", "_", "#"
                            ch = strPattern(i)
                            If ch.ToString() <> strCurrentNumber(i) Then
                                Return False
                            End If
                    End Select
                Next
                Return True
            End If

        End Function
        ''' <summary>
        ''' Produces the number after strCurrentNumber under strPattern and writes it to the
        ''' auto-generate response. The prefix is held fixed, and a trailing check character is
        ''' stripped before incrementing and recomputed afterwards. Skip-listed results are passed
        ''' back in recursively so the next candidate is tried.
        ''' </summary>
        Public Sub generatePermitNumber(strPattern As String, strCurrentNumber As String, strPrefix As String)
            Dim strlastPart As String = String.Empty, strNewGeneratedNumber As String = String.Empty, strOldNumber As String = String.Empty, newNumber As String = String.Empty
            Dim i As Integer = 0
            Dim blnIncremented As Boolean = False
            ' With no current number, a seed is built from the pattern: each 9 becomes 0 and the
            ' leading run of P is replaced by the prefix characters. For example, pattern
            ' "PP-9999" with prefix "AB" seeds "AB-0000", so the first number issued is "AB-0001".
            If String.IsNullOrEmpty(strCurrentNumber) Then
                strCurrentNumber = strPattern.Replace("9", "0")
                Dim numPrefix As String = String.Empty
                ' The loop stops at the first character that is not P, so a pattern without a
                ' leading P leaves the zeroed seed as it is.
                While strCurrentNumber(i) = "P"
                    numPrefix = numPrefix & strPrefix(i)
                    i += 1
                End While

                strCurrentNumber = numPrefix + strCurrentNumber.Substring(numPrefix.Length)
            End If
            Try
                ' The prefix is split off and re-attached unchanged, so the increment only ever
                ' works on the part after it.
                If Not String.IsNullOrEmpty(strPrefix) And strPattern.ToUpper().StartsWith("P") Then
                    newNumber = strPrefix
                    strlastPart = strCurrentNumber.Substring(strPrefix.Length)
                    ' When the pattern ends in C and the number is full length, its last character
                    ' is the old check character, which is dropped before incrementing.
                    If strPattern(strPattern.Length - 1) = "C" AndAlso strPattern.Length = strCurrentNumber.Length Then
                        strlastPart = strlastPart.Substring(0, strlastPart.Length - 1)
                    End If
                Else
                    strlastPart = strCurrentNumber
                    If strPattern(strPattern.Length - 1) = "C" AndAlso strPattern.Length = strCurrentNumber.Length Then
                        strlastPart = strlastPart.Substring(0, strlastPart.Length - 1)
                    End If

                End If

                ' This walks right to left and stops at the first position that can be bumped. A 9
                ' wraps to 0 and a Z to A, and both carry left. Other characters are
                ' copied unchanged. The string is built reversed. Example: "0099" gives "0100",
                ' and "A9Z" gives "B0A".
                For i = strlastPart.Length - 1 To 0 Step -1
                    ' Once a position has been bumped, every remaining character to its left is
                    ' copied unchanged.
                    If Not blnIncremented Then
                        If Char.IsLetter(strlastPart(i)) Then
                            If strlastPart(i) <> "Z" Then
                                ' Adding one to the character code moves to the next character,
                                ' for example from '3' to '4' or from 'K' to 'L'.
                                strNewGeneratedNumber = strNewGeneratedNumber & ChrW(Asc(strlastPart(i)) + 1)
                                blnIncremented = True
                            Else
                                strNewGeneratedNumber = strNewGeneratedNumber & "A"
                            End If
                        ElseIf Char.IsDigit(strlastPart(i)) Then
                            If strlastPart(i) <> "9" Then
                                strNewGeneratedNumber = strNewGeneratedNumber & ChrW(Asc(strlastPart(i)) + 1)
                                blnIncremented = True
                            Else
                                strNewGeneratedNumber = strNewGeneratedNumber & "0"
                            End If
                        Else
                            ' The carry passes over separators, so "-0999" becomes "-1000".
                            strNewGeneratedNumber = strNewGeneratedNumber & strlastPart(i)
                        End If
                    Else
                        strNewGeneratedNumber = strNewGeneratedNumber & strlastPart(i)
                    End If

                Next

                ' blnIncremented stays False only when every letter was Z and every digit was 9,
                ' as with "-99" under "PP-99". In that case the series is exhausted and code 002
                ' is reported.
                If blnIncremented Then
                    ' StrReverse restores left-to-right order after the backwards build, and the
                    ' result goes after the prefix already held in newNumber.
                    newNumber = newNumber & StrReverse(strNewGeneratedNumber)

                    _autoGeneratePermitNumberResponseInfo.ErrorCode = "000"
                    _autoGeneratePermitNumberResponseInfo.ErrorMessage = String.Empty
                    ' For patterns ending in C, the last digit of CreateCRC's decimal result
                    ' becomes the new check character. For example, a CRC of "130" appends "0".
                    If strPattern(strPattern.Length - 1) = "C" Then
                        Dim tempNewcrc As String = String.Empty
                        tempNewcrc = CreateCRC(newNumber)
                        newNumber = newNumber & tempNewcrc.Substring(tempNewcrc.Length - 1, 1)
                    End If
                    ' True means the number is not on the skip list. Otherwise the skipped number,
                    ' check character included, becomes the new current number. Its full length
                    ' makes the strip above remove that character, and the recursion repeats until
                    ' a free number is found or the series is exhausted.
                    If ValidatePermitNumberIfExists(newNumber) Then
                        _autoGeneratePermitNumberResponseInfo.strPermitNumber = newNumber
                    Else
                        generatePermitNumber(strPattern, newNumber, strPrefix)
                    End If

                Else

                    _autoGeneratePermitNumberResponseInfo.ErrorCode = "002"
                    _autoGeneratePermitNumberResponseInfo.ErrorMessage = "Due to the template '" + Convert.ToString(strPattern) + "’, the permit number cannot be issued as no available numbers remain. Unfortunately no further action is possible until the template is updated or other appropriate action taken. Please contact your System Administrator, quoting this error."
                    _autoGeneratePermitNumberResponseInfo.strPermitNumber = String.Empty

                End If

            Catch ex As Exception
                ' A FormatException is reported as a mismatch between the current number and the
                ' pattern (code 003). Any other exception, including one from reading the skip
                ' file, gives 111.
                If (TypeOf ex Is System.FormatException) Then
                    _autoGeneratePermitNumberResponseInfo.ErrorCode = "003"
                    _autoGeneratePermitNumberResponseInfo.ErrorMessage = "Permit number can not be autogenerated as the current permit number and the permit number pattern for this organization is mismatching. Please contact your System Administrator, quoting this error."
                    _autoGeneratePermitNumberResponseInfo.strPermitNumber = String.Empty
                Else
                    _autoGeneratePermitNumberResponseInfo.ErrorCode = "111"
                    _autoGeneratePermitNumberResponseInfo.ErrorMessage = ex.Message
                    _autoGeneratePermitNumberResponseInfo.strPermitNumber = String.Empty
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when the candidate is absent from the skip file and False when it is
        ''' listed, comparing without regard to case. The file is read on each call from the web
        ''' application's physical root, so a current HTTP request is required. Entries are split on
        ''' commas only and not trimmed, so surrounding spaces or line breaks stop an entry from
        ''' matching. Read errors are not caught here and reach the caller.
        ''' </summary>
        Public Function ValidatePermitNumberIfExists(strNewGeneratedNumber As String) As Boolean
            Dim objStreamReader As StreamReader = Nothing
            Dim strSkipNumberList As String = String.Empty
            Dim alSplitList As String()
            Dim number As String
            Try

                objStreamReader = New StreamReader(HttpContext.Current.Request.PhysicalApplicationPath + "PermitNumberSkipFile\PermitNumberSkipFile.txt")
                strSkipNumberList = String.Empty
                strSkipNumberList = objStreamReader.ReadToEnd()
                alSplitList = strSkipNumberList.Split(","c)
                For Each number In alSplitList
                    If number.ToLower() = strNewGeneratedNumber.ToLower() Then
                        Return False
                    End If
                Next

                Return True
            Finally
                ' Finally closes the reader on the early False return and when an exception is
                ' thrown.
                If objStreamReader IsNot Nothing Then
                    objStreamReader.Close()
                End If
            End Try
        End Function


        ''' <summary>
        ''' Folds the UTF-16 bytes of the input into one byte and returns it as decimal text from
        ''' "0" to "255", or an empty string for empty input. Each step shifts the running byte left
        ''' one bit within 8 bits, adds 1 only when the running value was 255, then XORs in the next
        ''' input byte. For example, "A" is bytes 65 and 0: 0 becomes 0 Xor 65 = 65, then 130 Xor 0
        ''' = 130, giving "130".
        ''' </summary>
        Private Function CreateCRC(InString As String) As String
            Dim bytValue As Byte
            Dim bytFirstBit As Byte
            Dim bytArray As Byte
            Dim Count As Byte
            Dim bytByteArray(0) As Byte
            Dim bytStringArray As Byte()
            bytStringArray = Nothing
            Dim CRC As String
            CRC = String.Empty
            Try

                If (String.CompareOrdinal(InString, String.Empty) <> 0) Then

                    bytStringArray = System.Text.Encoding.Unicode.GetBytes(InString)
                    ' The upper bound is stored in a Byte, so an input of more than 256 bytes
                    ' makes CByte throw, and the catch returns an empty string.
                    bytArray = CByte(bytStringArray.GetUpperBound(0))
                    For Count = 0 To bytArray
                        bytFirstBit = 0
                        If CByte(bytValue \ 255UI) <> 0 Then bytFirstBit = 1

                        bytValue = CByte(((bytValue * 2) And 255L) + bytFirstBit Xor bytStringArray(Count))
                    Next
                    bytByteArray(0) = bytValue

                    ' GetValue returns the byte as an Object, and assigning it to a String gives
                    ' its decimal digits.
                    CRC = bytByteArray.GetValue(0)
                Else
                    CRC = String.Empty
                End If
            Catch ex As Exception
                CRC = String.Empty
            Finally
                bytByteArray = Nothing
                bytStringArray = Nothing
                bytArray = Nothing
            End Try
            Return CRC
        End Function
    End Class
End Namespace
