' Creates a parking ticket or citation record by copying the fields of _addRequestInfo into an
' array of SQL parameters, running one of two stored procedures, and writing the outcome into
' _addResponseInfo. The operation string decides three things together: how large the array is,
' which extra parameters go into its last slots, and which procedure is run. Optional strings that
' are Nothing or empty, unset nullable values and a few sentinel values are sent as database NULL.
' A returned row marks success. SQL errors and other exceptions are turned into codes and messages
' rather than rethrown. Both request and response objects must already exist before addPCN is
' called.
Imports System.Web
Imports torriZa.DAL
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Transactions

Namespace BO
    Partial Public Class BO_Ticket
        Implements IDisposable

#Region "Add Citation"

        ''' <summary>
        ''' Returns True only when the procedure returns at least one row and that row is read. In
        ''' every other case the return variable keeps its default of False. When the call succeeds
        ''' but yields no row, _addResponseInfo is left untouched. Because exceptions are caught
        ''' below, the caller has to check the return value and ErrorCode rather than expect a
        ''' throw.
        ''' </summary>
        Public Function addPCN() As Boolean
            ' SQL Parameter Object
            Dim sqlParam As SqlParameter()
            ' The upper bound sets the last index, so (60) gives 61 slots (0 to 60) and (58) gives
            ' 59 slots (0 to 58). The "ADDCitation" branch further down fills slots 52 to 60, and
            ' the other branch fills 52 to 58, so every slot gets a value. Adding a parameter to
            ' either branch without raising the matching bound here throws
            ' IndexOutOfRangeException.
            If _addRequestInfo.nvOperation = "ADDCitation" Then
                sqlParam = New SqlParameter(60) {}
            Else
                sqlParam = New SqlParameter(58) {}
            End If

            ' The operation string is passed to the procedure as well, so the same text that chose
            ' the array size and the procedure is visible on the database side.
            sqlParam(0) = New SqlClient.SqlParameter("@Operation", SqlDbType.NVarChar, 100)
            sqlParam(0).Value = _addRequestInfo.nvOperation

            sqlParam(1) = New SqlClient.SqlParameter("@intOrganisationID", SqlDbType.Int)
            sqlParam(1).Value = _addRequestInfo.intOrganisationID

            sqlParam(2) = New SqlClient.SqlParameter("@intStageID", SqlDbType.Int)
            sqlParam(2).Value = _addRequestInfo.intStageID

            sqlParam(3) = New SqlClient.SqlParameter("@strWarningNoticeNumber", SqlDbType.NVarChar, 20)
            ' A string that is Nothing or "" becomes SqlString.Null, so both arrive as NULL.
            ' Fields assigned without this check, such as strReg below, are sent exactly as held.
            If String.IsNullOrEmpty(_addRequestInfo.strWarningNoticeNumber) Then
                sqlParam(3).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(3).Value = _addRequestInfo.strWarningNoticeNumber
            End If

            sqlParam(4) = New SqlClient.SqlParameter("@strTicketNumber", SqlDbType.NVarChar, 20)
            If String.IsNullOrEmpty(_addRequestInfo.strTicketNumber) Then
                sqlParam(4).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(4).Value = _addRequestInfo.strTicketNumber
            End If

            sqlParam(5) = New SqlClient.SqlParameter("@dtDateandTimeIssued", SqlDbType.DateTime)
            ' The issue date is sent without any null check, so the request object must always
            ' carry a real value here.
            sqlParam(5).Value = _addRequestInfo.dtDateandTimeIssued

            sqlParam(6) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParam(6).Value = _addRequestInfo.intAttendantID

            sqlParam(7) = New SqlClient.SqlParameter("@strReg", SqlDbType.NVarChar, 20)
            ' The vehicle text fields strReg, strMake, strModel and strColour are passed straight
            ' through. An empty string is sent as an empty string, not as NULL.
            sqlParam(7).Value = _addRequestInfo.strReg

            sqlParam(8) = New SqlClient.SqlParameter("@strMake", SqlDbType.NVarChar, 50)
            sqlParam(8).Value = _addRequestInfo.strMake

            sqlParam(9) = New SqlClient.SqlParameter("@strModel", SqlDbType.NVarChar, 50)
            sqlParam(9).Value = _addRequestInfo.strModel

            sqlParam(10) = New SqlClient.SqlParameter("@strColour", SqlDbType.NVarChar, 20)
            sqlParam(10).Value = _addRequestInfo.strColour

            sqlParam(11) = New SqlClient.SqlParameter("@strHandheldID", SqlDbType.NVarChar, 50)
            sqlParam(11).Value = _addRequestInfo.strHandheldID

            sqlParam(12) = New SqlClient.SqlParameter("@strType", SqlDbType.NVarChar, 50)
            If String.IsNullOrEmpty(_addRequestInfo.strType) Then
                sqlParam(12).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(12).Value = _addRequestInfo.strType
            End If

            ' NText is used so notes are not capped by a length, unlike the sized NVarChar fields
            ' around it.
            sqlParam(13) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
            If String.IsNullOrEmpty(_addRequestInfo.strNotes) Then
                sqlParam(13).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(13).Value = _addRequestInfo.strNotes
            End If


            sqlParam(14) = New SqlClient.SqlParameter("@intContraventionID", SqlDbType.Int)
            sqlParam(14).Value = _addRequestInfo.intContraventionID

            sqlParam(15) = New SqlClient.SqlParameter("@intTaxTypeID", SqlDbType.Int)
            ' IIf returns Object, which lets one expression yield either the boxed integer or
            ' DBNull. For example, intTaxTypeID = 3 sends 3, and an unset value sends NULL. Both
            ' branches of IIf are evaluated, which is harmless here because neither can fail.
            sqlParam(15).Value = IIf(_addRequestInfo.intTaxTypeID.HasValue = True, _addRequestInfo.intTaxTypeID, Convert.DBNull)

            sqlParam(16) = New SqlClient.SqlParameter("@strTaxNumber", SqlDbType.NVarChar, 20)
            If String.IsNullOrEmpty(_addRequestInfo.strTaxNumber) Then
                sqlParam(16).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(16).Value = _addRequestInfo.strTaxNumber
            End If

            sqlParam(17) = New SqlClient.SqlParameter("@strAffixedVehicle", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strAffixedVehicle) Then
                sqlParam(17).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(17).Value = _addRequestInfo.strAffixedVehicle
            End If

            sqlParam(18) = New SqlClient.SqlParameter("@strValvePosition", SqlDbType.NVarChar, 50)
            sqlParam(18).Value = _addRequestInfo.strValvePosition

            sqlParam(19) = New SqlClient.SqlParameter("@strBitValues", SqlDbType.NVarChar, 8)
            sqlParam(19).Value = _addRequestInfo.strBitValues

            sqlParam(20) = New SqlClient.SqlParameter("@intLocationID", SqlDbType.Int)
            sqlParam(20).Value = _addRequestInfo.intLocationID

            sqlParam(21) = New SqlClient.SqlParameter("@intEZoneId", SqlDbType.Int)
            ' Follows the same HasValue pattern as the tax type: an unset zone id is sent as NULL
            ' instead of a default integer.
            sqlParam(21).Value = IIf(_addRequestInfo.intEZoneId.HasValue = True, _addRequestInfo.intEZoneId, Convert.DBNull)

            sqlParam(22) = New SqlClient.SqlParameter("@strVehicleOwnerName", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strVehicleOwnerName) Then
                sqlParam(22).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(22).Value = _addRequestInfo.strVehicleOwnerName
            End If

            sqlParam(23) = New SqlClient.SqlParameter("@strVehicleOwnerAddr1", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strVehicleOwnerAddr1) Then
                sqlParam(23).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(23).Value = _addRequestInfo.strVehicleOwnerAddr1
            End If

            sqlParam(24) = New SqlClient.SqlParameter("@strVehicleOwnerAddr2", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strVehicleOwnerAddr2) Then
                sqlParam(24).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(24).Value = _addRequestInfo.strVehicleOwnerAddr2
            End If

            sqlParam(25) = New SqlClient.SqlParameter("@strVehicleOwnerAddr3", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strVehicleOwnerAddr3) Then
                sqlParam(25).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(25).Value = _addRequestInfo.strVehicleOwnerAddr3
            End If

            sqlParam(26) = New SqlClient.SqlParameter("@strVehicleOwnerAddr4", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strVehicleOwnerAddr4) Then
                sqlParam(26).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(26).Value = _addRequestInfo.strVehicleOwnerAddr4
            End If

            sqlParam(27) = New SqlClient.SqlParameter("@strVehicleOwnerAddr5", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strVehicleOwnerAddr5) Then
                sqlParam(27).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(27).Value = _addRequestInfo.strVehicleOwnerAddr5
            End If

            sqlParam(28) = New SqlClient.SqlParameter("@strVehicleOwnerPostCode", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strVehicleOwnerPostCode) Then
                sqlParam(28).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(28).Value = _addRequestInfo.strVehicleOwnerPostCode
            End If

            sqlParam(29) = New SqlClient.SqlParameter("@strVehicleOwnerCountry", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strVehicleOwnerCountry) Then
                sqlParam(29).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(29).Value = _addRequestInfo.strVehicleOwnerCountry
            End If

            sqlParam(30) = New SqlClient.SqlParameter("@intUserAssignedTo", SqlDbType.Int)
            ' The assigned user id is sent as held, with no null mapping.
            sqlParam(30).Value = _addRequestInfo.intUserAssignedTo

            sqlParam(31) = New SqlClient.SqlParameter("@intPriority", SqlDbType.Int)
            ' intPriority is compared with the empty string. "" becomes NULL, and any other value
            ' is passed as is, so it must convert to an Int when the command runs. For example,
            ' "2" is sent as 2.
            sqlParam(31).Value = IIf(_addRequestInfo.intPriority = String.Empty, Convert.DBNull, _addRequestInfo.intPriority)

            sqlParam(32) = New SqlClient.SqlParameter("@dtDiscExpiry", SqlDbType.DateTime)
            ' Nullable dates are sent as DBNull.Value when unset, so the column stays NULL rather
            ' than getting a minimum date.
            If _addRequestInfo.dtDiscExpiry.HasValue Then
                sqlParam(32).Value = _addRequestInfo.dtDiscExpiry
            Else
                sqlParam(32).Value = DBNull.Value
            End If

            sqlParam(33) = New SqlClient.SqlParameter("@strSpecialIndicator", SqlDbType.NVarChar, 50)
            If String.IsNullOrEmpty(_addRequestInfo.strSpecialIndicator) Then
                sqlParam(33).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(33).Value = _addRequestInfo.strSpecialIndicator
            End If

            sqlParam(34) = New SqlClient.SqlParameter("@dtObservedFrom", SqlDbType.DateTime)
            If _addRequestInfo.dtObservedFrom.HasValue Then
                sqlParam(34).Value = _addRequestInfo.dtObservedFrom
            Else
                sqlParam(34).Value = DBNull.Value
            End If

            sqlParam(35) = New SqlClient.SqlParameter("@intObservedMinutes", SqlDbType.Int)
            ' The observed minutes are sent as held, so zero reaches the procedure as 0 and not as
            ' NULL.
            sqlParam(35).Value = _addRequestInfo.intObservedMinutes

            sqlParam(36) = New SqlClient.SqlParameter("@dtTaxExpirationDate", SqlDbType.DateTime)
            If _addRequestInfo.dtTaxExpirationDate.HasValue Then
                sqlParam(36).Value = _addRequestInfo.dtTaxExpirationDate
            Else
                sqlParam(36).Value = DBNull.Value
            End If

            sqlParam(37) = New SqlClient.SqlParameter("@boolTaxDisplayed", SqlDbType.Bit)
            sqlParam(37).Value = _addRequestInfo.boolTaxDisplayed

            'Parking Payment Info
            sqlParam(38) = New SqlClient.SqlParameter("@strPnDSerialNumber", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strPnDSerialNumber) Then
                sqlParam(38).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(38).Value = _addRequestInfo.strPnDSerialNumber
            End If

            sqlParam(39) = New SqlClient.SqlParameter("@dtPnDStartDateTime", SqlDbType.DateTime)
            If _addRequestInfo.dtPnDStartDateTime.HasValue Then
                sqlParam(39).Value = _addRequestInfo.dtPnDStartDateTime
            Else
                sqlParam(39).Value = DBNull.Value
            End If

            sqlParam(40) = New SqlClient.SqlParameter("@dtPnDEndDateTime", SqlDbType.DateTime)
            If _addRequestInfo.dtPnDEndDateTime.HasValue Then
                sqlParam(40).Value = _addRequestInfo.dtPnDEndDateTime
            Else
                sqlParam(40).Value = DBNull.Value
            End If

            sqlParam(41) = New SqlClient.SqlParameter("@monPnDAmount", SqlDbType.Money)
            ' Zero stands for "no payment amount": 0 is sent as NULL, while 1.50 is sent as 1.50.
            ' A real zero amount therefore cannot be stored through this method.
            If _addRequestInfo.monPnDAmount = 0 Then
                sqlParam(41).Value = DBNull.Value
            Else
                sqlParam(41).Value = _addRequestInfo.monPnDAmount
            End If

            'Driver Behaviour Info
            sqlParam(42) = New SqlClient.SqlParameter("@strDBSerialNumber", SqlDbType.NVarChar, 100)
            If String.IsNullOrEmpty(_addRequestInfo.strDBSerialNumber) Then
                sqlParam(42).Value = SqlTypes.SqlString.Null
            Else
                sqlParam(42).Value = _addRequestInfo.strDBSerialNumber
            End If

            sqlParam(43) = New SqlClient.SqlParameter("@dtDBExpiryDateTime", SqlDbType.DateTime)
            If _addRequestInfo.dtDBExpiryDateTime.HasValue Then
                sqlParam(43).Value = _addRequestInfo.dtDBExpiryDateTime
            Else
                sqlParam(43).Value = DBNull.Value
            End If

            sqlParam(44) = New SqlClient.SqlParameter("@bin_Attachment1", SqlDbType.Image)
            ' Attachments are checked through the addRequestInfo property. Nothing or "" becomes
            ' NULL. Any other text is decoded from Base64 into a byte array for the Image column;
            ' for example, "AQID" becomes the three bytes 1, 2, 3. Text that is not valid Base64
            ' throws FormatException, which the general handler below turns into code "111".
            If Not addRequestInfo.binAttachment1 Is Nothing Then
                If addRequestInfo.binAttachment1.Equals(String.Empty) Then
                    sqlParam(44).Value = Convert.DBNull
                Else
                    sqlParam(44).Value = Convert.FromBase64String(addRequestInfo.binAttachment1)
                End If
            Else
                sqlParam(44).Value = Convert.DBNull
            End If

            ' The check reads the property, but the value is taken from the _addRequestInfo field.
            ' Both must refer to the same data for the check to match what is sent. File names
            ' follow the same Nothing or empty to NULL rule as the attachments.
            sqlParam(45) = New SqlClient.SqlParameter("@nv_OriginalFileName1", SqlDbType.NVarChar, 500)
            If Not addRequestInfo.nvOriginalFileName1 Is Nothing Then
                If addRequestInfo.nvOriginalFileName1.Equals(String.Empty) Then
                    sqlParam(45).Value = Convert.DBNull
                Else
                    sqlParam(45).Value = _addRequestInfo.nvOriginalFileName1
                End If
            Else
                sqlParam(45).Value = Convert.DBNull
            End If

            sqlParam(46) = New SqlClient.SqlParameter("@bin_Attachment2", SqlDbType.Image)
            ' Attachments 2 to 4 repeat the same decode rule, each paired with the file-name
            ' parameter that follows it.
            If Not addRequestInfo.binAttachment2 Is Nothing Then
                If addRequestInfo.binAttachment2.Equals(String.Empty) Then
                    sqlParam(46).Value = Convert.DBNull
                Else
                    sqlParam(46).Value = Convert.FromBase64String(addRequestInfo.binAttachment2)
                End If
            Else
                sqlParam(46).Value = Convert.DBNull
            End If

            sqlParam(47) = New SqlClient.SqlParameter("@nv_OriginalFileName2", SqlDbType.NVarChar, 500)
            If Not addRequestInfo.nvOriginalFileName2 Is Nothing Then
                If addRequestInfo.nvOriginalFileName2.Equals(String.Empty) Then
                    sqlParam(47).Value = Convert.DBNull
                Else
                    sqlParam(47).Value = _addRequestInfo.nvOriginalFileName2
                End If
            Else
                sqlParam(47).Value = Convert.DBNull
            End If

            sqlParam(48) = New SqlClient.SqlParameter("@bin_Attachment3", SqlDbType.Image)
            If Not addRequestInfo.binAttachment3 Is Nothing Then
                If addRequestInfo.binAttachment3.Equals(String.Empty) Then
                    sqlParam(48).Value = Convert.DBNull
                Else
                    sqlParam(48).Value = Convert.FromBase64String(addRequestInfo.binAttachment3)
                End If
            Else
                sqlParam(48).Value = Convert.DBNull
            End If

            sqlParam(49) = New SqlClient.SqlParameter("@nv_OriginalFileName3", SqlDbType.NVarChar, 500)
            If Not addRequestInfo.nvOriginalFileName3 Is Nothing Then
                If addRequestInfo.nvOriginalFileName3.Equals(String.Empty) Then
                    sqlParam(49).Value = Convert.DBNull
                Else
                    sqlParam(49).Value = _addRequestInfo.nvOriginalFileName3
                End If
            Else
                sqlParam(49).Value = Convert.DBNull
            End If

            sqlParam(50) = New SqlClient.SqlParameter("@bin_Attachment4", SqlDbType.Image)
            If Not addRequestInfo.binAttachment4 Is Nothing Then
                If addRequestInfo.binAttachment4.Equals(String.Empty) Then
                    sqlParam(50).Value = Convert.DBNull
                Else
                    sqlParam(50).Value = Convert.FromBase64String(addRequestInfo.binAttachment4)
                End If
            Else
                sqlParam(50).Value = Convert.DBNull
            End If


            sqlParam(51) = New SqlClient.SqlParameter("@nv_OriginalFileName4", SqlDbType.NVarChar, 500)
            If Not addRequestInfo.nvOriginalFileName4 Is Nothing Then
                If addRequestInfo.nvOriginalFileName4.Equals(String.Empty) Then
                    sqlParam(51).Value = Convert.DBNull
                Else
                    sqlParam(51).Value = _addRequestInfo.nvOriginalFileName4
                End If
            Else
                sqlParam(51).Value = Convert.DBNull
            End If

            ' Only the citation operation sends the cost and XML parameters. That pushes the plate
            ' fields up to slots 54 to 60, whereas the else branch puts the same plate fields at
            ' 52 to 58. Any change to one branch must be mirrored against the other and against
            ' the bounds chosen at the top.
            If _addRequestInfo.nvOperation = "ADDCitation" Then
                sqlParam(52) = New SqlClient.SqlParameter("@mon_EPContraventionCost", SqlDbType.Money)
                If addRequestInfo.mon_EPContraventionCost.HasValue Then
                    ' An unset cost is sent as NULL, and a set cost is sent as a Money value.
                    sqlParam(52).Value = addRequestInfo.mon_EPContraventionCost
                Else
                    sqlParam(52).Value = DBNull.Value
                End If

                sqlParam(53) = New SqlClient.SqlParameter("@str_XMLData", SqlDbType.NText)
                ' The XML text has no null mapping, unlike most optional strings here, so it is
                ' sent exactly as held.
                sqlParam(53).Value = addRequestInfo.str_XMLData

                sqlParam(54) = New SqlClient.SqlParameter("@str_PlateCountry", SqlDbType.NVarChar, 100)
                If String.IsNullOrEmpty(_addRequestInfo.str_PlateCountry) Then
                    sqlParam(54).Value = SqlTypes.SqlString.Null
                Else
                    sqlParam(54).Value = _addRequestInfo.str_PlateCountry
                End If

                sqlParam(55) = New SqlClient.SqlParameter("@str_PlateCategory", SqlDbType.NVarChar, 100)
                If String.IsNullOrEmpty(_addRequestInfo.str_PlateCategory) Then
                    sqlParam(55).Value = SqlTypes.SqlString.Null
                Else
                    sqlParam(55).Value = _addRequestInfo.str_PlateCategory
                End If

                sqlParam(56) = New SqlClient.SqlParameter("@str_Platetype", SqlDbType.NVarChar, 100)
                If String.IsNullOrEmpty(_addRequestInfo.str_Platetype) Then
                    sqlParam(56).Value = SqlTypes.SqlString.Null
                Else
                    sqlParam(56).Value = _addRequestInfo.str_Platetype
                End If

                sqlParam(57) = New SqlClient.SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)
                If String.IsNullOrEmpty(_addRequestInfo.nvLocaleId) Then
                    ' An empty or missing locale defaults to "en", so the procedure always
                    ' receives a locale value.
                    sqlParam(57).Value = "en"
                Else
                    sqlParam(57).Value = _addRequestInfo.nvLocaleId
                End If

                sqlParam(58) = New SqlClient.SqlParameter("@intVehiclePlateCountryID", SqlDbType.Int)
                ' The plate country, category and type ids are sent as held. Only the matching
                ' text fields get the empty to NULL mapping.
                sqlParam(58).Value = _addRequestInfo.intVehiclePlateCountryID

                sqlParam(59) = New SqlClient.SqlParameter("@intVehiclePlateCategoryID", SqlDbType.Int)
                sqlParam(59).Value = _addRequestInfo.intVehiclePlateCategoryID

                sqlParam(60) = New SqlClient.SqlParameter("@intVehiclePlateTypeID", SqlDbType.Int)
                sqlParam(60).Value = _addRequestInfo.intVehiclePlateTypeID

            Else

                sqlParam(52) = New SqlClient.SqlParameter("@str_PlateCountry", SqlDbType.NVarChar, 100)
                If String.IsNullOrEmpty(_addRequestInfo.str_PlateCountry) Then
                    sqlParam(52).Value = SqlTypes.SqlString.Null
                Else
                    sqlParam(52).Value = _addRequestInfo.str_PlateCountry
                End If

                sqlParam(53) = New SqlClient.SqlParameter("@str_PlateCategory", SqlDbType.NVarChar, 100)
                If String.IsNullOrEmpty(_addRequestInfo.str_PlateCategory) Then
                    sqlParam(53).Value = SqlTypes.SqlString.Null
                Else
                    sqlParam(53).Value = _addRequestInfo.str_PlateCategory
                End If

                sqlParam(54) = New SqlClient.SqlParameter("@str_Platetype", SqlDbType.NVarChar, 100)
                If String.IsNullOrEmpty(_addRequestInfo.str_Platetype) Then
                    sqlParam(54).Value = SqlTypes.SqlString.Null
                Else
                    sqlParam(54).Value = _addRequestInfo.str_Platetype
                End If

                sqlParam(55) = New SqlClient.SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)
                If String.IsNullOrEmpty(_addRequestInfo.nvLocaleId) Then
                    sqlParam(55).Value = "en"
                Else
                    sqlParam(55).Value = _addRequestInfo.nvLocaleId
                End If

                sqlParam(56) = New SqlClient.SqlParameter("@intVehiclePlateCountryID", SqlDbType.Int)
                sqlParam(56).Value = _addRequestInfo.intVehiclePlateCountryID

                sqlParam(57) = New SqlClient.SqlParameter("@intVehiclePlateCategoryID", SqlDbType.Int)
                sqlParam(57).Value = _addRequestInfo.intVehiclePlateCategoryID

                sqlParam(58) = New SqlClient.SqlParameter("@intVehiclePlateTypeID", SqlDbType.Int)
                sqlParam(58).Value = _addRequestInfo.intVehiclePlateTypeID

            End If

            ' The reader starts as Nothing so the Finally block can test it safely even when
            ' ExecuteReader throws before assigning it.
            Dim dataReader As SqlDataReader = Nothing
            Try
                If _addRequestInfo.nvOperation = "ADDCitation" Then
                    ' "ADDCitation" runs the EP reader procedure with the 61-element array, and
                    ' any other operation runs the general ticket procedure with the 59-element
                    ' array. Both use the shared connection string in BO_Common.
                    dataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "[dbo].[GTKT_SP_TicketEPReader]", sqlParam)

                Else
                    dataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "[dbo].[GTKT_SP_TICKET]", sqlParam)

                End If


                ' Only the first row is read, and any further rows are ignored. With no rows,
                ' nothing is written to the response and the function returns False.
                If Not dataReader Is Nothing Then
                    If dataReader.HasRows Then
                        If dataReader.Read() Then
                            ' "000" marks success, and the procedure's strResult column becomes
                            ' the message text.
                            _addResponseInfo.ErrorCode = "000"
                            _addResponseInfo.ErrorMessage = dataReader("strResult").ToString()

                            ' The ticket id goes through ToString and then Integer.Parse. A NULL
                            ' or non-numeric intTicketId throws FormatException here, after
                            ' ErrorCode was already set to "000". The general handler then
                            ' overwrites the code with "111", and the return stays False because
                            ' the next line never runs.
                            _addResponseInfo.intTicketId = Integer.Parse(dataReader("intTicketId").ToString())
                            addPCN = True

                        End If
                    End If
                End If
            Catch eSQL As SqlClient.SqlException
                ' The procedure reports known failures by raising an error whose message is
                ' exactly "001" or "002". These are mapped to fixed message keys. A message with
                ' any extra text falls through to the generic branch.
                Dim msg As String = eSQL.Message
                If msg = "001" Then
                    _addResponseInfo.ErrorCode = "001"
                    _addResponseInfo.ErrorMessage = "PCNAlreadyExists"
                ElseIf msg = "002" Then
                    _addResponseInfo.ErrorCode = "002"
                    _addResponseInfo.ErrorMessage = "HandheldNotPresent"
                Else
                    ' For other SQL errors, the SQL Server error number becomes the code and the
                    ' server's message is kept as is.
                    _addResponseInfo.ErrorCode = eSQL.Number
                    _addResponseInfo.ErrorMessage = eSQL.Message
                End If

            Catch e As Exception
                ' This catches every non-SQL failure, including the Base64 and Integer.Parse
                ' errors above. All of them are reported under the single code "111" with the
                ' exception text.
                _addResponseInfo.ErrorCode = "111"
                _addResponseInfo.ErrorMessage = e.Message
            Finally
                If Not dataReader Is Nothing Then
                    ' The reader is closed on both the success and the error paths. It is only
                    ' touched when ExecuteReader actually returned one.
                    dataReader.Close()
                End If
                dataReader = Nothing
                sqlParam = Nothing
            End Try
        End Function 'addPCN()


#End Region

    End Class

End Namespace
