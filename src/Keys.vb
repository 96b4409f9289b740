''' <summary>
''' Shared helpers that build, encode, decode and hash licence key strings. Every member is Shared,
''' so no instance is needed.
''' </summary>
Public Class Keys
    '****************************************************************************************
    '*   GetKey
    '*   Purpose: This function is used to create the key for a string value
    '*            The key generated can be decoded to provide the original string value
    '****************************************************************************************
    Public Shared Function GetKey(ByVal strName As String) As String
        Dim intIndex As Integer
        Dim strKey As String = String.Empty
        Dim aryTmp() As String
        Dim j As Integer

        Try
            ' An empty or Nothing strName ends in the Catch, and an empty key is returned.
            ReDim aryTmp(strName.Length - 1)
            For intIndex = 1 To strName.Length
                ' Each character becomes its Asc code times 64 in hex. For example "AB" gives
                ' 65*64=4160=1040 and 66*64=4224=1080, so the key is "1040-1080".
                aryTmp(intIndex - 1) = Hex(Asc(strName.Substring(intIndex - 1, 1)) * 64).ToString
            Next

            For j = 0 To aryTmp.Length - 1
                strKey = strKey & "-" & aryTmp(j)
            Next

            ' Drops the leading "-" that the loop puts before the first part.
            strKey = strKey.Substring(1)
        Catch ex As Exception

        End Try
        Return strKey
    End Function


    '****************************************************************************************
    '*   FormatKey
    '*   Purpose: This function is used to create a key for a customer number+date value
    '*            and module number to enable that function
    '****************************************************************************************
    Public Shared Function FormatKey(ByVal inCustNo As Integer, ByVal inDate As Date, ByVal inMod As String) As String
        Dim strKey As String = String.Empty

        Try
            ' Month and day are not padded. Customer 42 and module "M1" give "42-M/D/YYYY-M1". For
            ' UnFormatKey to read this back, inCustNo must not be negative and inMod must not
            ' contain "-", or the split no longer yields three parts.
            strKey = inCustNo & "-" & inDate.Month & "/" & inDate.Day & "/" & inDate.Year & "-" & inMod
        Catch ex As Exception
        End Try
        Return strKey
    End Function

    '****************************************************************************************
    '*   UnFormatKey
    '*   Purpose: This function is used to unlock the currect module based
    '*            on the customer's date of last payment
    '****************************************************************************************
    Public Shared Function UnFormatKey(ByRef blnExpired As Boolean, ByVal strKey As String, ByRef intCustNo As Integer, ByRef dtDate As Date, ByRef intMod As String) As Boolean
        Dim aryTmp() As String
        Dim bln As Boolean

        Try
            aryTmp = strKey.Split("-")
            If aryTmp.Length <> 3 Then
                bln = False
            ElseIf Not Date.TryParse(aryTmp(1), dtDate) Then
                bln = False
            ElseIf Not Integer.TryParse(aryTmp(0), intCustNo) Then
                bln = False
            Else
                ' The parsed date has no time part and Now does, so a key dated today already
                ' counts as expired.
                If dtDate < Now() Then
                    blnExpired = True
                Else
                    blnExpired = False
                End If

                ' On a False result, dtDate and intCustNo may already have been overwritten by
                ' TryParse, while blnExpired and intMod keep their previous values.
                intMod = aryTmp(2)
                bln = True
            End If
        Catch ex As Exception
            bln = False
        End Try
        Return bln
    End Function

    '****************************************************************************************
    '*   Decode
    '*   Purpose: This function is used to decode a key back to its original string value
    '*            created using the Key function
    '****************************************************************************************
    Public Overloads Shared Function DecodeKey(ByVal strKey As String) As String
        Dim strVal As String = String.Empty
        Dim aryTmp() As String
        Dim intIndex As Integer

        Try
            aryTmp = strKey.Split("-")
            For intIndex = 0 To aryTmp.Length - 1
                ' This reverses GetKey: "1040" is 4160, divided by 64 gives 65, which is "A". The
                ' division gives a Double that is rounded to a whole number for Chr. If any part
                ' fails to parse, the characters decoded so far are returned.
                strVal = strVal & Chr(Integer.Parse(aryTmp(intIndex), Globalization.NumberStyles.AllowHexSpecifier) / 64)
            Next
        Catch ex As Exception

        End Try
        Return strVal
    End Function

    '****************************************************************************************
    '*   GetLock
    '*   Purpose: This function is used to generate a key for a string value
    '*            using a SHA-512 algorithm. The key genereted cannot be unlocked.
    '****************************************************************************************
    Public Shared Function GetLock(ByVal strModuleDesc As String) As String
        Dim strLock As String = String.Empty
        Dim shaData As System.Security.Cryptography.SHA512

        Try
            'Generates a hashing algorithm
            shaData = System.Security.Cryptography.SHA512.Create()

            ' Convert string into bytearray 
            Dim enc As New System.Text.ASCIIEncoding()
            Dim bytSourceText() As Byte
            Dim bytHash() As Byte
            Dim i As Integer

            ' ASCIIEncoding turns each non-ASCII character into "?", so descriptions that differ
            ' only in such characters hash the same.
            bytSourceText = enc.GetBytes(strModuleDesc.ToCharArray(), 0, strModuleDesc.Length)

            ' The hashed value of strModuleDesc
            Using stmSourceText As New System.IO.MemoryStream(bytSourceText)
                bytHash = shaData.ComputeHash(stmSourceText)
            End Using

            ' The hashed value that we can know 
            For i = 0 To bytHash.Length - 2
                strLock = strLock & bytHash(i).ToString("X")
            Next

            shaData = Nothing
            enc = Nothing
        Catch ex As Exception
        End Try
        Dim ModuleLock As String

        ' Takes eight overlapping 4-character windows counted back from the end of strLock, giving
        ' a 39-character lock such as "ABCD-...". No offset may exceed 63, the shortest possible
        ' strLock. If hashing failed, strLock is empty and this line throws out of GetLock.
        ModuleLock = strLock.Substring(strLock.Length - 4, 4) & "-" & strLock.Substring(strLock.Length - 16, 4) & "-" & strLock.Substring(strLock.Length - 26, 4) & "-" & strLock.Substring(strLock.Length - 36, 4) & "-" & strLock.Substring(strLock.Length - 44, 4) & "-" & strLock.Substring(strLock.Length - 38, 4) & "-" & strLock.Substring(strLock.Length - 40, 4) & "-" & strLock.Substring(strLock.Length - 48, 4)
        Return ModuleLock
    End Function
    '****************************************************************************************
    '*   VerifyLock
    '****************************************************************************************
    Public Shared Function VerifyLock(ByVal strLock As String, ByVal strModuleDesc As String) As Boolean

        Dim strBackupVerificationKey As String

        strBackupVerificationKey = GetLock(strModuleDesc)
        ' Both values empty counts as no match. Otherwise the two locks match ignoring case and
        ' surrounding spaces.
        If strLock = String.Empty And strModuleDesc = String.Empty Then
            VerifyLock = False
        Else
            VerifyLock = String.Equals(strLock.Trim, strBackupVerificationKey.Trim, StringComparison.OrdinalIgnoreCase)
        End If
    End Function


End Class
