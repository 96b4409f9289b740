' Inserts and edits user groups by sending request fields as typed parameters to stored
' procedures, then turning the outcome into an error code and message. A caller sets
' AddNewGroupRequestInfo or EditGroupRequestInfo, calls AddNewGroup or EditGroup, and then reads
' the matching response object, so one instance carries state between those steps. The outcomes
' are: "000" plus the procedure's returned scalar on success; "001" plus a fixed text when the
' server error text is exactly "001"; the SQL error number and text for other SQL errors; and
' "111" plus the exception text for anything else. Only the procedure call sits inside the Try, so
' a failure while building parameters, such as a request set to Nothing, still throws to the
' caller.
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
    Public Class BO_Group
        ''' <summary>
        ''' All four request and response objects start as empty instances, so a response can be
        ''' read before any call. Both methods write into these same objects rather than new ones,
        ''' so a second call overwrites the result of the first.
        ''' </summary>
        Private _AddNewGroupResponseInfo As New AddNewGroupResponseInfo
        Private _AddNewGroupRequestInfo As New AddNewGroupRequestInfo
        Private _EditGroupResponseInfo As New EditGroupResponseInfo
        Private _EditGroupRequestInfo As New EditGroupRequestInfo
        Public Property AddNewGroupRequestInfo() As AddNewGroupRequestInfo
            Get
                Return _AddNewGroupRequestInfo
            End Get
            Set(value As AddNewGroupRequestInfo)
                _AddNewGroupRequestInfo = value
            End Set
        End Property

        Public Property AddNewGroupResponseInfo() As AddNewGroupResponseInfo
            Get
                Return _AddNewGroupResponseInfo
            End Get
            Set(value As AddNewGroupResponseInfo)
                _AddNewGroupResponseInfo = value
            End Set
        End Property
        Public Property EditGroupRequestInfo() As EditGroupRequestInfo
            Get
                Return _EditGroupRequestInfo
            End Get
            Set(value As EditGroupRequestInfo)
                _EditGroupRequestInfo = value
            End Set
        End Property

        Public Property EditGroupResponseInfo() As EditGroupResponseInfo
            Get
                Return _EditGroupResponseInfo
            End Get
            Set(value As EditGroupResponseInfo)
                _EditGroupResponseInfo = value
            End Set
        End Property
        ''' <summary>
        ''' Fills the parameter slots from AddNewGroupRequestInfo and runs GTKT_SP_InsertNewGroup
        ''' through SqlHelper.ExecuteScalar on BO_Common.strConnStr. The first column of the first
        ''' row is stored as text in ErrorMessage, so on success ErrorMessage carries the returned
        ''' value rather than a message.
        ''' </summary>
        Public Sub AddNewGroup()
            Dim sqlParemeters(9) As SqlParameter

            ' ADO.NET cuts longer values to the declared size when sending, so 2000 characters is
            ' the most this call passes for the name, and 4000 for the operation and menu strings.
            sqlParemeters(0) = New SqlParameter("@ntxtGroupName", SqlDbType.NVarChar, 2000)
            sqlParemeters(0).Value = AddNewGroupRequestInfo.ntxtGroupName

            sqlParemeters(1) = New SqlParameter("@intPasswordPolicy", SqlDbType.Int)
            sqlParemeters(1).Value = AddNewGroupRequestInfo.intPasswordPolicy

            ' The value is converted to a SQL bit only when the command runs. A value that cannot
            ' be converted therefore fails inside the Try and ends in one of the catch branches,
            ' not here.
            sqlParemeters(2) = New SqlParameter("@strBitEnableValues", SqlDbType.Bit)
            sqlParemeters(2).Value = AddNewGroupRequestInfo.strBitEnableValues

            sqlParemeters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            sqlParemeters(3).Value = AddNewGroupRequestInfo.dtEventDateTime

            sqlParemeters(4) = New SqlParameter("@ntxtstrOperation", SqlDbType.NVarChar, 4000)
            sqlParemeters(4).Value = AddNewGroupRequestInfo.ntxtstrOperation

            sqlParemeters(5) = New SqlParameter("@ntxtstrMenu", SqlDbType.NVarChar, 4000)
            sqlParemeters(5).Value = AddNewGroupRequestInfo.ntxtstrMenu

            sqlParemeters(6) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            sqlParemeters(6).Value = AddNewGroupRequestInfo.nvLocaleID

            sqlParemeters(7) = New SqlParameter("@intLoggedAttendantID", SqlDbType.Int)
            sqlParemeters(7).Value = AddNewGroupRequestInfo.intLoggedAttendantID

            ' No size is given, so ADO.NET infers the size from the value at execution instead of
            ' cutting it to a fixed length.
            sqlParemeters(8) = New SqlParameter("@nvLocalizationNames", SqlDbType.NVarChar)
            sqlParemeters(8).Value = AddNewGroupRequestInfo.nvLocalizationNames

            Try
                Dim returnGroupId As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_InsertNewGroup]", sqlParemeters)
                _AddNewGroupResponseInfo.ErrorCode = "000"
                _AddNewGroupResponseInfo.ErrorMessage = returnGroupId
            Catch sqlException As SqlClient.SqlException
                Dim sqlexp As String = sqlException.Message
                ' The comparison is against the whole message text. Only a server error whose
                ' message is exactly "001" gets code "001" and the fixed text; any other wording,
                ' even one containing 001, takes the Else branch.
                If sqlexp = "001" Then
                    _AddNewGroupResponseInfo.ErrorCode = "001"
                    _AddNewGroupResponseInfo.ErrorMessage = "This Group is not Permitted To add as new group"
                Else
                    ' Number is an Integer, so ErrorCode gets its decimal text; for example,
                    ' server error 2627 becomes "2627".
                    _AddNewGroupResponseInfo.ErrorCode = sqlException.Number
                    _AddNewGroupResponseInfo.ErrorMessage = sqlException.Message
                End If

            Catch ex As Exception
                ' Every non-SQL failure shares code "111", for example a bad connection string or
                ' a parameter value that cannot be converted.
                _AddNewGroupResponseInfo.ErrorCode = "111"
                _AddNewGroupResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParemeters = Nothing
            End Try
        End Sub
        Public Sub EditGroup()
            Dim sqlParemeters(10) As SqlParameter

            sqlParemeters(0) = New SqlParameter("@ntxtGroupName", SqlDbType.NVarChar, 4000)
            sqlParemeters(0).Value = EditGroupRequestInfo.ntxtGroupName

            sqlParemeters(1) = New SqlParameter("@intPasswordPolicy", SqlDbType.Int)
            sqlParemeters(1).Value = EditGroupRequestInfo.intPasswordPolicy

            sqlParemeters(2) = New SqlParameter("@strBitEnableValues", SqlDbType.Bit)
            sqlParemeters(2).Value = EditGroupRequestInfo.strBitEnableValues

            sqlParemeters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            sqlParemeters(3).Value = EditGroupRequestInfo.dtEventDateTime

            sqlParemeters(4) = New SqlParameter("@ntxtstrOperation", SqlDbType.NVarChar, 4000)
            sqlParemeters(4).Value = EditGroupRequestInfo.ntxtstrOperation

            sqlParemeters(5) = New SqlParameter("@ntxtstrMenu", SqlDbType.NVarChar, 4000)
            sqlParemeters(5).Value = EditGroupRequestInfo.ntxtstrMenu

            sqlParemeters(6) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            sqlParemeters(6).Value = EditGroupRequestInfo.nvLocaleID

            sqlParemeters(7) = New SqlParameter("@intGroupID", SqlDbType.Int)
            sqlParemeters(7).Value = EditGroupRequestInfo.intGroupID

            sqlParemeters(8) = New SqlParameter("@intLoggedAttendantID", SqlDbType.Int)
            sqlParemeters(8).Value = EditGroupRequestInfo.intLoggedAttendantID

            sqlParemeters(9) = New SqlParameter("@nvLocalizationNames", SqlDbType.NVarChar)
            sqlParemeters(9).Value = EditGroupRequestInfo.nvLocalizationNames

            Try
                Dim returnGroupId As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_EditGroup]", sqlParemeters)
                _EditGroupResponseInfo.ErrorCode = "000"
                _EditGroupResponseInfo.ErrorMessage = returnGroupId
            Catch sqlException As SqlClient.SqlException
                Dim sqlexp As String = sqlException.Message
                If sqlexp = "001" Then
                    _EditGroupResponseInfo.ErrorCode = "001"
                    ' Callers see only this fixed text for the "001" case, never the server's own
                    ' message, and it differs from the text AddNewGroup uses.
                    _EditGroupResponseInfo.ErrorMessage = "This action is not permitted on this PCN as it is not in a removal stage where this action is permitted. Please check the ticket history to determine what action has been taken."
                Else
                    _EditGroupResponseInfo.ErrorCode = sqlException.Number
                    _EditGroupResponseInfo.ErrorMessage = sqlException.Message
                End If
            Catch ex As Exception
                _EditGroupResponseInfo.ErrorCode = "111"
                _EditGroupResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParemeters = Nothing
            End Try
        End Sub
    End Class

End Namespace
