Imports System
Imports System.Data

Imports torriZa.DAL.SQLHelper
Imports System.Data.SqlClient

Namespace BO
''' <summary>
''' This class performs the necessary DB operation for Table LetterStrings.
''' </summary>
Public Class BO_LetterStrings : Implements IDisposable

#Region "  Class Level Variables "
    ' Column Level Variables
    Private _intLetterStringId As Integer
    Private _ntxtLetterString As String
#End Region

#Region "  Public Properties "
    Public Property intLetterStringId() As Integer
        Get
            Return Me._intLetterStringId
        End Get
        Set(ByVal Value As Integer)
            Me._intLetterStringId = Value
        End Set
    End Property
    Public Property ntxtLetterString() As String
        Get
            Return Me._ntxtLetterString
        End Get
        Set(ByVal Value As String)
            Me._ntxtLetterString = Value
        End Set
    End Property

#End Region

#Region "  Methods  "
    ''' <summary>
    ''' This sub procedure is used to get LetterStrings Information.
    ''' </summary>
    Public Function getLetterStringsByTicketId(ByVal intTicketId As Integer) As DataTable

        ' Dim sqlPrmtr(1) makes a two-slot array, indices 0 and 1, one for each parameter filled
        ' below.
        Dim sqlPrmtr(1) As SqlParameter
        ' Operation.
        sqlPrmtr(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        ' Every method in this class calls the same procedure, GTKT_SP_LetterStrings; this
        ' @nvOperation value is what picks the query it runs.
        sqlPrmtr(0).Value = "getLetterStringsByTicketID"
        ' Ticket Id.
        sqlPrmtr(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        ' The Integer ticket id is widened into a BigInt parameter, so any Integer value fits.
        sqlPrmtr(1).Value = intTicketId

        ' Tables(0) takes the first result set, so the procedure must return at least one, even an
        ' empty one, for this line not to throw.
        Dim dtLetterStrings As DataTable = ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_LetterStrings]", sqlPrmtr).Tables(0)

        sqlPrmtr = Nothing

        Return dtLetterStrings

    End Function
    ''' <summary>
    ''' This sub procedure is used to get Letter String Text by Letter String ID.
    ''' </summary>
    Public Sub getLetterStringTextById()

        ' Works through the object's state rather than arguments: callers set intLetterStringId
        ' first, call this, then read ntxtLetterString.
        Dim sqlPrmtr(1) As SqlParameter
        ' Operation.
        sqlPrmtr(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        sqlPrmtr(0).Value = "getLetterStringTextById"
        ' LetterString Id.
        sqlPrmtr(1) = New SqlParameter("@int_LetterStringID", SqlDbType.BigInt)
        sqlPrmtr(1).Value = Me._intLetterStringId

        Dim objLetterStringText As Object = ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_LetterStrings]", sqlPrmtr)

        ' No row (Nothing) and a SQL NULL (DBNull) both give an empty string; any other value is
        ' trimmed, e.g. "  Text  " becomes "Text".
        Me._ntxtLetterString = If(objLetterStringText Is Nothing OrElse IsDBNull(objLetterStringText), "", objLetterStringText.ToString().Trim())

        sqlPrmtr = Nothing

    End Sub

    ''' <summary>
    ''' This sub procedure is used to get LetterStrings Information.
    ''' </summary>
    Public Function getLetterStringsByPermitId(ByVal intPermitId As Integer) As DataTable

        Dim sqlPrmtr(1) As SqlParameter
        ' Operation.
        sqlPrmtr(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        sqlPrmtr(0).Value = "getLetterStringsByPermitID"
        ' Permit Id.
        sqlPrmtr(1) = New SqlParameter("@intPermitID", SqlDbType.BigInt)
        sqlPrmtr(1).Value = intPermitId

        Dim dtLetterStrings As DataTable = ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_LetterStrings]", sqlPrmtr).Tables(0)

        sqlPrmtr = Nothing

        Return dtLetterStrings

    End Function
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Dispose only sets this flag; the class keeps no connection between calls, since each method
    ''' passes BO_Common.strConnStr to the helper.
    ''' </summary>
    Private disposedValue As Boolean = False
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
