' Reads event history and records new events through stored procedures run by SqlHelper on
' BO_Common's connection string. Each operation takes its input from state already set on the
' instance. getHistoryByTicketId uses the ticket ID, getHistoryDetailsByEventId uses the event ID
' and writes the attendant name, notes and insert time back into the instance, and GenerateEvent
' reads GenerateEventRequestInfo and writes its outcome to GenerateEventResponseInfo. The relevant
' property must therefore be set before the call, and outputs are read from the same instance
' afterwards.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Namespace BO
Public Class BO_Events : Implements IDisposable
    Private _intTicketId As Integer
    Private _intEventId As Integer
    ''' <summary>
    ''' These three are outputs of getHistoryDetailsByEventId and keep their previous values when
    ''' that call finds no row.
    ''' </summary>
    Private _dtInsertDateTime As DateTime
    Private _nvAttendantName As String
    Private _ntxtEventNotes As String

    Private _GenerateEventRequestInfo As New GenerateEventRequestInfo
    Private _GenerateEventResponseInfo As New GenerateEventResponseInfo

    Public Property intTicketId() As Integer
        Get
            Return _intTicketId
        End Get
        Set(ByVal value As Integer)
            _intTicketId = value
        End Set
    End Property

    Public Property intEventId() As Integer
        Get
            Return _intEventId
        End Get
        Set(ByVal value As Integer)
            _intEventId = value
        End Set
    End Property

    Public Property dtInsertDateTime() As DateTime
        Get
            Return _dtInsertDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtInsertDateTime = value
        End Set
    End Property

    Public Property nvAttendantName() As String
        Get
            Return _nvAttendantName
        End Get
        Set(ByVal value As String)
            _nvAttendantName = value
        End Set
    End Property

    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal value As String)
            _ntxtEventNotes = value
        End Set
    End Property

    Public Property GenerateEventResponseInfo() As GenerateEventResponseInfo
        Get
            Return _GenerateEventResponseInfo
        End Get
        Set(ByVal value As GenerateEventResponseInfo)
            _GenerateEventResponseInfo = value
        End Set
    End Property

    Public Property GenerateEventRequestInfo() As GenerateEventRequestInfo
        Get
            Return _GenerateEventRequestInfo
        End Get
        Set(ByVal value As GenerateEventRequestInfo)
            _GenerateEventRequestInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first result table only; a database error propagates to the caller, and if the
    ''' procedure yields no result set, Tables(0) throws.
    ''' </summary>
    Public Function getHistoryByTicketId() As DataTable
        Dim dsEvents As DataTable
        Dim parameter(0) As SqlParameter
        ' Set the parameters values
        parameter(0) = New SqlParameter("@intObjectId", SqlDbType.Int)
        parameter(0).Value = _intTicketId

        dsEvents = Nothing
        dsEvents = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ViewHistory]", parameter).Tables(0)

        parameter = Nothing

        getHistoryByTicketId = dsEvents
    End Function

    ''' <summary>
    ''' Returns the procedure's nvResult column from the first row, or Nothing when no row comes
    ''' back; the other columns of that row are stored in the instance properties as a side effect.
    ''' </summary>
    Public Function getHistoryDetailsByEventId() As String
        Dim parameter(1) As SqlParameter
        ' Set the parameters values
        parameter(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        parameter(0).Value = "getHistoryDetailsByEventId"
        parameter(1) = New SqlParameter("@intEventId", SqlDbType.Int)
        parameter(1).Value = _intEventId

        Dim dtreader As SqlDataReader
        Dim strHistory As String = Nothing
        dtreader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_viewHistoryDetails]", parameter)
        Try

        ' IIf evaluates both branches, so ToString runs even on a DBNull value; DBNull converts to
        ' an empty string, and the trimmed text is kept only for non-null values.
        If dtreader.HasRows Then
            dtreader.Read()
            _nvAttendantName = IIf(IsDBNull(dtreader("nv_AttendantName")), String.Empty, dtreader("nv_AttendantName").ToString.Trim)
            _ntxtEventNotes = IIf(IsDBNull(dtreader("ntxt_EventNotes")), String.Empty, dtreader("ntxt_EventNotes").ToString.Trim)
            ' A DBNull insert time becomes an empty string here and DateTime.Parse then throws
            ' FormatException; non-empty text is parsed with the current culture's date rules.
            _dtInsertDateTime = DateTime.Parse(dtreader("dt_InsertDateAndTime").ToString.Trim)
            strHistory = dtreader("nvResult").ToString
        End If
        Finally
            ' Runs on every path through the Try, including a failed parse above, so the reader is
            ' closed either way.
            dtreader.Close()
        End Try

        parameter = Nothing
        dtreader = Nothing

        Return strHistory
    End Function

    ' Generates Event
    Public Sub GenerateEvent()
        ' Created object for storing the Parameter Values
        Dim parameter(16) As SqlParameter
        ' Set the parameters values
        parameter(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        ' Zero IDs are treated as absent: an attendant ID of 0 is sent as NULL while 57 is sent as
        ' 57, and the same holds for the object, organisation and batch IDs.
        parameter(0).Value = IIf(_GenerateEventRequestInfo.intAttendantID = 0, DBNull.Value, _GenerateEventRequestInfo.intAttendantID)
        parameter(1) = New SqlParameter("@intObjectID", SqlDbType.Int)
        parameter(1).Value = IIf(_GenerateEventRequestInfo.intObjectID = 0, DBNull.Value, _GenerateEventRequestInfo.intObjectID)
        parameter(2) = New SqlParameter("@intOrganisation", SqlDbType.Int)
        parameter(2).Value = IIf(_GenerateEventRequestInfo.intOrganisation = 0, DBNull.Value, _GenerateEventRequestInfo.intOrganisation)
        parameter(3) = New SqlParameter("@nvFormName", SqlDbType.NVarChar)
        ' Strings that are Nothing or empty go to the procedure as SQL NULL; nvOperation alone is
        ' sent as given.
        parameter(3).Value = IIf(String.IsNullOrEmpty(_GenerateEventRequestInfo.nvFormName), SqlTypes.SqlString.Null, _GenerateEventRequestInfo.nvFormName)
        parameter(4) = New SqlParameter("@nvOperation", SqlDbType.NVarChar)
        parameter(4).Value = _GenerateEventRequestInfo.nvOperation
        parameter(5) = New SqlParameter("@nvStatus", SqlDbType.NVarChar)
        parameter(5).Value = IIf(String.IsNullOrEmpty(_GenerateEventRequestInfo.nvStatus), SqlTypes.SqlString.Null, _GenerateEventRequestInfo.nvStatus)
        parameter(6) = New SqlParameter("@nvDescCol", SqlDbType.NVarChar)
        parameter(6).Value = IIf(String.IsNullOrEmpty(_GenerateEventRequestInfo.nvDescCol), SqlTypes.SqlString.Null, _GenerateEventRequestInfo.nvDescCol)
        ' The money, bit and remaining integer values, including the reason ID, are sent as they
        ' stand, so 0 reaches the procedure as 0 rather than NULL.
        parameter(7) = New SqlParameter("@monAmount", SqlDbType.Money)
        parameter(7).Value = _GenerateEventRequestInfo.monAmount
        parameter(8) = New SqlParameter("@monBalance", SqlDbType.Money)
        parameter(8).Value = _GenerateEventRequestInfo.monBalance
        parameter(9) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        parameter(9).Value = _GenerateEventRequestInfo.bitPayment
        parameter(10) = New SqlParameter("@intEventDesc", SqlDbType.Int)
        parameter(10).Value = _GenerateEventRequestInfo.intEventDesc
        parameter(11) = New SqlParameter("@intEventType", SqlDbType.Int)
        parameter(11).Value = _GenerateEventRequestInfo.intEventType
        parameter(12) = New SqlParameter("@intReasonID", SqlDbType.Int)
        parameter(12).Value = _GenerateEventRequestInfo.intReasonID
        parameter(13) = New SqlParameter("@strNotes", SqlDbType.NVarChar)
        parameter(13).Value = IIf(String.IsNullOrEmpty(_GenerateEventRequestInfo.strNotes), SqlTypes.SqlString.Null, _GenerateEventRequestInfo.strNotes)
        parameter(14) = New SqlParameter("@intSourceType", SqlDbType.Int)
        parameter(14).Value = _GenerateEventRequestInfo.intSourceType
        parameter(15) = New SqlParameter("@intBatchID", SqlDbType.Int)
        parameter(15).Value = IIf(_GenerateEventRequestInfo.intBatchID = 0, DBNull.Value, _GenerateEventRequestInfo.intBatchID)
        Try
            ' Success is recorded whenever ExecuteScalar returns without throwing, as code "000"
            ' with an empty message.
            Dim strRes As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_GenerateEvent]", parameter)
            _GenerateEventResponseInfo.ErrorCode = "000"
            _GenerateEventResponseInfo.ErrorMessage = ""
        Catch ex As SqlException
            ' SQL Server errors report their own error number as the code; every other exception
            ' gets the fixed code "111", and both keep the exception's message.
            _GenerateEventResponseInfo.ErrorCode = ex.Number
            _GenerateEventResponseInfo.ErrorMessage = ex.Message
        Catch ex As Exception
            _GenerateEventResponseInfo.ErrorCode = "111"
            _GenerateEventResponseInfo.ErrorMessage = ex.Message
        Finally
            parameter = Nothing
        End Try
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Holds no resources to release; disposing only records that Dispose has run, and nothing else
    ''' in the class reads that flag.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
