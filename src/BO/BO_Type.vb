Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
    ''' <summary>
    ''' Holds the organization id that getTypeListByOrgId filters on, so set intOrganizationId
    ''' before calling that method.
    ''' </summary>
    Public Class BO_Type
        Implements IDisposable

        ' The main Business Object class to manage all work to Types

        Private _intOrganizationId As Integer
        Private disposedValue As Boolean = False        ' To detect redundant calls

#Region "Public Properties"

        Public Property intOrganizationId() As Integer
            Get
                Return _intOrganizationId
            End Get
            Set(ByVal value As Integer)
                _intOrganizationId = value
            End Set
        End Property

#End Region

#Region "Functions"

        ''' <summary>
        ''' Runs [dbo].[GTKT_SP_Types] with operation GETALL for the current organization and
        ''' returns the first result set. If the procedure returns no result set, Tables(0) throws.
        ''' </summary>
        Public Function getTypeListByOrgId() As DataTable

            ' An upper bound of 1 gives exactly the two parameters the procedure call passes.
            Dim _paramTicket(1) As SqlParameter
            _paramTicket(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            _paramTicket(0).Value = "GETALL"
            ' The integer id goes through a parameter declared as NVarChar(50), so it is sent as
            ' text; for example, 12 is sent as "12".
            _paramTicket(1) = New SqlParameter("@intOrganizationId", SqlDbType.NVarChar, 50)
            _paramTicket(1).Value = _intOrganizationId

            Dim dtType As DataTable = Nothing
            dtType = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Types]", _paramTicket).Tables(0)
            _paramTicket = Nothing
            Return dtType

        End Function

#End Region

#Region "IDisposable IMplementation"

        ''' <summary>
        ''' Only records that disposal happened; the class holds no connection or other resource
        ''' between calls.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
