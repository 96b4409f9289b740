' Holds request and response objects for two mapping operations and runs each one as a
' stored-procedure call. A caller sets the request property, invokes AddTextMessage or
' ImportBeatXML, then reads the matching response property. Each method builds a SqlParameter
' array from the request, calls SqlHelper.ExecuteScalar against BO_Common.strConnStr, and records
' an outcome code and message instead of throwing for errors raised by that call. The response
' objects are created with the instance, while the request objects start as Nothing and must be
' assigned before the matching method runs.
Imports torriZa.DAL

Namespace BO
Public Class BO_Map
    Implements IDisposable
    Private _AddTextMessageResponseInfo As New AddTextMessageResponseInfo
    Private _AddTextMessageRequestInfo As AddTextMessageRequestInfo
    Private _ImportBeatXMLRequestInfo As ImportBeatXMLRequestInfo
    Private _ImportBeatXMLResponseInfo As New ImportBeatXMLResponseInfo
    Public Property AddTextMessageRequestInfo() As AddTextMessageRequestInfo
        Get
            Return _AddTextMessageRequestInfo
        End Get
        Set(ByVal value As AddTextMessageRequestInfo)
            _AddTextMessageRequestInfo = value
        End Set
    End Property
    Public Property AddTextMessageResponseInfo() As AddTextMessageResponseInfo
        Get
            Return _AddTextMessageResponseInfo
        End Get
        Set(ByVal value As AddTextMessageResponseInfo)
            _AddTextMessageResponseInfo = value
        End Set
    End Property
    Public Property ImportBeatXMLRequestInfo() As ImportBeatXMLRequestInfo
        Get
            Return _ImportBeatXMLRequestInfo
        End Get
        Set(ByVal value As ImportBeatXMLRequestInfo)
            _ImportBeatXMLRequestInfo = value
        End Set
    End Property
    Public Property ImportBeatXMLResponseInfo() As ImportBeatXMLResponseInfo
        Get
            Return _ImportBeatXMLResponseInfo
        End Get
        Set(ByVal value As ImportBeatXMLResponseInfo)
            _ImportBeatXMLResponseInfo = value
        End Set
    End Property
    Sub AddTextMessage()
        Dim par(8) As SqlClient.SqlParameter
        'Prepare parametter collection
        par(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        ' The operation name tells the stored procedure which branch to run; this method sends the
        ' constant "OutGoing", whatever the request's bitDirection holds.
        par(0).Value = "OutGoing"
        par(1) = New SqlClient.SqlParameter("@nvMessageText", SqlDbType.NVarChar, 1000)
        par(1).Value = _AddTextMessageRequestInfo.nvMessageText
        par(2) = New SqlClient.SqlParameter("@nvFormat", SqlDbType.NVarChar, 100)
        par(2).Value = _AddTextMessageRequestInfo.nvFormat
        par(3) = New SqlClient.SqlParameter("@bitDirection", SqlDbType.Bit)
        par(3).Value = _AddTextMessageRequestInfo.bitDirection
        par(4) = New SqlClient.SqlParameter("@nvMessageType", SqlDbType.NVarChar, 100)
        par(4).Value = _AddTextMessageRequestInfo.nvMessageType
        par(5) = New SqlClient.SqlParameter("@intLoggedInUserID", SqlDbType.Int)
        ' The attendant ID from the request is sent as the logged-in user ID.
        par(5).Value = _AddTextMessageRequestInfo.intAttendantID
        par(6) = New SqlClient.SqlParameter("@nvMessageSendTo", SqlDbType.NVarChar, 500)
        par(6).Value = _AddTextMessageRequestInfo.nvMessageSendTo
        par(7) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        par(7).Value = _AddTextMessageRequestInfo.nvLocaleID
        Try
            ' The scalar the procedure returns is not inspected; reaching the next line counts as
            ' success, giving code 000 and an empty message.
            Dim strRefundNumber As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Mapping_InsertMessage]", par)
            _AddTextMessageResponseInfo.ErrorCode = "000"
            _AddTextMessageResponseInfo.ErrorMessage = ""
        Catch ex As SqlClient.SqlException
            ' A SqlException whose message text is exactly "001" is reported as code 001 with
            ' message PCNCancelled; any other SQL error passes on its SQL Server error number and
            ' its message.
            Dim er As String = ex.Message
            If er = "001" Then 'Trigger error
                _AddTextMessageResponseInfo.ErrorCode = "001"
                _AddTextMessageResponseInfo.ErrorMessage = "PCNCancelled"
            Else
                _AddTextMessageResponseInfo.ErrorCode = ex.Number
                _AddTextMessageResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _AddTextMessageResponseInfo.ErrorCode = "111"
            _AddTextMessageResponseInfo.ErrorMessage = ex.Message
        Finally
            par = Nothing
        End Try

    End Sub
    Sub ImportBeatXML()
        Dim par(5) As SqlClient.SqlParameter
        'Prepare parametter collection
        par(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        ' Sends "InsertBeatXML" as the operation; success gives code 000 with a fixed confirmation
        ' message.
        par(0).Value = "InsertBeatXML"
        par(1) = New SqlClient.SqlParameter("@nvBeatGroup", SqlDbType.NVarChar, 1000)
        par(1).Value = _ImportBeatXMLRequestInfo.nvBeatGroup
        par(2) = New SqlClient.SqlParameter("@nvBeatName", SqlDbType.NVarChar, 100)
        par(2).Value = _ImportBeatXMLRequestInfo.nvBeatName
        par(3) = New SqlClient.SqlParameter("@nvBeatStreet", SqlDbType.NVarChar, 100)
        par(3).Value = _ImportBeatXMLRequestInfo.nvBeatStreet
        ' Latitude and longitude go as SQL float, which is a double-precision value.
        par(4) = New SqlClient.SqlParameter("@FloatLat", SqlDbType.Float)
        par(4).Value = _ImportBeatXMLRequestInfo.FloatLat
        par(5) = New SqlClient.SqlParameter("@FloatLong", SqlDbType.Float)
        par(5).Value = _ImportBeatXMLRequestInfo.FloatLong
        Try
            Dim strRefundNumber As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Mapping_ImportBeatXML]", par)
            _ImportBeatXMLResponseInfo.ErrorCode = "000"
            _ImportBeatXMLResponseInfo.ErrorMessage = "Beat XML Imported Successfully."
        Catch ex As SqlClient.SqlException
            _ImportBeatXMLResponseInfo.ErrorCode = "110"
            _ImportBeatXMLResponseInfo.ErrorMessage = ex.Message
        Catch ex As Exception
            _ImportBeatXMLResponseInfo.ErrorCode = "111"
            _ImportBeatXMLResponseInfo.ErrorMessage = ex.Message
        Finally
            par = Nothing
        End Try
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Dispose only sets this flag; the class holds no connection or stream of its own, so a second
    ''' call changes nothing.
    ''' </summary>
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Me.disposedValue = True
        End If
    End Sub

    ' Tämä koodi on lisätty Visual Basic -kuvaajan suorittamista varmistamaan.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Älä vaihda tätä koodia. Sijoita puhdistuskoodi edellä olevaan Dispose(disposing As Boolean) -kohtaan.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class

End Namespace
