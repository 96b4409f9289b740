Imports System.Data.SqlClient
Imports torriZa.DAL
Namespace BO
    Public Class BO_PCNIssued
        Implements IDisposable

        Private _dtFromDate As DateTime
        Private _dtToDate As DateTime
        Private _intAttendantID As Integer
        Private _intContraventionID As Integer
        Private _intEZoneID As Integer
        Private _intLocationID As Integer
        Private _nvTicketID As String
        Private _intOrganisationID As Integer
        Private disposedValue As Boolean = False        ' To detect redundant calls

        Public Property dtFromDate() As DateTime
            Get
                Return _dtFromDate
            End Get
            Set(ByVal Value As DateTime)
                _dtFromDate = Value
            End Set
        End Property
        Public Property dtToDate() As DateTime
            Get
                Return _dtToDate
            End Get
            Set(ByVal Value As DateTime)
                _dtToDate = Value
            End Set
        End Property
        Public Property intAttendantID() As Integer
            Get
                Return _intAttendantID
            End Get
            Set(ByVal Value As Integer)
                _intAttendantID = Value
            End Set
        End Property
        Public Property intContraventionID() As Integer
            Get
                Return _intContraventionID
            End Get
            Set(ByVal Value As Integer)
                _intContraventionID = Value
            End Set
        End Property
        Public Property intEZoneID() As Integer
            Get
                Return _intEZoneID
            End Get
            Set(ByVal Value As Integer)
                _intEZoneID = Value
            End Set
        End Property
        Public Property intLocationID() As Integer
            Get
                Return _intLocationID
            End Get
            Set(ByVal Value As Integer)
                _intLocationID = Value
            End Set
        End Property
        Public Property intOrganisationID() As Integer
            Get
                Return _intOrganisationID
            End Get
            Set(ByVal Value As Integer)
                _intOrganisationID = Value
            End Set
        End Property
        Public Property nvTicketID() As String
            Get
                Return _nvTicketID
            End Get
            Set(ByVal Value As String)
                _nvTicketID = Value
            End Set
        End Property

        ''' <summary>
        ''' Runs one stored procedure call with eight parameters built from the filter fields and
        ''' returns only the first result set. If the procedure returns no result set, Tables(0)
        ''' throws rather than yielding an empty table.
        ''' </summary>
        Public Function bindPCNIssuedGrid() As DataTable
            ' Visual Basic array bounds are inclusive, so sqlParams(7) holds eight parameters,
            ' indexes 0 through 7, one for each assignment below.
            Dim sqlParams(7) As SqlParameter
            sqlParams(0) = New SqlParameter("@nv_MergeOperation", SqlDbType.NVarChar, 100)
            ' Sent as the same fixed string on every call; no property changes it.
            sqlParams(0).Value = "PCNIssued"
            ' An unset DateTime field is DateTime.MinValue, which lies outside SQL Server's
            ' datetime range (it starts in 1753). The call therefore fails at execution unless
            ' both dates have been set through their properties.
            sqlParams(1) = New SqlParameter("@dtFromDate", SqlDbType.DateTime)
            sqlParams(1).Value = _dtFromDate
            sqlParams(2) = New SqlParameter("@dtToDate", SqlDbType.DateTime)
            sqlParams(2).Value = _dtToDate
            ' Integer filters are passed as they are, even when zero. Nothing here substitutes
            ' DBNull, so how a 0 is treated is up to the procedure.
            sqlParams(3) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
            sqlParams(3).Value = _intOrganisationID
            sqlParams(4) = New SqlParameter("@int_ContraventionID", SqlDbType.Int)
            sqlParams(4).Value = _intContraventionID
            sqlParams(5) = New SqlParameter("@int_EZoneID", SqlDbType.Int)
            sqlParams(5).Value = _intEZoneID
            sqlParams(6) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            sqlParams(6).Value = _intAttendantID
            sqlParams(7) = New SqlParameter("@int_LocationID", SqlDbType.Int)
            sqlParams(7).Value = _intLocationID

            Dim dtTable As DataTable = Nothing
            dtTable = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[BELLEZA_SP_PCNIssued]", sqlParams).Tables(0)
            sqlParams = Nothing
            Return dtTable
        End Function
        Public Function GetPCNIssuedReportData() As DataSet
            Dim sProcName As String = "[dbo].[BELLEZA_SP_PCNIssuedReport]"
            Dim sqlParams(1) As SqlParameter
            Dim ds, dsReport As DataSet
            Dim drRelation As DataRelation
            ds = New DataSet()
            ' One parameter array is reused for all five calls. Only the @nv_Table value changes,
            ' while @nv_TicketID keeps the ticket field's value throughout.
            sqlParams(0) = New SqlParameter("@nv_Table", SqlDbType.NVarChar, 100)
            sqlParams(0).Value = String.Empty
            sqlParams(1) = New SqlParameter("@nv_TicketID", SqlDbType.NText)
            sqlParams(1).Value = _nvTicketID
            sqlParams(0).Value = "Ticket"
            ' Copy is required because a DataTable already owned by the DataSet that
            ' ExecuteDataset returned cannot be added to a second DataSet; Add would throw. Each
            ' added table lands at the next index, which the following TableName assignment relies
            ' on.
            ds.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, sProcName, sqlParams).Tables(0).Copy)
            ds.Tables(0).TableName = "Ticket"
            sqlParams(0).Value = "Organisation"
            ds.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, sProcName, sqlParams).Tables(0).Copy)
            ds.Tables(1).TableName = "Organisation"
            sqlParams(0).Value = "Organisation_Doc_Variant"
            ds.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, sProcName, sqlParams).Tables(0).Copy)
            ds.Tables(2).TableName = "Organisation_Doc_Variant"
            sqlParams(0).Value = "Contravention"
            ds.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, sProcName, sqlParams).Tables(0).Copy)
            ds.Tables(3).TableName = "Contravention"
            sqlParams(0).Value = "Attendant"
            ds.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, sProcName, sqlParams).Tables(0).Copy)
            ds.Tables(4).TableName = "Attendant"
            ' Adding a relation also creates a unique constraint on the parent columns and a
            ' foreign key on the child columns. Duplicate (Organisation ID, Ticket ID) pairs in
            ' Organisation, or Ticket rows with no matching parent, make Relations.Add throw. A
            ' misspelled column name returns Nothing and the DataRelation constructor fails.
            drRelation = New DataRelation("Ticket_Organisation_Key", New DataColumn() {ds.Tables("Organisation").Columns("Organisation ID"), ds.Tables("Organisation").Columns("Ticket ID")}, New DataColumn() {ds.Tables("Ticket").Columns("Organisation ID"), ds.Tables("Ticket").Columns("Ticket ID")})
            ds.Relations.Add(drRelation)
            drRelation = New DataRelation("Ticket_Contravention_Key", New DataColumn() {ds.Tables("Contravention").Columns("Contravention ID"), ds.Tables("Contravention").Columns("Ticket ID")}, New DataColumn() {ds.Tables("Ticket").Columns("Contravention ID"), ds.Tables("Ticket").Columns("Ticket ID")})
            ds.Relations.Add(drRelation)
            drRelation = New DataRelation("Ticket_Attendant_Key", New DataColumn() {ds.Tables("Attendant").Columns("Attendant ID"), ds.Tables("Attendant").Columns("Ticket ID")}, New DataColumn() {ds.Tables("Ticket").Columns("Attendant ID"), ds.Tables("Ticket").Columns("Ticket ID")})
            ds.Relations.Add(drRelation)
            ' Organisation is the parent of both Ticket and Organisation_Doc_Variant, so its key
            ' pair must be unique for both relations to be added.
            drRelation = New DataRelation("Organisation_Doc_Variant_Organisation_Key", New DataColumn() {ds.Tables("Organisation").Columns("Organisation ID"), ds.Tables("Organisation").Columns("Ticket ID")}, New DataColumn() {ds.Tables("Organisation_Doc_Variant").Columns("Organisation ID"), ds.Tables("Organisation_Doc_Variant").Columns("Ticket ID")})
            ds.Relations.Add(drRelation)

            sqlParams = Nothing
            drRelation = Nothing
            ' dsReport refers to the same object as ds; nothing is copied.
            dsReport = ds
            Return dsReport
        End Function

        ''' <summary>
        ''' Only records that disposal happened; the class has no field that holds a resource
        ''' needing release.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            Me.disposedValue = True
        End Sub
        ''' <summary>
        ''' Lets callers wrap the object in a Using block; it forwards to Dispose(True) and tells
        ''' the runtime to skip finalization.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
