' Reads location rows for either an organization or an attendant by calling one stored procedure
' with a different operation name. Callers set the matching property first, and each call returns
' the first result table. Disposal only records a flag.
Imports Microsoft.VisualBasic
Imports torriZa.DAL
Imports System.Data.SqlClient
Imports System.Data

Namespace BO

Public Class BO_Location
    Implements IDisposable

    Private disposedValue As Boolean = False

#Region "Class Properties"

    Public Property intOrganizationId As Integer

    Public Property intEZoneId As Integer

    Public Property intLocationId As Integer

    Public Property intAttendantId As Integer
#End Region


#Region "Function Get Location List "
    ''' <summary>
    ''' Gets the Location List.
    ''' </summary>
    Public Function getLocationList() As DataTable
        ' Two parameters (upper bound 1): the operation selector and the organization filter taken
        ' from intOrganizationId. That property must be set before the call; an unset value sends
        ' 0.
        Dim arParams(1) As SqlParameter

        arParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        arParams(0).Value = "GETALL"

        arParams(1) = New SqlParameter("@intOrganizationId", SqlDbType.Int)
        arParams(1).Value = _intOrganizationId

        Dim dt As DataTable = Nothing
        dt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Locations]", arParams).Tables(0)
        arParams = Nothing
        Return dt

    End Function
#End Region

#Region "Function Get Location List by AttendantID"
    ''' <summary>
    ''' Gets the Location List By Attendant ID.
    ''' </summary>
    Public Function getLocationbyAttendantID() As DataTable
        Dim arParams(1) As SqlParameter

        arParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        arParams(0).Value = "getLocationbyAttendantID"

        ' Same procedure as getLocationList; only the operation text and the filter parameter
        ' change, so intAttendantId must be set beforehand.
        arParams(1) = New SqlParameter("@intAttendantId", SqlDbType.Int)
        arParams(1).Value = _intAttendantId

        Dim dt As DataTable = Nothing
        dt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Locations]", arParams).Tables(0)
        arParams = Nothing
        Return dt

    End Function
#End Region


#Region "IDisposable Support"

    Protected Overridable Sub Dispose(disposing As Boolean)

        ' Nothing is released here; the flag only records that Dispose ran, so a second Dispose
        ' call has no further effect.
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region
End Class
End Namespace
