' Reads enforcement zones from the database through one stored procedure, GTKT_SP_EnforcementZone,
' whose @nvOperation parameter selects which query runs. Three of the four lookups take their key
' from a property that must be set on the instance first. The ticket lookup takes its key as an
' argument instead. Each lookup returns the first table of the result unchanged, and the class
' implements IDisposable so callers can wrap it in a Using block.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
    Public Class BO_EnforcementZone
        Implements IDisposable

#Region "Properties"
        ''' <summary>
        ''' Holds the filter keys read by the parameterless lookups; a key that was never assigned
        ''' stays at the Integer default of 0 and is sent to the procedure as 0.
        ''' </summary>
        Public Property intLocationId() As Integer
            Get
                Return _intLocationId
            End Get
            Set(ByVal Value As Integer)
                _intLocationId = Value
            End Set
        End Property
        Private _intLocationId As Integer

        Public Property intAttendantId() As Integer
            Get
                Return _intAttendantId
            End Get
            Set(ByVal Value As Integer)
                _intAttendantId = Value
            End Set
        End Property
        Private _intAttendantId As Integer

        Public Property intOrganisationID() As Integer
            Get
                Return _intOrganisationID
            End Get
            Set(ByVal Value As Integer)
                _intOrganisationID = Value
            End Set
        End Property
        Private _intOrganisationID As Integer

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Retrieves a list of enforcement zones given a TicketId
        ''' </summary>
        ''' <param name="intTicketId">int</param>
        ''' <returns>System.Data.DataTable</returns>
        Public Function getEZoneListByTicketId(ByVal intTicketId As Integer) As System.Data.DataTable

            ' VB array bounds are inclusive, so sqlParams(1) holds two parameters: the operation
            ' selector and the ticket key.
            Dim sqlParams(1) As SqlParameter

            sqlParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            sqlParams(0).Value = "getAllEnforcementZonesForAttendant"

            sqlParams(1) = New SqlParameter("@intTicketId", SqlDbType.Int)
            sqlParams(1).Value = intTicketId

            ' The helper opens its own connection from BO_Common.strConnStr, and Tables(0) is
            ' taken directly, so the procedure must return at least one result set or this line
            ' throws.
            Dim dt As System.Data.DataTable = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_EnforcementZone]", sqlParams).Tables(0)
            sqlParams = Nothing
            Return dt
        End Function

        ''' <summary>
        ''' Method that retrieves a datatable containing enforcementZone's and associated authority names
        ''' </summary>
        ''' <returns>System.Data.DataTable</returns>
        Public Function getEZoneListByLocationId() As System.Data.DataTable
            ' Reads _intLocationId, so intLocationId must be assigned before this call.
            Dim sqlParams(1) As SqlParameter
            sqlParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            sqlParams(0).Value = "GETListByLocationId"
            sqlParams(1) = New SqlParameter("@intLocationId", SqlDbType.NVarChar, 50)
            sqlParams(1).Value = _intLocationId

            Dim dt As System.Data.DataTable = Nothing
            dt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, _
                                                     "[dbo].GTKT_SP_EnforcementZone", sqlParams).Tables(0)
            sqlParams = Nothing

            getEZoneListByLocationId = dt
        End Function

        ''' <summary>
        ''' Gets all enforcement zones associated with the specified attendant ID
        ''' </summary>
        Public Function getAllEnforcementZonesByAttendantID() As System.Data.DataTable
            ' Same pattern keyed on _intAttendantId; set intAttendantId first, otherwise 0 is
            ' sent.
            Dim sqlParams(1) As SqlParameter
            sqlParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            sqlParams(0).Value = "getAllEnforcementZonesByAttendantID"
            sqlParams(1) = New SqlParameter("@intAttendantId", SqlDbType.Int)
            sqlParams(1).Value = _intAttendantId

            Dim dt As System.Data.DataTable = Nothing
            dt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, _
                                                     "[dbo].GTKT_SP_EnforcementZone", sqlParams).Tables(0)
            sqlParams = Nothing

            getAllEnforcementZonesByAttendantID = dt
        End Function

        ''' <summary>
        ''' Method that retrieves a datatable containing enforcementZone's and associated authority names based on organisation ID
        ''' </summary>
        ''' <returns>System.Data.DataTable</returns>
        Public Function getEZoneListByOrgId() As System.Data.DataTable

            ' Keyed on _intOrganisationID, which intOrganisationID must have set; only the
            ' operation name and the key parameter differ from the other lookups.
            Dim sqlParams(1) As SqlParameter
            sqlParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            sqlParams(0).Value = "getEZoneListByOrgId"
            sqlParams(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
            sqlParams(1).Value = _intOrganisationID

            Dim dt As System.Data.DataTable = Nothing
            dt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, _
                                                     "[dbo].GTKT_SP_EnforcementZone", sqlParams).Tables(0)
            sqlParams = Nothing

            getEZoneListByOrgId = dt
        End Function

#End Region

#Region " IDisposable Support "
        ''' <summary>
        ''' Set once the first Dispose call completes, so later calls skip the disposing branch.
        ''' </summary>
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Runs the shared cleanup with disposing True, then tells the garbage collector not to
            ' run a finalizer for this instance.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ' IDisposable
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub
#End Region

    End Class
End Namespace
