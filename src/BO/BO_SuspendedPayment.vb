Imports System
Imports System.Web.HttpContext
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL.SqlHelper

Namespace BO
''' <summary>
''' Holds search criteria as plain fields and runs two stored-procedure queries against them.
''' Callers set the properties first and then call a query method. That method reads the fields at
''' call time and returns the first result table. Unset Integer and Decimal fields are sent as 0.
''' </summary>
Public Class BO_SuspendedPayment
    Implements System.IDisposable

    Private _intAttendantId As Integer
    Private _intTicketId As Integer
    Private _dtFromDate As Date
    Private _dtToDate As Date
    Private _intOrganisationId As Integer
    Private _intPaymentTypeId As Integer
    Private _monPaymentAmount As Decimal
    Private _strPaymentReference As String
    Private _intStageID As Integer
    Private _intAttendantToSearch As Integer
    Private _strPCNNumber As String
    Private _strRegNumber As String
    Private _intCurrentAttendantId As Integer

    Public Property strRegNumber() As String
        Get
            Return _strRegNumber
        End Get
        Set(ByVal value As String)
            _strRegNumber = value
        End Set
    End Property

    Public Property strPCNNumber() As String
        Get
            Return _strPCNNumber
        End Get
        Set(ByVal value As String)
            _strPCNNumber = value
        End Set
    End Property

    Public Property intAttendantToSearch() As Integer
        Get
            Return _intAttendantToSearch
        End Get
        Set(ByVal value As Integer)
            _intAttendantToSearch = value
        End Set
    End Property

    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal value As Integer)
            _intAttendantId = value
        End Set
    End Property

    Public Property dtFromDate() As Date
        Get
            Return _dtFromDate
        End Get
        Set(ByVal value As Date)
            _dtFromDate = value
        End Set
    End Property

    Public Property dtToDate() As Date
        Get
            Return _dtToDate
        End Get
        Set(ByVal value As Date)
            _dtToDate = value
        End Set
    End Property

    Public Property intOrganisationId() As Integer
        Get
            Return _intOrganisationId
        End Get
        Set(ByVal value As Integer)
            _intOrganisationId = value
        End Set
    End Property

    Public Property intTicketId() As Integer
        Get
            Return _intTicketId
        End Get
        Set(ByVal value As Integer)
            _intTicketId = value
        End Set
    End Property

    Public Property intPaymentTypeId() As Integer
        Get
            Return _intPaymentTypeId
        End Get
        Set(ByVal value As Integer)
            _intPaymentTypeId = value
        End Set
    End Property

    Public Property monPaymentAmount() As Decimal
        Get
            Return _monPaymentAmount
        End Get
        Set(ByVal value As Decimal)
            _monPaymentAmount = value
        End Set
    End Property

    Public Property strPaymentReference() As String
        Get
            Return _strPaymentReference
        End Get
        Set(ByVal value As String)
            _strPaymentReference = value
        End Set
    End Property

    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    Public Property intCurrentAttendantId() As Integer
        Get
            Return _intCurrentAttendantId
        End Get
        Set(ByVal value As Integer)
            _intCurrentAttendantId = value
        End Set
    End Property

    ''' <summary>
    ''' Sends a fixed operation value, the date range and the ticket id to GTKT_SP_Suspense. No
    ''' attendant field is passed, so the attendant properties have no effect on this query.
    ''' </summary>
    Public Function getSuspendedPaymentByAttendant() As DataTable
        ' VB array bounds are inclusive, so prmArray(3) has four slots, indices 0 to 3, and each
        ' is filled below. Adding a parameter means raising the bound, or the new assignment fails
        ' with an index error.
        Dim prmArray(3) As SqlParameter
        prmArray(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        ' The value is constant, so every call of this method requests the same operation from the
        ' shared procedure.
        prmArray(0).Value = "SuspendedPayment"
        prmArray(1) = New SqlParameter("@dtFromDate", SqlDbType.DateTime)
        prmArray(1).Value = _dtFromDate
        prmArray(2) = New SqlParameter("@dtToDate", SqlDbType.DateTime)
        prmArray(2).Value = _dtToDate
        prmArray(3) = New SqlParameter("@intTicketID", SqlDbType.Int)
        prmArray(3).Value = _intTicketId

        Dim dtStages As DataTable = Nothing
        ' Only Tables(0) is kept and any further result sets from the procedure are discarded. If
        ' the procedure returns none, indexing Tables(0) throws instead of yielding Nothing.
        dtStages = ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Suspense]", prmArray).Tables(0)
        prmArray = Nothing
        Return dtStages
    End Function

    Public Function getAllSuspendedPayment() As DataTable
        ' Nine slots, indices 0 to 8, one per search filter. Every filter is always sent, whether
        ' or not its property was set.
        Dim prmArray(8) As SqlParameter

        prmArray(0) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
        prmArray(0).Value = _intOrganisationId
        prmArray(1) = New SqlParameter("@int_PaymentTypeID", SqlDbType.Int)
        prmArray(1).Value = _intPaymentTypeId
        prmArray(2) = New SqlParameter("@mon_PaymentAmount", SqlDbType.Money)
        prmArray(2).Value = _monPaymentAmount
        prmArray(3) = New SqlParameter("@nvPaymentReference", SqlDbType.NVarChar, 100)
        ' IIf evaluates both arms and returns Object, which lets DBNull and String share one
        ' expression. Nothing or an empty reference is sent as SQL NULL, so "" and an unset
        ' property reach the procedure alike.
        prmArray(3).Value = IIf(String.IsNullOrEmpty(_strPaymentReference), DBNull.Value, _strPaymentReference)
        prmArray(4) = New SqlParameter("@intStageID", SqlDbType.Int)
        prmArray(4).Value = _intStageID
        prmArray(5) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        prmArray(5).Value = _intAttendantId
        prmArray(6) = New SqlParameter("@nv_PCNNumber", SqlDbType.NVarChar, 20)
        ' Unlike the payment reference, PCN and registration numbers are passed as they stand. An
        ' empty string therefore reaches the procedure as empty text rather than NULL.
        prmArray(6).Value = _strPCNNumber
        prmArray(7) = New SqlParameter("@nv_RegNumber", SqlDbType.NVarChar, 20)
        prmArray(7).Value = _strRegNumber
        prmArray(8) = New SqlParameter("@int_CurrentAttendantID", SqlDbType.Int)
        prmArray(8).Value = _intCurrentAttendantId

        Dim dtStages As DataTable = Nothing

        ' Same extraction as the other query: only the first result set is returned.
        dtStages = ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_SearchSuspensePayment]", prmArray).Tables(0)
        prmArray = Nothing
        Return dtStages
    End Function


#Region " IDisposable Support "
    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The class holds only value fields and strings, with no handles or connections of its
        ' own, so setting the flag is the whole of disposal.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared in this class; the call keeps the standard pattern in place for
        ' any subclass that adds one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
