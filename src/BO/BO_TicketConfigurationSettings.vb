Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.BO
Imports torriZa.DAL
Namespace BO
''' <summary>
''' The attendant and organisation properties are not read by getPrefixByAttendantOrgID, which uses
''' its own arguments.
''' </summary>
Public Class BO_TicketConfigurationSettings
    Implements IDisposable

#Region " Declaration of Members"
    ''' <summary>
    ''' The '_intAttendantId' is used to store value of Attendant ID
    ''' </summary>
    ''' <remarks></remarks> 
    Private _intAttendantId As Integer

    ''' <summary>
    ''' The '_intOrganisationId' is used to store value of organisation ID
    ''' </summary>
    ''' <remarks></remarks> 
    Private _intOrganisationId As Integer

#End Region

#Region " Declaration of Properties "

    ''' <summary>
    ''' The '_intAttendantId' is used to store AttendantId
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intAttendantId() As Integer

        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
        End Set

    End Property
    ''' <summary>
    ''' The '_intOrganisationId' is used to store Organisation ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intOrganisationId() As Integer

        Get
            Return _intOrganisationId
        End Get
        Set(ByVal Value As Integer)
            _intOrganisationId = Value
        End Set

    End Property
#End Region

#Region "Declaration of Functions"

    ''' <summary>
    ''' This Function is used to get the prefix for attentent and organsation
    ''' </summary>
    ''' <param name="intAttendantID"></param>
    ''' <param name="intOrganisationID"></param>
    ''' <returns></returns>
    Public Function getPrefixByAttendantOrgID(ByVal intAttendantID As Integer, ByVal intOrganisationID As Integer) As String

        '''create new SQL parameters with the size of 3   
        Dim arrParams(2) As SqlParameter

        'Setting paramters to stored procedure
        arrParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        arrParams(0).Value = "getPrefixByAttendantOrgID"

        arrParams(1) = New SqlParameter("@intAttendantId", SqlDbType.Int)
        arrParams(1).Value = intAttendantID

        arrParams(2) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        arrParams(2).Value = intOrganisationID

        ' If the procedure returns DBNull, an empty string is returned; a database error is
        ' passed on to the caller.
        '''Execute the stored procedure

        Dim objResult As Object = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[BELLEZA_SP_TicketRangeAllocation]", arrParams)
        If IsDBNull(objResult) Then Return String.Empty
        Return CStr(objResult)

    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The class holds only two integers and this flag, so there is nothing to release. Dispose
        ' only records that it was called.
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
