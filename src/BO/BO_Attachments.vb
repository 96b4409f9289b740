Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Public Class BO_Attachments : Implements IDisposable

    ''' <summary>
    ''' Set only as a side effect of getBinaryDataByAttachmentId, so read nvOriginalFileName after
    ''' that call. Before the call, the value is Nothing.
    ''' </summary>
    Private _nvOriginalFileName As String

    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal value As String)
            _nvOriginalFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first column of the first row the procedure yields, converted to a byte array.
    ''' The operation text selects which branch of the shared procedure runs.
    ''' </summary>
    Public Function getBinaryDataByTypeByAttachmentId(ByVal intAttachmentId As Integer, ByVal strType As String) As Byte()

        Dim params(2) As SqlParameter
        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        params(0).Value = "getBinaryDataByTypeByAttachmentId"

        params(1) = New SqlParameter("@intAttachmentId", SqlDbType.Int)
        params(1).Value = intAttachmentId

        ' The parameter size is 2, so SqlClient sends no more than the first two characters of
        ' strType.
        params(2) = New SqlParameter("@nvAttachmentType", SqlDbType.NVarChar, 2)
        params(2).Value = strType.ToString

        Dim objImg As Byte() = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Attachments]", params)
        Return objImg

    End Function

    ''' <summary>
    ''' Reads one row: column 0 holds the binary data that is returned, and column 1 holds the file
    ''' name that is kept on this object.
    ''' </summary>
    Public Function getBinaryDataByAttachmentId(ByVal intAttachmentId As Integer, ByVal strFileType As String) As Byte()

        Dim params(3) As SqlParameter
        Dim objImg As Byte()
        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        params(0).Value = "getBinaryDataByAttachmentId"
        params(1) = New SqlParameter("@intAttachmentId", SqlDbType.Int)
        params(1).Value = intAttachmentId
        params(2) = New SqlParameter("@nvAttachmentType", SqlDbType.NVarChar, 2)
        params(2).Value = strFileType

        Using objReader As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Attachments]", params)
        ' The result of Read is not checked. With no row, the GetValue calls below throw
        ' InvalidOperationException, so the caller gets an exception rather than Nothing.
        objReader.Read()

        ' The name is stored before the bytes are read, so if converting column 0 fails, the file
        ' name is still set on the object.
        _nvOriginalFileName = CType(objReader.GetValue(1), String)

        objImg = CType(objReader.GetValue(0), Byte())
        End Using

        Return objImg

    End Function

    ''' <summary>
    ''' Builds a comma-separated list from column 0 of every row. Each value is followed by a comma,
    ''' so ids 5 and 9 give "5,9,", and no rows give an empty string.
    ''' </summary>
    Public Function getPhotoIdCollectionByEventId(ByVal TicketID As Integer) As String

        Dim params(1) As SqlParameter
        Dim temp As String = String.Empty
        Dim objReader As SqlDataReader = Nothing

        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getPhotoIdCollectionByEventId"

        ' The Integer argument is sent as a BigInt parameter.
        params(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        params(1).Value = TicketID

        objReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Attachments]", params)

        Try
        If objReader.HasRows Then
            While objReader.Read()
                temp = temp + objReader.GetValue(0).ToString + ","
            End While
        End If
        Finally
            ' Closing the reader in Finally releases it even when reading a row throws.
            objReader.Close()
        End Try

        params = Nothing
        getPhotoIdCollectionByEventId = temp

    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose only sets the disposed flag and suppresses finalization. The instance keeps no
        ' reader or connection between calls, so a Using block around it releases nothing else.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
