' Reads and checks handheld-device data through three stored procedures, each call building its
' own SqlParameter array and using BO_Common.strConnStr. getHandHeldByOrgIdByAttendant takes its
' IDs from the intOrganisationID and intAttendantId properties, so those must be set first. The
' other two functions take all input from a request object and return a new response object. None
' of the three turns a database error into a status value; exceptions reach the caller.
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Data.SqlDbType

Namespace BO
Public Class BO_HandHeld

    Implements IDisposable

    Private _intOrganisationID As Integer
    Public Property intOrganisationID As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal value As Integer)
            _intOrganisationID = value
        End Set
    End Property

    Private _intAttendantId As Integer
    Public Property intAttendantId As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal value As Integer)
            _intAttendantId = value
        End Set
    End Property

    ''' <summary>
    ''' Both IDs are 0 if their properties were never set, and that 0 is sent to the procedure as
    ''' is.
    ''' </summary>
    Public Function getHandHeldByOrgIdByAttendant() As DataTable

        Dim arrPara(2) As SqlParameter

        arrPara(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        arrPara(0).Value = "getHandHeldByOrgIdByAttendantId"

        arrPara(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        arrPara(1).Value = _intOrganisationID

        arrPara(2) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arrPara(2).Value = _intAttendantId

        Dim dt As DataTable = Nothing
        ' Only the first result set is returned; if the procedure yields none, indexing Tables(0)
        ' throws.
        dt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_HandHeld]", arrPara).Tables(0)
        arrPara = Nothing

        Return dt
    End Function

    Public Function getDataForHandheld(objRequest As HHQueryWSRequest) As HHQueryWSResponse

        Dim sqlParams(4) As SqlParameter

        'Build sql Parameter
        sqlParams(0) = New SqlParameter("@intCountryID", SqlDbType.Int)
        sqlParams(0).Value = objRequest.countryID

        sqlParams(1) = New SqlParameter("@intCategoryID", SqlDbType.Int)
        sqlParams(1).Value = objRequest.categoryID

        sqlParams(2) = New SqlParameter("@intTypeID", SqlDbType.Int)
        sqlParams(2).Value = objRequest.typeID

        sqlParams(3) = New SqlParameter("@intLocationID", SqlDbType.Int)
        sqlParams(3).Value = objRequest.locationID

        sqlParams(4) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParams(4).Value = objRequest.attendantID

        'Set default value in response info
        Dim objResp As New HHQueryWSResponse
        ' The Using block closes the reader after the row has been copied, before the response is
        ' returned.
        Using dtrHHQuery As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_HHQueryWS", sqlParams)
        With objResp
            ' Only the first row is read. statusMessage becomes "Success" only when a row exists;
            ' otherwise objResp is returned with these fields as HHQueryWSResponse left them.
            If dtrHHQuery.Read Then
                ' Reader values are Object and rely on implicit conversion to the response
                ' property types.
                .country = dtrHHQuery("nv_VehiclePlateCountry")
                .category = dtrHHQuery("nv_VehiclePlateCategory")
                .type = dtrHHQuery("nv_VehiclePlateType")
                .permitZone = dtrHHQuery("nv_ZoneName")
                .locationName = dtrHHQuery("nv_LocationName")
                .attendantName = dtrHHQuery("nv_AttendantName")
                .statusMessage = "Success"
            End If
        End With
        End Using
        Return objResp
    End Function

    Public Function validateTicketRangeAllocation(objRequest As ValidateTicketRangeRequest) As ValidateTicketRangeResponse
        Dim sqlParamsAction(4) As SqlParameter
        Dim isValid As String = "Fail"
        sqlParamsAction(0) = New SqlParameter("@nv_HandheldId", SqlDbType.NVarChar, 50)
        sqlParamsAction(0).Value = objRequest.Handheld

        sqlParamsAction(1) = New SqlParameter("@nv_AttendantName", SqlDbType.NVarChar, 50)
        sqlParamsAction(1).Value = objRequest.Attendant

        sqlParamsAction(2) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 100)
        sqlParamsAction(2).Value = "ValidateHandheldAllocation"

        sqlParamsAction(3) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 5)
        ' Locale and operation are fixed, so only the handheld, attendant name and organisation
        ' vary between calls.
        sqlParamsAction(3).Value = "en"

        sqlParamsAction(4) = New SqlParameter("@int_OrganisationId", SqlDbType.Int)
        sqlParamsAction(4).Value = objRequest.OrganisationId
        Dim valid As New ValidateTicketRangeResponse()
        Try
            ' The scalar result is the validity text copied into Valid. Both Catch blocks rethrow,
            ' so a failed query reaches the caller and no response is built.
            isValid = SqlHelper.ExecuteScalar(BO_Common.strConnStr, "GTKT_SP_CheckTicketRangeAllocations", sqlParamsAction)
        Catch ex As SqlException
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
        valid.Valid = isValid
        Return valid
    End Function

    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        ' Records disposal only; the class keeps two integer IDs and passes the connection string
        ' to SqlHelper on each call.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

End Namespace
