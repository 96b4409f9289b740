Imports System.Data.SqlClient
Imports torriZa.DAL
Namespace BO
''' <summary>
''' Holds one prepay-card request and its response. The caller fills addPrePayRequestInfo, calls
''' AddPrePayCard, then reads addPrePayResponseInfo for the status and new card ID.
''' </summary>
Public Class Bo_PrePayCard
    Implements IDisposable
    ''' <summary>
    ''' Both objects are created with the instance, so the properties are not Nothing unless a
    ''' caller assigns Nothing to them.
    ''' </summary>
    Private _addPrePayRequestInfo As New addPrePayRequestInfo
    Private _addPrePayResponseInfo As New addPrePayResponseInfo

    Public Property addPrePayRequestInfo() As addPrePayRequestInfo
        Get
            Return _addPrePayRequestInfo
        End Get
        Set(ByVal value As addPrePayRequestInfo)
            _addPrePayRequestInfo = value
        End Set
    End Property
    Public Property addPrePayResponseInfo() As addPrePayResponseInfo
        Get
            Return _addPrePayResponseInfo
        End Get
        Set(ByVal value As addPrePayResponseInfo)
            _addPrePayResponseInfo = value
        End Set
    End Property



    ''' <summary>
    ''' this function is used to add a prepay card
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddPrePayCard() As Boolean
        ' Returns True once the stored procedure runs, with ErrorCode "000". When the call throws,
        ' the inner catch blocks fill the response and the function falls through to the Boolean
        ' default, False. The outer Try swallows anything thrown while building parameters, which
        ' also ends with False and leaves the response untouched.
        Try
            Dim sqlParam(23) As SqlParameter
            Dim resultMessage As String = String.Empty

            ' NVarChar parameters are created without a size, so ADO.NET takes the size from each
            ' value supplied.
            sqlParam(0) = New SqlParameter("@nveCardNumber", SqlDbType.NVarChar)
            sqlParam(0).Value = _addPrePayRequestInfo.nveCardNumber

            sqlParam(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
            sqlParam(1).Value = _addPrePayRequestInfo.intOrganisationID

            sqlParam(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            sqlParam(2).Value = _addPrePayRequestInfo.intStageID

            ' Charges, tax charges, amount and balance are passed on unchanged. No totals are
            ' worked out in this method, so any rule linking these amounts is left to the stored
            ' procedure.
            sqlParam(3) = New SqlParameter("@monAdditionalCharges", SqlDbType.Money)
            sqlParam(3).Value = _addPrePayRequestInfo.monAdditionalCharges

            sqlParam(4) = New SqlParameter("@monAdditionalTaxCharges", SqlDbType.Money)
            sqlParam(4).Value = _addPrePayRequestInfo.monAdditionalTaxCharges

            sqlParam(5) = New SqlParameter("@monAmount", SqlDbType.Money)
            sqlParam(5).Value = _addPrePayRequestInfo.monAmount

            sqlParam(6) = New SqlParameter("@monBalance", SqlDbType.Money)
            sqlParam(6).Value = _addPrePayRequestInfo.monBalance

            sqlParam(7) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParam(7).Value = _addPrePayRequestInfo.intAttendantID

            sqlParam(8) = New SqlParameter("@strNotes", SqlDbType.NVarChar)
            sqlParam(8).Value = _addPrePayRequestInfo.strNotes


            ' inteCardTypeID and intCardTypeID (slot 20) are separate request values, sent under
            ' separate parameter names.
            sqlParam(9) = New SqlParameter("@inteCardTypeID", SqlDbType.Int)
            sqlParam(9).Value = _addPrePayRequestInfo.inteCardTypeID

            sqlParam(10) = New SqlParameter("@Name", SqlDbType.NVarChar)
            sqlParam(10).Value = _addPrePayRequestInfo.Name

            sqlParam(11) = New SqlParameter("@Phone", SqlDbType.NVarChar)
            sqlParam(11).Value = _addPrePayRequestInfo.Phone

            sqlParam(12) = New SqlParameter("@Nationality", SqlDbType.NVarChar)
            sqlParam(12).Value = _addPrePayRequestInfo.Nationality

            sqlParam(13) = New SqlParameter("@Language", SqlDbType.NVarChar)
            sqlParam(13).Value = _addPrePayRequestInfo.Language

            sqlParam(14) = New SqlParameter("@intPaymentTypeID", SqlDbType.Int)
            sqlParam(14).Value = _addPrePayRequestInfo.intPaymentTypeID

            sqlParam(15) = New SqlParameter("@nvCarNumber", SqlDbType.NVarChar)
            sqlParam(15).Value = _addPrePayRequestInfo.nvCarNumber

            sqlParam(16) = New SqlParameter("@nvAuthCode", SqlDbType.NVarChar)
            sqlParam(16).Value = _addPrePayRequestInfo.nvAuthCode

            sqlParam(17) = New SqlParameter("@nvChequeNumber", SqlDbType.NVarChar)
            sqlParam(17).Value = _addPrePayRequestInfo.nvChequeNumber

            sqlParam(18) = New SqlParameter("@intSourceTypeID", SqlDbType.Int)
            sqlParam(18).Value = _addPrePayRequestInfo.intSourceTypeID

            sqlParam(19) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
            sqlParam(19).Value = _addPrePayRequestInfo.nvLocaleID

            sqlParam(20) = New SqlParameter("@intCardTypeID", SqlDbType.Int)
            sqlParam(20).Value = _addPrePayRequestInfo.intCardTypeID

            sqlParam(21) = New SqlParameter("@dtPaymentDate", SqlDbType.DateTime)
            sqlParam(21).Value = _addPrePayRequestInfo.dtPaymentDate

            sqlParam(22) = New SqlParameter("@intLocationID", SqlDbType.Int)
            ' A location of 0 means "no location" and is sent as SQL NULL. For example,
            ' intLocationID 0 becomes DBNull, while 7 is sent as 7.
            If _addPrePayRequestInfo.intLocationID = 0 Then
                sqlParam(22).Value = DBNull.Value
            Else
                sqlParam(22).Value = _addPrePayRequestInfo.intLocationID
            End If



            Dim dr As SqlDataReader = Nothing
            Try
                ' ExecuteReader hands back an open reader, which the Finally block closes on every
                ' path.
                dr = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddPrePayCard]", sqlParam)
                ' Only the first row is read. With no rows the call still counts as a success:
                ' ErrorCode is "000", ErrorMessage is empty, and ID keeps whatever value the
                ' response already had.
                If dr.HasRows Then
                    dr.Read()
                    resultMessage = dr("ResultMessage").ToString()
                    ' The eCardID column is converted and parsed as an integer. A value that
                    ' cannot be read as an integer throws here, and the general catch then reports
                    ' it with code "111".
                    _addPrePayResponseInfo.ID = Integer.Parse(dr("eCardID"))
                End If
                _addPrePayResponseInfo.ErrorCode = "000"
                _addPrePayResponseInfo.ErrorMessage = resultMessage
                Return True

            Catch sqlEx As SqlException

                ' SQL Server errors put their error number, converted to text, into ErrorCode,
                ' together with the server's message.
                _addPrePayResponseInfo.ErrorCode = sqlEx.Number
                _addPrePayResponseInfo.ErrorMessage = sqlEx.Message
            Catch ex As Exception

                ' Any non-SQL exception gets the fixed code "111" and its own message.
                _addPrePayResponseInfo.ErrorCode = "111"
                _addPrePayResponseInfo.ErrorMessage = ex.Message

            Finally
                ' dr is still Nothing if ExecuteReader threw, so it is checked before Close.
                If dr IsNot Nothing Then dr.Close()
                Erase sqlParam
            End Try
        Catch ex As Exception

        End Try
    End Function



#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Neither branch releases anything; setting the flag is the only effect of disposing.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
End Namespace
