Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Data
Imports torriZa.DAL

Imports System.Web.UI.WebControls

Namespace BO

    ''' <summary>
    ''' Holds one user's permission flags for a form plus the messages shown when a permission is
    ''' missing, and checks Windows credentials through LogonUser. All state sits in public fields.
    ''' A flag read before getFormRightsByGroupId has filled it stays at its current value, which is
    ''' False on a new instance.
    ''' </summary>
    Public Class Authorisation
        ''' <summary>
        ''' Standard Win32 values passed to LogonUser: the default logon provider and the
        ''' interactive logon type.
        ''' </summary>
        Private Const LOGON32_PROVIDER_DEFAULT As Integer = 0
        Private Const LOGON32_LOGON_INTERACTIVE As Integer = 2
        Public bool_isauthread As Boolean
        Public bool_isauthedit As Boolean
        Public bool_isauthdelete As Boolean
        Public bool_isauthadmin As Boolean
        Public bool_isauthadd As Boolean
        Public bool_isauthviewall As Boolean
        ''' <summary>
        ''' These message fields start empty and most are then replaced by the constructor.
        ''' str_ReasonForFailure is not set there, so it stays empty until is_authWindows records
        ''' why a logon failed.
        ''' </summary>
        Public str_ReasonForReadFailure As String = ""
        Public str_ReasonForOperationFailure As String = ""
        Public str_ReasonForFailure As String = ""
        Public str_ReasonForEditFailure As String = ""
        Public str_ReasonForAddFailure As String = ""
        Public str_ReasonForDeleteFailure As String = ""

        Sub New()
            str_ReasonForReadFailure = "You do not have permission to access this form. Please contact your administrator to modify your permissions, or ask another user with sufficient permissions to login and work on this item for you."
            str_ReasonForOperationFailure = "You do not have permission to perform Add/Edit operation on this form. Please contact your administrator to modify your permissions, or ask another user with sufficient permissions to login and work on this item for you."
            str_ReasonForEditFailure = "You do not have permission to perform Edit operation on this form. Please contact your administrator to modify your permissions, or ask another user with sufficient permissions to login and work on this item for you."
            str_ReasonForAddFailure = "You do not have permission to perform Add operation on this form. Please contact your administrator to modify your permissions, or ask another user with sufficient permissions to login and work on this item for you."
            str_ReasonForDeleteFailure = "You do not have permission to perform Delete operation on this form. Please contact your administrator to modify your permissions, or ask another user with sufficient permissions to login and work on this item for you."
        End Sub

        ''' <summary>
        ''' The base implementation returns False for any organisation ID. It is Overridable, so a
        ''' derived class can replace it.
        ''' </summary>
        Public Overridable Function is_auththisorganisation(Optional ByVal int_organisation As Integer = 0) As Boolean

            Return False
        End Function

        Public Overridable Function is_auththisoperation(Optional ByVal init_operation As Boolean = False) As Boolean

        End Function


        ''' <summary>
        ''' Calls the security stored procedure with operation getFormRightsByGroupId for this
        ''' attendant and form name. It then copies six bit columns from the first returned row into
        ''' the flags; any further rows are ignored.
        ''' </summary>
        Public Overridable Sub getFormRightsByGroupId(ByVal intAttendantId As Integer, ByVal strFormName As String)

            ' In Visual Basic an upper bound of 2 gives three slots, 0 through 2, one for each
            ' parameter set below.
            Dim sqlParams(2) As SqlClient.SqlParameter
            sqlParams(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            sqlParams(0).Value = "getFormRightsByGroupId"
            sqlParams(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
            sqlParams(1).Value = intAttendantId
            sqlParams(2) = New SqlClient.SqlParameter("@nvFormName", SqlDbType.NVarChar, 100)
            sqlParams(2).Value = strFormName
            Dim ds As DataSet
            ds = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_SecurityAuthorisation]", sqlParams)
            sqlParams = Nothing
            If Not (ds Is Nothing) Then
                ' When the procedure returns no rows, the flags are left untouched and keep
                ' whatever an earlier call or the default False gave them.
                If ds.Tables(0).Rows.Count > 0 Then
                    ' Each column value is converted to text and then implicitly to Boolean, so
                    ' column values that render as True or False map directly onto the flags.
                    bool_isauthread = ds.Tables(0).Rows(0)("bit_read").ToString()
                    bool_isauthedit = ds.Tables(0).Rows(0)("bit_edit").ToString()
                    bool_isauthdelete = ds.Tables(0).Rows(0)("bit_delete").ToString()
                    bool_isauthadmin = ds.Tables(0).Rows(0)("bit_admin").ToString()
                    bool_isauthadd = ds.Tables(0).Rows(0)("bit_add").ToString()
                    bool_isauthviewall = ds.Tables(0).Rows(0)("bit_viewall").ToString()

                End If
            End If
            ds = Nothing

        End Sub
        ''' <summary>
        ''' Checks a Windows user name and password by calling LogonUser against a domain or machine
        ''' name taken from the application settings. On a failed logon it stores the Windows error
        ''' text in str_ReasonForFailure. It closes any token it obtained before returning.
        ''' </summary>
        Public Overridable Function is_authWindows(ByVal str_userName As String, ByVal str_passWord As String) As Boolean
            Dim mtAppSettReader As System.Configuration.AppSettingsReader
            Dim phToken As IntPtr = New System.IntPtr(0)
            Dim machineName As String = ""
            Dim result As Boolean
            phToken = IntPtr.Zero

            '  Instantiate an Application Settings Reader to get our settings
            mtAppSettReader = New System.Configuration.AppSettingsReader
            ' MachineName is read first and serves as the fallback. If this read throws, the name
            ' stays empty and the failure is only passed to CreateEvent.
            Try
                machineName = CType(mtAppSettReader.GetValue("MachineName", machineName.GetType), String)
            Catch e As Exception
                CreateEvent("Read of machine name from config file for :" & str_userName & "failed")
            End Try
            Try
                ' A readable DomainName replaces the machine name, so the domain wins whenever
                ' both settings can be read. For example, MachineName HOST1 with DomainName DOM1
                ' logs on against DOM1. If DomainName is missing, HOST1 is used.
                machineName = CType(mtAppSettReader.GetValue("DomainName", machineName.GetType), String)
            Catch e As Exception
                ' The name is still empty only if neither setting could be read. In that case no
                ' logon is attempted and False is returned with a reason.
                If machineName = String.Empty Then
                    CreateEvent("Attempted Login of :" & str_userName & "due to inability to read domain name or machine name")
                    str_ReasonForFailure = "Attempted Login of :" & str_userName & "aborted due to inability to read machine name or domain name"
                    Return False
                Else
                    CreateEvent("Read of domain name from config file for :" & str_userName & "failed, but can proceed with machine name: " & machineName)
                End If
            End Try
            ' Ok at this point we can assume that either the domain name or machine name is filled and we can proceed 
            'Call the LogonUser function
            Dim returnValue As Boolean = LogonUser(str_userName, machineName, str_passWord, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, phToken)

            If False = returnValue Then

                ' Visual Basic Declare statements keep the last Win32 error, so this returns
                ' LogonUser's failure code. GetErrorMessage turns it into text and throws if
                ' Windows has no message for it, and that exception leaves this method.
                Dim ret As Integer = System.Runtime.InteropServices.Marshal.GetLastWin32Error()
                str_ReasonForFailure = GetErrorMessage(ret)
                result = False
            Else
                result = True

            End If

            ' A successful LogonUser sets the token to a non-zero handle. Closing it here means
            ' each check does not leave an open handle behind.
            If Not phToken = IntPtr.Zero Then
                CloseHandle(phToken)
            End If

            Return result

        End Function
        Public Overridable Function is_authThisPage(Optional ByVal int_userID As Integer = 0, Optional ByVal nv_formName As String = "") As Boolean

        End Function

        ''' <summary>
        ''' The base implementation accepts any user name.
        ''' </summary>
        Public Overridable Function is_authSystem(ByVal str_userName As String) As Boolean
            Return True

        End Function

        Private Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername As [String], _
             ByVal lpszDomain As [String], ByVal lpszPassword As [String], _
             ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, _
             ByRef phToken As IntPtr) As Boolean

        ''' <summary>
        ''' Declared without Auto, so the ANSI entry point is bound and the buffer it allocates
        ''' holds ANSI text. GetErrorMessage reads that buffer with PtrToStringAnsi for this reason.
        ''' </summary>
        Private Declare Function FormatMessage Lib "kernel32.dll" Alias "FormatMessage" ( _
                                            ByVal dwFlags As Integer, _
                                            ByRef lpSource As IntPtr, _
                                            ByVal dwMessageId As Integer, _
                                            ByVal dwLanguageId As Integer, _
                                            ByRef lpBuffer As IntPtr, _
                                            ByVal nSize As Integer, _
                                            ByRef Arguments As IntPtr) As Integer

        ''' <summary>
        ''' These flags make FormatMessage allocate the buffer itself, take the text from the system
        ''' message table and ignore insert sequences. With allocation requested, msgSize is only
        ''' the minimum number of characters to allocate.
        ''' </summary>
        Private Const FORMAT_MESSAGE_ALLOCATE_BUFFER As Integer = &H100
        Private Const FORMAT_MESSAGE_IGNORE_INSERTS As Integer = &H200
        Private Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000
        Private Const msgSize As Integer = 255

        ''' <summary>
        ''' Turns a Win32 error code into its system message text. A zero return, meaning no text
        ''' was produced, is raised as an exception instead of yielding an empty string.
        ''' </summary>
        Private Shared Function GetErrorMessage(ByVal errorCode As Integer) As String
            Dim lpMsgBuf As IntPtr = IntPtr.Zero
            Dim dwFlags As Integer = FORMAT_MESSAGE_ALLOCATE_BUFFER Or FORMAT_MESSAGE_FROM_SYSTEM Or FORMAT_MESSAGE_IGNORE_INSERTS

            Dim ptrlpSource As IntPtr = IntPtr.Zero
            Dim prtArguments As IntPtr = IntPtr.Zero

            ' lpMsgBuf is passed ByRef so FormatMessage can write back the address of the buffer
            ' it allocated. retVal is the character count, not including the terminating null, and
            ' is used as the copy length.
            Dim retVal As Integer = FormatMessage(dwFlags, ptrlpSource, errorCode, 0, lpMsgBuf, msgSize, prtArguments)
            If retVal = 0 Then
                Throw New System.Exception("Failed to format message for error code " & errorCode.ToString & ". ")
            End If

            ' FormatMessage allocated the text with LocalAlloc, so it is copied and then freed with LocalFree.
            Dim strMessage As String = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(lpMsgBuf, retVal)
            LocalFree(lpMsgBuf)
            Return strMessage

        End Function

        Private Declare Function LocalFree Lib "kernel32.dll" (ByVal hMem As IntPtr) As IntPtr

        Private Declare Function CloseHandle Lib "kernel32.dll" Alias "CloseHandle" ( _
            ByVal handle As IntPtr) As Boolean
        Private Sub CreateEvent(ByVal X As String)

        End Sub
        ''' <summary>
        ''' Stores a new password hash for an attendant through the UpdatePassword procedure, along
        ''' with the locale, the change time and the forgotten-password flag. A database failure is
        ''' reported as ErrorCode "111" with the exception message instead of being thrown. Success
        ''' gives "000".
        ''' </summary>
        Public Function UpdatePassword(ByVal objRequest As UpdatePasswordRequestInfo) As UpdatePasswordResponseInfo

            Dim sqlParams(4) As SqlClient.SqlParameter
            Dim updatePasswordInfo As New UpdatePasswordResponseInfo

            sqlParams(0) = New SqlClient.SqlParameter("@nv_PasswordHash", SqlDbType.NVarChar, 100)
            sqlParams(0).Value = objRequest.nv_PasswordHash
            sqlParams(1) = New SqlClient.SqlParameter("@int_AttendantID", SqlDbType.Int)
            sqlParams(1).Value = objRequest.int_AttendantID
            sqlParams(2) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            sqlParams(2).Value = objRequest.nvLocaleID

            sqlParams(3) = New SqlClient.SqlParameter("@dtPasswordChanged", SqlDbType.DateTime)
            sqlParams(3).Value = objRequest.dtPasswordChanged

            sqlParams(4) = New SqlClient.SqlParameter("@isForgetPassword", SqlDbType.Bit)
            sqlParams(4).Value = objRequest.isForgetPassword

            Try
                SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_UpdatePassword]", sqlParams)
                updatePasswordInfo.ErrorCode = "000"

            Catch ex As Exception

                updatePasswordInfo.ErrorCode = "111"
                updatePasswordInfo.ErrorMessage = ex.Message
            End Try

            sqlParams = Nothing

            Return updatePasswordInfo
        End Function
        ''' <summary>
        ''' A shorter variant that sends only the hash and attendant ID to the same procedure. It
        ''' returns True whenever the call completes; a database exception propagates to the caller
        ''' instead of producing False.
        ''' </summary>
        Public Function UpdatedPassword(ByVal nv_PasswordHash As String, ByVal int_AttendantID As Integer) As Boolean

            Dim sqlParams(1) As SqlClient.SqlParameter
            sqlParams(0) = New SqlClient.SqlParameter("@nv_PasswordHash", SqlDbType.NVarChar, 100)
            sqlParams(0).Value = nv_PasswordHash
            sqlParams(1) = New SqlClient.SqlParameter("@int_AttendantID", SqlDbType.Int)
            sqlParams(1).Value = int_AttendantID

            SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_UpdatePassword]", sqlParams)
            sqlParams = Nothing

            Dim updatePaswd As New Boolean

            updatePaswd = True


            Return updatePaswd
        End Function

    End Class

End Namespace
