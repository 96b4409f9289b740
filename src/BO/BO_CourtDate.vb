Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports torriZa.DAL
Namespace BO
Public Class BO_CourtDate
    Implements IDisposable

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Source of every stored-procedure parameter in AddcourtFile. Set it before that call: the
    ''' parameters are built before the Try block, so a Nothing value throws straight to the caller.
    ''' </summary>
    Private _AddCourtFileRequestInfo As AddCourtFileRequestInfo
    Private _AddCourtFileResponseInfo As AddCourtFileResponseInfo

#Region "Properties"

    Public Property AddCourtFileResponseInfo() As AddCourtFileResponseInfo
        Get
            Return _AddCourtFileResponseInfo
        End Get
        Set(ByVal value As AddCourtFileResponseInfo)
            _AddCourtFileResponseInfo = value
        End Set
    End Property
    Public Property AddCourtFileRequestInfo() As AddCourtFileRequestInfo
        Get
            Return _AddCourtFileRequestInfo
        End Get
        Set(ByVal value As AddCourtFileRequestInfo)
            _AddCourtFileRequestInfo = value
        End Set
    End Property


#End Region

#Region "Functions"

    ''' <summary>
    ''' Writes one court file through the procedure, sending its hearing date, name, ticket count
    ''' and binary data. It reports the outcome as a response object, so database and runtime errors
    ''' raised by the call become a code and message instead of an exception.
    ''' </summary>
    Public Function AddcourtFile() As AddCourtFileResponseInfo


        Dim objAddCourtFileResponseInfo As New AddCourtFileResponseInfo
        ' Nine slots, indexes 0 to 8. @Output sits at index 7 and its value is read back by that
        ' position after the call, so inserting a parameter before it shifts the index that is
        ' read.
        Dim params(8) As SqlParameter
        params(0) = New SqlParameter("@Operation", SqlDbType.VarChar, 25)
        params(0).Value = _AddCourtFileRequestInfo.Operation

        params(1) = New SqlParameter("@dt_CaseHearingDate", SqlDbType.Date)
        params(1).Value = _AddCourtFileRequestInfo.dt_CaseHearingDate

        params(2) = New SqlParameter("@nv_FileName", SqlDbType.VarChar, 200)
        params(2).Value = _AddCourtFileRequestInfo.nv_FileName

        params(3) = New SqlParameter("@int_TicketCount", SqlDbType.Int)
        params(3).Value = _AddCourtFileRequestInfo.int_TicketCount

        params(4) = New SqlParameter("@bi_FileData", SqlDbType.Binary)
        params(4).Value = _AddCourtFileRequestInfo.bi_FileData

        params(5) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(5).Value = _AddCourtFileRequestInfo.intAttendantID

        params(6) = New SqlParameter("@intMenuID", SqlDbType.Int)
        params(6).Value = _AddCourtFileRequestInfo.intMenuID

        params(7) = New SqlParameter("@Output", SqlDbType.Int)
        ' Output-only, so the procedure supplies the value after execution. The 0 set below is not
        ' the value the caller reads afterwards.
        params(7).Direction = ParameterDirection.Output
        params(7).Value = 0

        params(8) = New SqlClient.SqlParameter("@intEZoneID", SqlDbType.Int)
        params(8).Value = _AddCourtFileRequestInfo.intEZoneId

        Try
            SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_CourtFile]", params)
            ' "000" marks success. On success the message field carries the procedure's @Output
            ' value as text rather than an error text.
            objAddCourtFileResponseInfo.ErrorCode = "000"
            objAddCourtFileResponseInfo.ErrorMessage = Convert.ToString(params(7).Value)


        Catch ex1 As SqlClient.SqlException
            ' SQL Server errors report the server's error number as the code, so the code alone
            ' tells which database error occurred.
            objAddCourtFileResponseInfo.ErrorCode = ex1.Number
            objAddCourtFileResponseInfo.ErrorMessage = ex1.Message

        Catch ex As Exception
            ' Any other exception raised by the call gets the fixed code "111" together with its
            ' own message.
            objAddCourtFileResponseInfo.ErrorCode = "111"
            objAddCourtFileResponseInfo.ErrorMessage = ex.Message

        Finally
            ' Clear all Parameters
            Erase params
        End Try

        Return objAddCourtFileResponseInfo

    End Function

#End Region

#Region "Dispose"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
