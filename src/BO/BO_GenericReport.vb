' Reads ticket report data through two stored procedures, using the ticket ID, attendant ID and
' date range set on the properties. GetGenericReportData calls GTKT_SP_GenericReportViewer once
' per table name and gathers the five results into one DataSet. It then links them with four
' DataRelations on two-column keys that include Ticket ID. getAllTickets and saveReportDetails
' both call GTKT_SP_GenericReport, and the @nvOperation value tells them apart. Set the properties
' before calling any method, since each method reads them when it builds its parameters.
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Namespace BO
Public Class BO_GenericReport
    Implements IDisposable

    ''' <summary>
    ''' The methods read these auto-properties through their hidden backing fields (_dtFromDate and
    ''' so on), so a value set through a property is the one that reaches the SQL parameters.
    ''' </summary>
    Public Property dtFromDate() As DateTime
    Public Property dtToDate() As DateTime
    Public Property intAttendantID() As Integer
    Public Property nvTicketID() As String

    Public Function GetGenericReportData() As DataSet
        Dim SQL_SP_GenericReportViewer = "[dbo].[GTKT_SP_GenericReportViewer]"
        Dim pobjGenericDS As New DataSet
        Dim pobjRelation As DataRelation

        ' The same two parameter objects serve all five calls below; only @nv_Table changes, so
        ' each call returns the rows for the table named in it.
        Dim arParams(1) As SqlParameter
        arParams(0) = New SqlParameter("@nv_Table", SqlDbType.NVarChar, 100)
        arParams(0).Value = String.Empty
        arParams(1) = New SqlParameter("@nv_TicketID", SqlDbType.NText)
        arParams(1).Value = _nvTicketID

        arParams(0).Value = "Ticket"

        ' Copy is needed because a DataTable can belong to only one DataSet, and the table from
        ' ExecuteDataset already belongs to the DataSet it returned. Only the first result table
        ' of each call is kept.
        pobjGenericDS.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, SQL_SP_GenericReportViewer, arParams).Tables(0).Copy())
        ' Naming by index relies on the order of the adds: Ticket is 0, Organisation 1,
        ' Organisation_Doc_Variant 2, Contravention 3 and Attendant 4. The relations below look
        ' tables up by these names.
        pobjGenericDS.Tables(0).TableName = "Ticket"

        arParams(0).Value = "Organisation"

        pobjGenericDS.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, SQL_SP_GenericReportViewer, arParams).Tables(0).Copy())
        pobjGenericDS.Tables(1).TableName = "Organisation"

        arParams(0).Value = "Organisation_Doc_Variant"

        pobjGenericDS.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, SQL_SP_GenericReportViewer, arParams).Tables(0).Copy())
        pobjGenericDS.Tables(2).TableName = "Organisation_Doc_Variant"

        arParams(0).Value = "Contravention"

        pobjGenericDS.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, SQL_SP_GenericReportViewer, arParams).Tables(0).Copy())
        pobjGenericDS.Tables(3).TableName = "Contravention"

        arParams(0).Value = "Attendant"

        pobjGenericDS.Tables.Add(SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, SQL_SP_GenericReportViewer, arParams).Tables(0).Copy())
        pobjGenericDS.Tables(4).TableName = "Attendant"

        ' ''Add Relation(s)
        ' ''---------------
        Dim strRelationshipName As String
        Dim arParentCols() As DataColumn
        Dim arChildCols() As DataColumn

        strRelationshipName = "Ticket_Organisation_Key"

        'Get parent and child columns
        ReDim arParentCols(1)
        ' Each relation pairs an ID column with Ticket ID, so a child row matches a parent only
        ' when both values are equal. Each named column must exist in the result; otherwise the
        ' array holds Nothing and the DataRelation constructor throws.
        arParentCols(0) = pobjGenericDS.Tables("Organisation").Columns("Organisation ID")
        arParentCols(1) = pobjGenericDS.Tables("Organisation").Columns("Ticket ID")

        ReDim arChildCols(1)
        arChildCols(0) = pobjGenericDS.Tables("Ticket").Columns("Organisation ID")
        arChildCols(1) = pobjGenericDS.Tables("Ticket").Columns("Ticket ID")

        ' This constructor also creates a unique constraint on the parent columns and a foreign
        ' key on the child columns. Relations.Add therefore throws if two parent rows share a key
        ' pair, or if a child row's non-null key pair has no parent.
        pobjRelation = New DataRelation(strRelationshipName, arParentCols, arChildCols)

        pobjGenericDS.Relations.Add(pobjRelation)

        strRelationshipName = "Ticket_Contravention_Key"

        'Get parent and child columns
        ReDim arParentCols(1)
        arParentCols(0) = pobjGenericDS.Tables("Contravention").Columns("Contravention ID")
        arParentCols(1) = pobjGenericDS.Tables("Contravention").Columns("Ticket ID")

        ReDim arChildCols(1)
        arChildCols(0) = pobjGenericDS.Tables("Ticket").Columns("Contravention ID")
        arChildCols(1) = pobjGenericDS.Tables("Ticket").Columns("Ticket ID")

        pobjRelation = New DataRelation(strRelationshipName, arParentCols, arChildCols)

        pobjGenericDS.Relations.Add(pobjRelation)

        strRelationshipName = "Ticket_Attendant_Key"

        'Get parent and child columns
        ReDim arParentCols(1)
        arParentCols(0) = pobjGenericDS.Tables("Attendant").Columns("Attendant ID")
        arParentCols(1) = pobjGenericDS.Tables("Attendant").Columns("Ticket ID")

        ReDim arChildCols(1)
        arChildCols(0) = pobjGenericDS.Tables("Ticket").Columns("Attendant ID")
        arChildCols(1) = pobjGenericDS.Tables("Ticket").Columns("Ticket ID")

        pobjRelation = New DataRelation(strRelationshipName, arParentCols, arChildCols)

        pobjGenericDS.Relations.Add(pobjRelation)

        strRelationshipName = "Organisation_Doc_Variant_Organisation_Key"

        'Get parent and child columns
        ReDim arParentCols(1)
        ' Organisation is the parent of both Ticket and Organisation_Doc_Variant through the same
        ' two columns, so one Organisation row can be reached from its tickets and from its
        ' document variant rows.
        arParentCols(0) = pobjGenericDS.Tables("Organisation").Columns("Organisation ID")
        arParentCols(1) = pobjGenericDS.Tables("Organisation").Columns("Ticket ID")

        ReDim arChildCols(1)
        arChildCols(0) = pobjGenericDS.Tables("Organisation_Doc_Variant").Columns("Organisation ID")
        arChildCols(1) = pobjGenericDS.Tables("Organisation_Doc_Variant").Columns("Ticket ID")

        pobjRelation = New DataRelation(strRelationshipName, arParentCols, arChildCols)

        pobjGenericDS.Relations.Add(pobjRelation)

        arParams = Nothing
        pobjRelation = Nothing

        Return pobjGenericDS
    End Function

    ''' <summary>
    ''' This function will return all tickets in which attendant present or not present from @FromDate and @ToDate.
    ''' </summary>
    ''' <returns>Datatable</returns>
    ''' <remarks></remarks>
    Function getAllTickets() As DataTable
        ' @nvOperation set to getAllTickets selects what the procedure does. An unset date is
        ' DateTime.MinValue, which lies below the SQL Server datetime range, so set dtFromDate and
        ' dtToDate before calling.
        Dim arrParams(3) As System.Data.SqlClient.SqlParameter
        arrParams(0) = New System.Data.SqlClient.SqlParameter("@nvOperation", System.Data.SqlDbType.NVarChar, 50)
        arrParams(0).Value = "getAllTickets"

        arrParams(1) = New System.Data.SqlClient.SqlParameter("@int_AttendantID", System.Data.SqlDbType.Int)
        arrParams(1).Value = _intAttendantID

        arrParams(2) = New System.Data.SqlClient.SqlParameter("@dtFromDate", System.Data.SqlDbType.DateTime)
        arrParams(2).Value = _dtFromDate

        arrParams(3) = New System.Data.SqlClient.SqlParameter("@dtToDate", System.Data.SqlDbType.DateTime)
        arrParams(3).Value = _dtToDate

        Dim dtTicketDetails As DataTable = Nothing
        ' Only the first result table is returned; any further result sets from the procedure are
        ' dropped.
        dtTicketDetails = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_GenericReport]", arrParams).Tables(0)
        arrParams = Nothing
        Return dtTicketDetails
    End Function

    ''' <summary>
    ''' This function will insert details who run the report.
    ''' </summary>
    ''' <remarks></remarks>

    Sub saveReportDetails()
        ' This uses the same procedure with @nvOperation set to saveReportDetails, plus the ticket
        ' ID. @nv_TicketID has no size, so its size is taken from the value.
        Dim arrParams(4) As System.Data.SqlClient.SqlParameter
        arrParams(0) = New System.Data.SqlClient.SqlParameter("@nvOperation", System.Data.SqlDbType.NVarChar, 50)
        arrParams(0).Value = "saveReportDetails"

        arrParams(1) = New System.Data.SqlClient.SqlParameter("@int_AttendantID", System.Data.SqlDbType.Int)
        arrParams(1).Value = _intAttendantID

        arrParams(2) = New System.Data.SqlClient.SqlParameter("@nv_TicketID", System.Data.SqlDbType.NVarChar)
        arrParams(2).Value = _nvTicketID

        arrParams(3) = New System.Data.SqlClient.SqlParameter("@dtFromDate", System.Data.SqlDbType.DateTime)
        arrParams(3).Value = _dtFromDate

        arrParams(4) = New System.Data.SqlClient.SqlParameter("@dtToDate", System.Data.SqlDbType.DateTime)
        arrParams(4).Value = _dtToDate

        ' The scalar result is not used; the call runs only for its effect in the database.
        SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_GenericReport]", arrParams)
        arrParams = Nothing
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ''' <summary>
    ''' This only marks the object as disposed. A subclass that holds resources can override it and
    ''' release them when disposing is True.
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
