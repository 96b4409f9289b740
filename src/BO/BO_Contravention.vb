' Fetches contravention lists from one stored procedure, choosing the query by an operation name
' and filtering by whichever id property was set beforehand. Callers set intOrganizationId or
' intAttendantID first, then call the matching get method, and each method returns only the first
' result table. Dispose releases nothing and only records that it ran.
Imports torriZa.DAL
Imports System.Data
Imports System.Data.SqlClient

Namespace BO
Public Class BO_Contravention
    Implements IDisposable

    ''' <summary>
    ''' Filter for getContraventionListByOrgId; it is 0 when not set before the call.
    ''' </summary>
    Private _intOrganizationId As Integer
    Public Property intOrganizationId() As Integer
        Get
            intOrganizationId = _intOrganizationId
        End Get
        Set(ByVal Value As Integer)
            _intOrganizationId = Value
        End Set
    End Property

    ''' <summary>
    ''' Filter for getContraventionListByAttendantId; it is 0 when not set before the call.
    ''' </summary>
    Private _intAttendantID As Integer
    Public Property intAttendantID() As Integer
        Get
            intAttendantID = _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    ''' <summary>
    ''' This Function for populates the Contravention List From torriZa Database By the OrganizationId
    ''' </summary>
    ''' <remarks></remarks>
    Public Function getContraventionListByOrgId() As DataTable

        ' VB array bounds are inclusive, so (1) gives two slots: one for the operation name and
        ' one for the filter.
        Dim arParams(1) As SqlParameter

        arParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        ' GETALL selects the by-organization branch of the shared procedure; the attendant method
        ' sends a different operation name to the same procedure.
        arParams(0).Value = "GETALL"

        arParams(1) = New SqlParameter("@intOrganizationId", SqlDbType.NVarChar, 50)
        arParams(1).Value = _intOrganizationId

        Dim dtblResult As DataTable = Nothing
        ' Only the first table of the returned dataset is kept. If the procedure returns no result
        ' set, Tables(0) throws instead of giving an empty table.
        dtblResult = SqlHelper.ExecuteDataset(BO_Common.strConnStr, _
                                                CommandType.StoredProcedure, _
                                                "[dbo].[GTKT_SP_MasterListContravention]", _
                                                arParams).Tables(0)
        arParams = Nothing

        Return dtblResult
    End Function

    ''' <summary>
    ''' This Function for populates the Contravention By Attendent Id From torriZa Database
    ''' </summary>
    ''' <remarks></remarks>

    Public Function getContraventionListByAttendantId() As DataTable
        Dim arParams(1) As SqlParameter

        arParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        arParams(0).Value = "getContraventionbyAttendantID"

        arParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arParams(1).Value = _intAttendantID

        Dim dtblResult As DataTable = Nothing
        dtblResult = SqlHelper.ExecuteDataset(BO_Common.strConnStr, _
                                                CommandType.StoredProcedure, _
                                                "[dbo].[GTKT_SP_MasterListContravention]", _
                                                arParams).Tables(0)
        arParams = Nothing

        Return dtblResult

    End Function


#Region "IDisposable Support"
    ''' <summary>
    ''' Set by the first Dispose call, so repeated calls do nothing more.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Nothing held here needs releasing, so the disposing flag is not acted on.
        If Not Me.disposedValue Then

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the shared cleanup path, then tells the runtime not to finalize this instance.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region




End Class
End Namespace
