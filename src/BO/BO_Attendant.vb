Imports torriZa.DAL
Imports System.Data.SqlClient

Namespace BO
''' <summary>
''' Holds attendant state and the calls that look up, list, add and edit attendants and update a
''' user profile. Each method reads its inputs from private fields set through properties. It then
''' calls a stored procedure through SqlHelper with BO_Common.strConnStr, and either stores its
''' result in a field or returns a DataSet. A caller therefore sets the request first, calls the
''' method, and then reads the matching response property.
''' </summary>
Public Class BO_Attendant
    ''' <summary>
    ''' Starts at 0. isUserInDatabase overwrites it only when a row matches, so after a False return
    ''' it keeps its earlier value, which is 0 on a fresh instance.
    ''' </summary>
    Private _intAttendantId As Integer = 0
    Private _strAttendantName As String
    ''' <summary>
    ''' This text and _strErrWrongPassword are kept for callers to read through their properties,
    ''' and no method in this class reads either of them.
    ''' </summary>
    Private _strErrUserNotInDB As String = "Your username is not found in the torriZa database: Please check the spelling of your username, check that CAPS LOCK is not on, and/or contact your administrator"

    Private _strErrWrongPassword As String = "Your username/password failed to authenticate with the Windows security system. Please check both your username and password. If the problem persists please contact your administrator."
    Private _intOrganizationId As Integer
    ''' <summary>
    ''' The request and response objects are created with the instance, so AddNewUser, EditUser and
    ''' UserProfile find non-Nothing objects unless a caller assigns Nothing through a property. The
    ''' methods change the response in place rather than replacing it, so a reference taken before
    ''' the call also sees the result.
    ''' </summary>
    Private _AddNewUserRequestInfo As New AddNewUserRequestInfo
    Private _AddNewUserResponseInfo As New AddNewUserResponseInfo
    Private _EditUserRequestInfo As New EditUserRequestInfo
    Private _EditUserResponseInfo As New EditUserResponseInfo

    Private _UserProfileRequestInfo As New UserProfileRequestInfo
    Private _UserProfileResponseInfo As New UserProfileResponseInfo

    ''' <summary>
    ''' Property: strAttendantName (string): the name of the attendant
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property strAttendantName() As String
        Get
            Return _strAttendantName
        End Get
        Set(ByVal value As String)
            _strAttendantName = value
        End Set
    End Property

    ''' <summary>
    ''' Property: intAttendantId (int): Primary key of attendant in Sql database table
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal value As Integer)
            _intAttendantId = value
        End Set
    End Property

    ''' <summary>
    ''' Get Property: strErrUserNotInDB (string)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property strErrUserNotInDB() As String
        Get
            Return _strErrUserNotInDB
        End Get
        Set(ByVal value As String)
            _strErrUserNotInDB = value
        End Set
    End Property

    Public Property strErrWrongPassword() As String
        Get
            Return _strErrWrongPassword
        End Get
        Set(ByVal value As String)
            _strErrWrongPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Input to getAttendantListByOrgId only. The add and edit calls take their organization id
    ''' from their request objects, as strings.
    ''' </summary>
    Public Property intOrganizationId() As Integer
        Get
            Return _intOrganizationId
        End Get
        Set(ByVal value As Integer)
            _intOrganizationId = value
        End Set
    End Property

    ''' <summary>
    ''' Property: AddNewUserRequestInfo - Attendant class (Add New User)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AddNewUserRequestInfo() As AddNewUserRequestInfo
        Get
            Return _AddNewUserRequestInfo
        End Get
        Set(ByVal value As AddNewUserRequestInfo)
            _AddNewUserRequestInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Property: AddNewUserResponseInfo - Attendant class (Add New User)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AddNewUserResponseInfo() As AddNewUserResponseInfo
        Get
            Return _AddNewUserResponseInfo
        End Get
        Set(ByVal value As AddNewUserResponseInfo)
            _AddNewUserResponseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Property: EditUserRequestInfo - Attendant class (Edit User)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EditUserRequestInfo() As EditUserRequestInfo
        Get
            Return _EditUserRequestInfo
        End Get
        Set(ByVal value As EditUserRequestInfo)
            _EditUserRequestInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Property: EditUserResponseInfo - Attendant class (Edit User)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EditUserResponseInfo() As EditUserResponseInfo
        Get
            Return _EditUserResponseInfo
        End Get
        Set(ByVal value As EditUserResponseInfo)
            _EditUserResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' Property: UserProfileRequestInfo - Attendant class (UserProfile)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserProfileRequestInfo() As UserProfileRequestInfo
        Get
            Return _UserProfileRequestInfo
        End Get
        Set(ByVal value As UserProfileRequestInfo)
            _UserProfileRequestInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Property: UserProfileReponseInfo - Attendant class (UserProfile)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserProfileResponseInfo() As UserProfileResponseInfo
        Get
            Return _UserProfileResponseInfo
        End Get
        Set(ByVal value As UserProfileResponseInfo)
            _UserProfileResponseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Function: isUserInDatabase (boolean): True if the attendant exists in the Sql table, else false
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isUserInDatabase() As Boolean
        ' Upper bound 1 gives two slots. getAttendantListByOrgId calls the same procedure, and
        ' only the @nvOperation string and the second parameter differ between the two calls.
        Dim params(1) As SqlParameter
        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "ISUSERINDB"
        params(1) = New SqlParameter("@nvAttendantName", SqlDbType.NVarChar, 50)
        ' With no name set, the value is Nothing, which SqlClient treats as a parameter that is
        ' not supplied, unlike DBNull.Value.
        params(1).Value = _strAttendantName
        Dim dsReturn As DataSet = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Attendant]", params)

        ' Only the first table's row count decides the result. With several matching rows, row 0
        ' supplies the id and the rest are ignored.
        If dsReturn.Tables(0).Rows.Count > 0 Then
            ' The column value goes through ToString and is converted back to Integer on
            ' assignment, so 42 becomes "42" and then 42.
            _intAttendantId = dsReturn.Tables(0).Rows(0)("int_AttendantId").ToString()
            dsReturn = Nothing
            params = Nothing
            Return True
        Else
            dsReturn = Nothing
            params = Nothing
            Return False
        End If

    End Function

    ''' <summary>
    ''' Function: getAttendantListByOrgId (dataset): Gets a list of all attendants of the organization
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getAttendantListByOrgId() As DataSet
        Dim params(1) As SqlParameter
        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getAttendantListByOrgId"
        params(1) = New SqlParameter("@intOrganizationId", SqlDbType.Int)
        ' _intOrganizationId is 0 until a caller sets intOrganizationId, and 0 is then sent as is.
        params(1).Value = _intOrganizationId

        Dim ds As DataSet = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Attendant]", params)
        params = Nothing
        ' The whole DataSet, every table included, goes back uninspected, so any check for an
        ' empty result is left to the caller.
        Return ds
    End Function
    ''' <summary>
    ''' Sub: AddNewUser: Adds a user
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddNewUser()
        ' Upper bound 15 gives 16 slots, and indices 0 to 14 are assigned below, so slot 15 stays
        ' Nothing.
        Dim params(15) As SqlParameter

        ' The NVarChar parameters here are created without a size, so SqlClient sizes each one
        ' from its value.
        params(0) = New SqlParameter("@nvOrganizationID", SqlDbType.NVarChar)
        params(0).Value = _AddNewUserRequestInfo.nvOrganizationID

        params(1) = New SqlParameter("@intGroupID", SqlDbType.Int)
        params(1).Value = _AddNewUserRequestInfo.intGroupID

        params(2) = New SqlParameter("@nvAttendantName", SqlDbType.NVarChar)
        params(2).Value = _AddNewUserRequestInfo.nvAttendantName

        params(3) = New SqlParameter("@nvAttendantAddress", SqlDbType.NVarChar)
        ' The address is always sent as SQL NULL through DBNull.Value, and no request field feeds
        ' it.
        params(3).Value = DBNull.Value

        params(4) = New SqlParameter("@nvLoginPrintID", SqlDbType.NVarChar)
        params(4).Value = _AddNewUserRequestInfo.nvLoginPrintID

        params(5) = New SqlParameter("@nvPhoneNumberForDocuments", SqlDbType.NVarChar)
        params(5).Value = _AddNewUserRequestInfo.nvPhoneNumberForDocuments

        params(6) = New SqlParameter("@nvEmailAddress", SqlDbType.NVarChar)
        params(6).Value = _AddNewUserRequestInfo.nvEmailAddress

        params(7) = New SqlParameter("@nvPasswordHash", SqlDbType.NVarChar)
        params(7).Value = _AddNewUserRequestInfo.nvPasswordHash

        params(8) = New SqlParameter("@nvSecurityMechanism", SqlDbType.NVarChar)
        params(8).Value = _AddNewUserRequestInfo.nvSecurityMechanism

        params(9) = New SqlParameter("@intLoggedAttendantID", SqlDbType.Int)
        ' The acting attendant is taken from intAttendantID here. EditUser reads
        ' intLoggedAttendantID for this same parameter and sends intAttendantID separately.
        params(9).Value = _AddNewUserRequestInfo.intAttendantID

        params(10) = New SqlParameter("@bitAttendantIsActiveOnStreet", SqlDbType.Bit)
        params(10).Value = _AddNewUserRequestInfo.bitAttendantIsActiveOnStreet

        params(11) = New SqlParameter("@bitAttendantIsActive", SqlDbType.Bit)
        params(11).Value = _AddNewUserRequestInfo.bitAttendantIsActive

        params(12) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
        params(12).Value = _AddNewUserRequestInfo.nvLocaleID


        params(13) = New SqlParameter("@bitAdmin", SqlDbType.Bit)
        params(13).Value = _AddNewUserRequestInfo.bitAdmin

        params(14) = New SqlParameter("@nvLocalizationNames", SqlDbType.NVarChar)
        params(14).Value = _AddNewUserRequestInfo.nvLocalizationNames
        Try
            ' ExecuteScalar returns the first column of the first row as an Object, which is
            ' converted to String on assignment; with no rows it is Nothing.
            Dim UserID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_InsertAttendant]", params)

            ' Success is reported as code "000" with the returned scalar placed in ErrorMessage,
            ' so on success that field holds the procedure's result value, not a message.
            _AddNewUserResponseInfo.ErrorCode = "000"
            _AddNewUserResponseInfo.ErrorMessage = UserID

        Catch ex As SqlException
            ' return err info
            _AddNewUserResponseInfo.ErrorCode = ex.Number
            ' On a SqlException, ErrorCode gets the SQL Server error number as text, so 2627
            ' becomes "2627". Other exception types are not caught here, and they reach the caller
            ' with the response left as it was.
            _AddNewUserResponseInfo.ErrorMessage = ex.Message
        Finally
            ' clean up
            params = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sub: EditUser: Edits a user
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EditUser()
        ' Upper bound 16 gives 17 slots, and 0 to 15 are assigned. These are the same fifteen
        ' names as AddNewUser plus @intAttendantID, so slot 16 stays Nothing.
        Dim params(16) As SqlParameter

        params(0) = New SqlParameter("@nvOrganizationID", SqlDbType.NVarChar)
        params(0).Value = _EditUserRequestInfo.nvOrganizationID

        params(1) = New SqlParameter("@intGroupID", SqlDbType.Int)
        params(1).Value = _EditUserRequestInfo.intGroupID

        params(2) = New SqlParameter("@nvAttendantName", SqlDbType.NVarChar)
        params(2).Value = _EditUserRequestInfo.nvAttendantName

        params(3) = New SqlParameter("@nvAttendantAddress", SqlDbType.NVarChar)
        params(3).Value = DBNull.Value

        params(4) = New SqlParameter("@nvLoginPrintID", SqlDbType.NVarChar)
        params(4).Value = _EditUserRequestInfo.nvLoginPrintID

        params(5) = New SqlParameter("@nvPhoneNumberForDocuments", SqlDbType.NVarChar)
        params(5).Value = _EditUserRequestInfo.nvPhoneNumberForDocuments

        params(6) = New SqlParameter("@nvEmailAddress", SqlDbType.NVarChar)
        params(6).Value = _EditUserRequestInfo.nvEmailAddress

        params(7) = New SqlParameter("@nvPasswordHash", SqlDbType.NVarChar)
        params(7).Value = _EditUserRequestInfo.nvPasswordHash

        params(8) = New SqlParameter("@nvSecurityMechanism", SqlDbType.NVarChar)
        params(8).Value = _EditUserRequestInfo.nvSecurityMechanism

        params(9) = New SqlParameter("@intLoggedAttendantID", SqlDbType.Int)
        params(9).Value = _EditUserRequestInfo.intLoggedAttendantID

        params(10) = New SqlParameter("@bitAttendantIsActiveOnStreet", SqlDbType.Bit)
        params(10).Value = _EditUserRequestInfo.bitAttendantIsActiveOnStreet

        params(11) = New SqlParameter("@bitAttendantIsActive", SqlDbType.Bit)
        params(11).Value = _EditUserRequestInfo.bitAttendantIsActive

        params(12) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
        params(12).Value = _EditUserRequestInfo.nvLocaleID

        params(13) = New SqlParameter("@bitAdmin", SqlDbType.Bit)
        params(13).Value = _EditUserRequestInfo.bitAdmin

        params(14) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        ' Sent alongside @intLoggedAttendantID. The two come from different request fields, so
        ' their values can differ.
        params(14).Value = _EditUserRequestInfo.intAttendantID

        params(15) = New SqlParameter("@nvLocalizationNames", SqlDbType.NVarChar)
        params(15).Value = _EditUserRequestInfo.nvLocalizationNames

        Try
            ' Uses the same result rule as AddNewUser: "000" plus the scalar on success, and the
            ' SqlException number and message otherwise.
            Dim UserID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_UpdateAttendant]", params)

            _EditUserResponseInfo.ErrorCode = "000"
            _EditUserResponseInfo.ErrorMessage = UserID

        Catch ex As SqlException
            ' return err info
            _EditUserResponseInfo.ErrorCode = ex.Number
            _EditUserResponseInfo.ErrorMessage = ex.Message
        Finally
            ' clean up
            params = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sub: UserProfile: update user profile
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UserProfile()
        ' Upper bound 8 gives nine slots, and 0 to 7 are assigned. They cover only profile fields,
        ' with no organization, group, flags or acting attendant.
        Dim params(8) As SqlParameter

        params(0) = New SqlParameter("@intAttendantID", SqlDbType.NVarChar)
        params(0).Value = _UserProfileRequestInfo.intAttendantID

        params(1) = New SqlParameter("@nvAttendantName", SqlDbType.NVarChar)
        params(1).Value = _UserProfileRequestInfo.nvAttendantName

        params(2) = New SqlParameter("@nvPhoneNumberForDocuments", SqlDbType.NVarChar)
        params(2).Value = _UserProfileRequestInfo.nvPhoneNumberForDocuments

        params(3) = New SqlParameter("@nvEmailAddress", SqlDbType.NVarChar)
        params(3).Value = _UserProfileRequestInfo.nvEmailAddress

        params(4) = New SqlParameter("@nvPasswordHash", SqlDbType.NVarChar)
        params(4).Value = _UserProfileRequestInfo.nvPasswordHash

        params(5) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
        params(5).Value = _UserProfileRequestInfo.nvLocaleID

        params(6) = New SqlParameter("@nvLoginPrintID", SqlDbType.NVarChar)
        params(6).Value = _UserProfileRequestInfo.nvLoginPrintID

        params(7) = New SqlParameter("@nvLocalizationNames", SqlDbType.NVarChar)
        params(7).Value = _UserProfileRequestInfo.nvLocalizationNames
        Try
            ' Calls a different procedure from the add and edit paths, but the response follows
            ' the same "000"-or-error-number rule.
            Dim UserID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_InsertUserProfile]", params)
            _UserProfileResponseInfo.ErrorCode = "000"
            _UserProfileResponseInfo.ErrorMessage = UserID

        Catch ex As SqlException
            ' return err info
            _UserProfileResponseInfo.ErrorCode = ex.Number
            _UserProfileResponseInfo.ErrorMessage = ex.Message
        Finally
            ' clean up
            params = Nothing
        End Try
    End Sub
End Class
End Namespace
