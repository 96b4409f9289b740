Namespace BO
    Public Class BO_LetterFields

        Implements IDisposable

        Private disposedValue As Boolean = False

#Region " Get - LetterFields "

        ''' <summary>
        ''' <para>This function allows you to get the fields with GetValue (parent) set to ProduceLetter</para>
        ''' <para>
        ''' Sequence of execution of this function is:<br></br>
        ''' 1. user calls this function<br></br>
        ''' 2. it will get the fields from table Fields with GetValue (parent) set to ProduceLetter by calling [dbo].[GTKT_SP_LetterFields] present in DAL
        ''' </para>		
        ''' </summary>
        ''' <param name="intTicketId">Pass a valid ticketID value,this parameters is Int type</param>
        ''' <returns>It will return datatable containing the field values and the datas if exits</returns>
        ''' <remarks></remarks>
        Public Function getLetterFieldsByTicketId(intTicketId As Integer) As DataTable
            Dim objParams(1) As SqlClient.SqlParameter
            objParams(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            objParams(0).Value = "getLetterFieldsByTicketID"

            ' The ID is sent as BigInt, so every Integer fits. The parameter name differs from the
            ' permit lookup's and must match what the procedure expects.
            objParams(1) = New SqlClient.SqlParameter("@int_TicketID", SqlDbType.BigInt)
            objParams(1).Value = intTicketId

            Dim dt As DataTable = Nothing
            ' Only the first result table is returned. If the call yields no tables, indexing
            ' Tables(0) throws, so the caller gets an exception rather than Nothing.
            dt = DAL.SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_LetterFields]", objParams).Tables(0)
            objParams = Nothing
            Return dt
        End Function

        ''' <summary>
        ''' <para>This function allows you to get the fields with GetValue (parent) set to ProduceLetter</para>
        ''' <para>
        ''' Sequence of execution of this function is:<br></br>
        ''' 1. user calls this function<br></br>
        ''' 2. it will get the fields from table Fields with GetValue (parent) set to ProduceLetter by calling [dbo].[GTKT_SP_LetterFields] present in DAL
        ''' </para>		
        ''' </summary>
        ''' <param name="intPermitId">Pass a valid permitID value,this parameters is Int type</param>
        ''' <returns>It will return datatable containing the field values and the datas if exits</returns>
        ''' <remarks></remarks>
        Public Function getLetterFieldsByPermitId(intPermitId As Integer) As DataTable
            Dim objParams(1) As SqlClient.SqlParameter
            objParams(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            ' This operation name must be paired with @intPermitID. Pairing it with the ticket
            ' parameter would run a branch that lacks its input.
            objParams(0).Value = "getLetterFieldsByPermitId"

            objParams(1) = New SqlClient.SqlParameter("@intPermitID", SqlDbType.BigInt)
            objParams(1).Value = intPermitId

            Dim dt As DataTable = Nothing
            dt = DAL.SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_LetterFields]", objParams).Tables(0)
            objParams = Nothing
            Return dt
        End Function

#End Region

#Region "IDisposable Support"
        ''' <summary>
        ''' This class has no field except this flag, so disposing only marks the instance. A Using
        ''' block around it releases nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
