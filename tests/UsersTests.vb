Imports torriZa

''' <summary>Users, groups, login and passwords.</summary>
Public Class UsersTests

    Private Shared Function NewUser(ByVal name As String) As AddNewUserRequestInfo
        Return New AddNewUserRequestInfo With {.intAttendantID = 1, .nvOrganizationID = "1", .intGroupID = 1, .nvAttendantName = name,
            .nvLoginPrintID = name, .nvPasswordHash = "hash", .nvEmailAddress = name & "@example.org", .nvLocaleID = "en-GB", .bitAttendantIsActive = True}
    End Function

    <Fact>
    Public Sub AddNewUserAddsTheAttendant()
        ' Soap.Call takes the service type, the operation name and the request. On success,
        ' AddNewUser returns "000" and puts the new attendant's ID in ErrorMessage as text.
        Dim response As AddNewUserResponseInfo = Soap.Call(GetType(AddNewUser), "AddNewUser", NewUser("anna"))
        Assert.Equal("000", response.ErrorCode)
        ' Reads the row back by the ID parsed from ErrorMessage, which shows that the ID names the
        ' row that was just inserted.
        Assert.Equal("anna@example.org", Db.Scalar("SELECT nv_EmailAddress FROM tbl_Attendant WHERE int_AttendantID = @p0", CInt(response.ErrorMessage)))
    End Sub

    <Fact>
    Public Sub AnUnmappedDatabaseErrorReachesTheResponseWithItsNumber()
        ' A Nothing name makes the database reject the insert. The service passes the raw database
        ' error number, 50000, through as the ErrorCode instead of mapping it to a "0xx" code.
        Dim response As AddNewUserResponseInfo = Soap.Call(GetType(AddNewUser), "AddNewUser", NewUser(Nothing))
        Assert.Equal("50000", response.ErrorCode)
        Assert.Contains("nv_AttendantName", response.ErrorMessage)
    End Sub

    <Fact>
    Public Sub EditUserChangesTheAttendant()
        ' Each of these tests creates its own attendant, so it does not depend on rows left by
        ' other tests.
        Dim id = CInt(CType(Soap.Call(GetType(AddNewUser), "AddNewUser", NewUser("bert")), AddNewUserResponseInfo).ErrorMessage)
        Dim response As EditUserResponseInfo = Soap.Call(GetType(EditUser), "EditUser", New EditUserRequestInfo With {.intAttendantID = id,
            .intLoggedAttendantID = 1, .nvOrganizationID = "1", .intGroupID = 1, .nvAttendantName = "Bert B", .nvLoginPrintID = "bert",
            .nvEmailAddress = "bert@example.net", .bitAttendantIsActive = False, .nvLocaleID = "en-GB"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Bert B", Db.Scalar("SELECT nv_AttendantName FROM tbl_Attendant WHERE int_AttendantID = @p0", id))
        ' The value comes back from Scalar as a bit, and converting it to UInt64 lets the test
        ' compare it as a number whatever numeric type the driver returns.
        Assert.Equal(0UL, Convert.ToUInt64(Db.Scalar("SELECT bit_Active FROM tbl_Attendant WHERE int_AttendantID = @p0", id)))
    End Sub

    <Fact>
    Public Sub UserProfileChangesTheUsersOwnDetails()
        Dim id = CInt(CType(Soap.Call(GetType(AddNewUser), "AddNewUser", NewUser("cara")), AddNewUserResponseInfo).ErrorMessage)
        ' The operation is called by the name "cx", and it changes only the fields carried in the
        ' request. It has no logged-in attendant or group.
        Dim response As UserProfileResponseInfo = Soap.Call(GetType(UserProfile), "cx", New UserProfileRequestInfo With {.intAttendantID = id,
            .nvAttendantName = "Cara C", .nvLoginPrintID = "cara", .nvPhoneNumberForDocuments = "0100", .nvEmailAddress = "cara@example.net", .nvLocaleID = "en-GB"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("0100", Db.Scalar("SELECT nv_PhoneNumberForDocuments FROM tbl_Attendant WHERE int_AttendantID = @p0", id))
    End Sub

    <Fact>
    Public Sub GroupsAreAddedAndEditedAndNamesStayUnique()
        ' A long operation list, past 2000 characters, is stored whole.
        Dim operations = String.Join(",", Enumerable.Range(1, 600))
        ' Range(1, 600) joins to 9 one-digit, 90 two-digit and 501 three-digit numbers (1692
        ' characters) plus 599 commas, which is 2291 characters in all. The read-back below checks
        ' that nothing was cut off.
        Dim added As AddNewGroupResponseInfo = Soap.Call(GetType(AddNewGroup), "AddNewGroup", New AddNewGroupRequestInfo With {.ntxtGroupName = "Wardens",
            .intPasswordPolicy = 1, .dtEventDateTime = Now, .ntxtstrOperation = operations, .ntxtstrMenu = "3", .nvLocaleID = "en-GB", .intLoggedAttendantID = 1})
        Assert.Equal("000", added.ErrorCode)
        Dim id = CInt(added.ErrorMessage)
        Assert.Equal(operations, Db.Scalar("SELECT nt_Operations FROM tbl_Group WHERE int_GroupID = @p0", id))

        ' A second group with the same name is refused with "001" and a fixed message. Nothing is
        ' written, so no ID is returned.
        Dim again As AddNewGroupResponseInfo = Soap.Call(GetType(AddNewGroup), "AddNewGroup", New AddNewGroupRequestInfo With {.ntxtGroupName = "Wardens",
            .dtEventDateTime = Now, .nvLocaleID = "en-GB", .intLoggedAttendantID = 1})
        Assert.Equal("001", again.ErrorCode)
        Assert.Equal("This Group is not Permitted To add as new group", again.ErrorMessage)

        ' Renaming a group to a name that is not taken succeeds, and the new name is stored under
        ' the same ID.
        Dim edited As EditGroupResponseInfo = Soap.Call(GetType(EditGroup), "EditGroup", New EditGroupRequestInfo With {.intGroupID = id,
            .ntxtGroupName = "Senior wardens", .intPasswordPolicy = 2, .dtEventDateTime = Now, .ntxtstrOperation = "1", .ntxtstrMenu = "3", .nvLocaleID = "en-GB", .intLoggedAttendantID = 1})
        Assert.Equal("000", edited.ErrorCode)
        Assert.Equal("Senior wardens", Db.Scalar("SELECT nv_GroupName FROM tbl_Group WHERE int_GroupID = @p0", id))

        ' Expecting "001" here relies on a group called "Administrators" already existing in the
        ' test database, because renaming to a taken name is refused.
        Dim clash As EditGroupResponseInfo = Soap.Call(GetType(EditGroup), "EditGroup", New EditGroupRequestInfo With {.intGroupID = id,
            .ntxtGroupName = "Administrators", .dtEventDateTime = Now, .nvLocaleID = "en-GB", .intLoggedAttendantID = 1})
        Assert.Equal("001", clash.ErrorCode)
    End Sub

    <Fact>
    Public Sub PasswordsAreChangedAndForgotten()
        Dim id = CInt(CType(Soap.Call(GetType(AddNewUser), "AddNewUser", NewUser("dora")), AddNewUserResponseInfo).ErrorMessage)
        ' UpdatePassword is keyed on int_AttendantID and writes the new hash straight into
        ' tbl_Attendant.
        Dim response As UpdatePasswordResponseInfo = Soap.Call(GetType(UpdatePassword), "UpdatePassword", New UpdatePasswordRequestInfo With {
            .int_AttendantID = id, .nv_PasswordHash = "new-hash", .nvLocaleID = "en-GB", .dtPasswordChanged = Now, .isForgetPassword = True})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("new-hash", Db.Scalar("SELECT nv_PasswordHash FROM tbl_Attendant WHERE int_AttendantID = @p0", id))

        ' ForgotPassword is called through an operation also named UpdatePassword, with positional
        ' arguments (hash, then ID). It returns a value that reads as True on success, not a
        ' response object.
        Assert.True(CBool(Soap.Call(GetType(ForgotPassword), "UpdatePassword", "reset-hash", id)))
        Assert.Equal("reset-hash", Db.Scalar("SELECT nv_PasswordHash FROM tbl_Attendant WHERE int_AttendantID = @p0", id))
    End Sub

    <Fact>
    Public Sub LoginSuccessedMarksTheLoginEvent()
        ' The Login event is inserted without setting bit_Success, and Insert returns the new
        ' event ID.
        Dim eventId = Db.Insert("INSERT INTO tbl_Event (nv_ObjectType, int_ObjectID, int_AttendantID, nv_Status) VALUES ('Attendant', 1, 1, 'Login')")
        Soap.Call(GetType(LoginSuccessed), "updateSuccessBit", CInt(eventId))
        ' After updateSuccessBit runs on that event ID, bit_Success must read as 1.
        Assert.Equal(1UL, Convert.ToUInt64(Db.Scalar("SELECT bit_Success FROM tbl_Event WHERE int_EventID = @p0", eventId)))
    End Sub

End Class
