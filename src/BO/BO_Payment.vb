' Payment data access: each public method packs either its arguments or the state held in this
' object into SqlParameter arrays, runs a stored procedure through SqlHelper with the connection
' string from BO_Common, and returns a DataTable, DataSet, scalar, array or success flag. The two
' receipt methods read the flat payment fields, so callers set those properties first; the permit
' variant then names the six result tables and links them with relations in GenerateXmlSchema.
' AddReceiptDocument and the three Undo methods read a request-info object and report database
' errors through the paired response-info object instead of throwing them. The type and card
' lookups take their key as an argument and keep no state. GetParkingEvents reads rows through a
' data reader into ParkingEvent objects.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports torriZa.DAL

Namespace BO
''' <summary>
''' One instance holds the input for a payment operation in its fields and request-info objects, and
''' the outcome in its response-info objects. Those objects stay on the instance after a call, so
''' reusing it means the previous request and response are still present until they are overwritten.
''' </summary>
Public Class BO_Payment
    Implements IDisposable

    ''' <summary>
    ''' The flat payment fields are read only by getPaymentReceipt and getPaymentReceiptForPermit.
    ''' Of the two keys, _intTicketID is sent only for the ticket receipt and _intPermitID only for
    ''' the permit receipt.
    ''' </summary>
    Private _intTicketID As Integer
    ''' <summary>
    ''' The amount is held and sent as text in an NVarChar(50) parameter rather than as a number.
    ''' </summary>
    Private _nvAmount As String
    Private _nvNumber As String
    Private _nvPIN As String
    Private _nvPayeeName As String
    Private _nvPayeeAddress As String
    Private _bitSMSforDriver As Boolean
    Private _nvSMSNumber As String
    Private _nvContactName As String
    Private _nvCardType As String
    Private _nvCardExpiry As String
    Private _nvCardSecurityNumber As String
    ''' <summary>
    ''' This value is sent as Char(1). If it is never set, it holds Chr(0), the Char default.
    ''' </summary>
    Private _charModeOfPayment As Char
    Private _intPermitID As Integer

    ''' <summary>
    ''' The request is read field by field by AddReceiptDocument, so callers fill this object, or
    ''' replace it through the property, before that call. The response is created up front so the
    ''' method can write its result without a prior assignment.
    ''' </summary>
    Private _AddPaymentReceiptRequestInfo As New AddPaymentReceiptRequestInfo()
    Private _AddPaymentReceiptResponseInfo As New AddPaymentReceiptResponseInfo()

    ''' <summary>
    ''' AddReceiptDocument always reads whichever object this property currently holds. Assigning a
    ''' new one discards the old object's values.
    ''' </summary>
    Public Property AddPaymentReceiptRequestInfo() As AddPaymentReceiptRequestInfo
        Get
            Return _AddPaymentReceiptRequestInfo
        End Get
        Set(ByVal value As AddPaymentReceiptRequestInfo)
            _AddPaymentReceiptRequestInfo = value
        End Set
    End Property

    ''' <summary>
    ''' AddReceiptDocument writes ErrorCode and ErrorMessage here whenever it ends in success or a
    ''' SqlException.
    ''' </summary>
    Public Property AddPaymentReceiptResponseInfo() As AddPaymentReceiptResponseInfo
        Get
            Return _AddPaymentReceiptResponseInfo
        End Get
        Set(ByVal value As AddPaymentReceiptResponseInfo)
            _AddPaymentReceiptResponseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The ticket receipt sends this key, while the ticket lookup methods ignore it and use their
    ''' own argument.
    ''' </summary>
    Public Property intTicketID As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property
    Public Property nvAmount As String
        Get
            Return _nvAmount
        End Get
        Set(ByVal Value As String)
            _nvAmount = Value
        End Set
    End Property
    Public Property nvNumber As String
        Get
            Return _nvNumber
        End Get
        Set(ByVal Value As String)
            _nvNumber = Value
        End Set
    End Property
    Public Property nvPIN As String
        Get
            Return _nvPIN
        End Get
        Set(ByVal Value As String)
            _nvPIN = Value
        End Set
    End Property
    Public Property nvPayeeName As String
        Get
            Return _nvPayeeName
        End Get
        Set(ByVal Value As String)
            _nvPayeeName = Value
        End Set
    End Property
    Public Property nvPayeeAddress As String
        Get
            Return _nvPayeeAddress
        End Get
        Set(ByVal Value As String)
            _nvPayeeAddress = Value
        End Set
    End Property
    Public Property bitSMSforDriver As Boolean
        Get
            Return _bitSMSforDriver
        End Get
        Set(ByVal Value As Boolean)
            _bitSMSforDriver = Value
        End Set
    End Property
    Public Property nvSMSNumber As String
        Get
            Return _nvSMSNumber
        End Get
        Set(ByVal Value As String)
            _nvSMSNumber = Value
        End Set
    End Property
    Public Property nvContactName As String
        Get
            Return _nvContactName
        End Get
        Set(ByVal Value As String)
            _nvContactName = Value
        End Set
    End Property
    Public Property nvCardType As String
        Get
            Return _nvCardType
        End Get
        Set(ByVal Value As String)
            _nvCardType = Value
        End Set
    End Property
    Public Property nvCardExpiry As String
        Get
            Return _nvCardExpiry
        End Get
        Set(ByVal Value As String)
            _nvCardExpiry = Value
        End Set
    End Property
    Public Property nvCardSecurityNumber As String
        Get
            Return _nvCardSecurityNumber
        End Get
        Set(ByVal Value As String)
            _nvCardSecurityNumber = Value
        End Set
    End Property
    Public Property charModeOfPayment As Char
        Get
            Return _charModeOfPayment
        End Get
        Set(ByVal Value As Char)
            _charModeOfPayment = Value
        End Set
    End Property
    ''' <summary>
    ''' Only getPaymentReceiptForPermit sends this key.
    ''' </summary>
    Public Property intPermitID As Integer
        Get
            Return _intPermitID
        End Get
        Set(ByVal Value As Integer)
            _intPermitID = Value
        End Set
    End Property
    ''' <summary>
    ''' This property wraps the public field _UndoPaymentRequestInfo, which starts as Nothing. It
    ''' must be assigned before UndoPayement runs, because that method reads it while building
    ''' parameters.
    ''' </summary>
    Public Property UndoPaymentRequestInfo() As UndoPaymentRequestInfo
        Get
            Return _UndoPaymentRequestInfo
        End Get
        Set(ByVal value As UndoPaymentRequestInfo)
            _UndoPaymentRequestInfo = value
        End Set
    End Property
    ''' <summary>
    ''' This is the same object as the public field _UndoPaymentResponseInfo. It is created at
    ''' construction and overwritten by every UndoPayement call.
    ''' </summary>
    Public Property UndoPaymentResponseInfo() As UndoPaymentResponseInfo
        Get
            Return _UndoPaymentResponseInfo
        End Get
        Set(ByVal value As UndoPaymentResponseInfo)
            _UndoPaymentResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' This property starts as Nothing and must be assigned before UndoPaymentForPermit is called.
    ''' </summary>
    Public Property UndoPaymentForPermitRequestInfo() As UndoPaymentForPermitRequestInfo
        Get
            Return _UndoPaymentForPermitRequestInfo
        End Get
        Set(ByVal value As UndoPaymentForPermitRequestInfo)
            _UndoPaymentForPermitRequestInfo = value
        End Set
    End Property
    Public Property UndoPaymentForPermitResponseInfo() As UndoPaymentForPermitResponseInfo
        Get
            Return _UndoPaymentForPermitResponseInfo
        End Get
        Set(ByVal value As UndoPaymentForPermitResponseInfo)
            _UndoPaymentForPermitResponseInfo = value
        End Set
    End Property
    ''' <summary>
    ''' This property starts as Nothing and must be assigned before UndoPrePaidCard is called.
    ''' </summary>
    Public Property UndoPrePaidCardRequestInfo() As UndoPrePaidCardRequestInfo
        Get
            Return _UndoPrePaidCardRequestInfo
        End Get
        Set(ByVal value As UndoPrePaidCardRequestInfo)
            _UndoPrePaidCardRequestInfo = value
        End Set
    End Property
    Public Property UndoPrePaidCardResponseInfo() As UndoPrePaidCardResponseInfo
        Get
            Return _UndoPrePaidCardResponseInfo
        End Get
        Set(ByVal value As UndoPrePaidCardResponseInfo)
            _UndoPrePaidCardResponseInfo = value
        End Set
    End Property
    Public Function fillPaymentGridByTicketID(ByVal intTicketID As Integer) As DataTable
        Dim dtPayments As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "fillPaymentGridByTicketID"
        arisParam(1) = New SqlClient.SqlParameter("@int_TicketID", SqlDbType.BigInt)
        arisParam(1).Value = intTicketID
        ' Tables(0) needs the procedure to return at least one result set; if it returns none, the
        ' index throws.
        dtPayments = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtPayments
    End Function
    ''' <summary>
    ''' This method follows the same pattern as fillPaymentGridByTicketID, with a different
    ''' operation text.
    ''' </summary>
    Public Function getCardTypesByTicketID(ByVal intTicketID As Integer) As DataTable
        Dim dtCardTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getCardTypesByTicketID"
        arisParam(1) = New SqlClient.SqlParameter("@int_TicketID", SqlDbType.BigInt)
        arisParam(1).Value = intTicketID
        dtCardTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtCardTypes
    End Function
    ''' <summary>
    ''' This method follows the same pattern, selecting payment types for the given ticket.
    ''' </summary>
    Public Function getPaymentTypesByTicketID(ByVal intTicketID As Integer) As DataTable
        Dim dtPaymentTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getPaymentTypesByTicketID"
        arisParam(1) = New SqlClient.SqlParameter("@int_TicketID", SqlDbType.BigInt)
        arisParam(1).Value = intTicketID
        dtPaymentTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtPaymentTypes
    End Function
    ''' <summary>
    ''' All thirteen flat fields, keyed by _intTicketID, go to [dbo].[GTKT_SP_PayPCNReceipt], and
    ''' the method returns the first result table. Fields that were never set are sent as 0, False,
    ''' Chr(0) or Nothing. Unlike the lookups, this call carries no operation name.
    ''' </summary>
    Public Function getPaymentReceipt() As DataTable
        Dim dtReceipt As DataTable
        Dim arisParam(12) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@int_TicketID", SqlDbType.BigInt)
        arisParam(0).Value = _intTicketID
        arisParam(1) = New SqlClient.SqlParameter("@nv_Amount", SqlDbType.NVarChar, 50)
        arisParam(1).Value = _nvAmount
        ' Declared sizes cap how much of each string is transmitted, because ADO.NET truncates
        ' longer values. For example, a 25-character number goes to the procedure as its first 20
        ' characters.
        arisParam(2) = New SqlClient.SqlParameter("@nv_Number", SqlDbType.NVarChar, 20)
        arisParam(2).Value = _nvNumber
        arisParam(3) = New SqlClient.SqlParameter("@nv_PIN", SqlDbType.NVarChar, 20)
        arisParam(3).Value = _nvPIN
        arisParam(4) = New SqlClient.SqlParameter("@nv_PayeeName", SqlDbType.NVarChar, 70)
        arisParam(4).Value = _nvPayeeName
        arisParam(5) = New SqlClient.SqlParameter("@nv_PayeeAddress", SqlDbType.NVarChar, 120)
        arisParam(5).Value = _nvPayeeAddress
        arisParam(6) = New SqlClient.SqlParameter("@bit_SMSforDriver", SqlDbType.Bit)
        arisParam(6).Value = _bitSMSforDriver
        arisParam(7) = New SqlClient.SqlParameter("@nv_SMSNumber", SqlDbType.NVarChar, 50)
        arisParam(7).Value = _nvSMSNumber
        arisParam(8) = New SqlClient.SqlParameter("@nv_ContactName", SqlDbType.NVarChar, 70)
        arisParam(8).Value = _nvContactName
        arisParam(9) = New SqlClient.SqlParameter("@nv_CardType", SqlDbType.NVarChar, 50)
        arisParam(9).Value = _nvCardType
        arisParam(10) = New SqlClient.SqlParameter("@nv_CardExpiry", SqlDbType.NVarChar, 50)
        arisParam(10).Value = _nvCardExpiry
        ' At most 10 characters of the security number reach the procedure.
        arisParam(11) = New SqlClient.SqlParameter("@nv_CardSecurityNumber", SqlDbType.NVarChar, 10)
        arisParam(11).Value = _nvCardSecurityNumber
        arisParam(12) = New SqlClient.SqlParameter("@char_ModeOfPayment", SqlDbType.Char, 1)
        arisParam(12).Value = _charModeOfPayment
        dtReceipt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPCNReceipt]", arisParam).Tables(0)
        Return dtReceipt
    End Function
    Public Function getPaymentReceiptForPermit() As DataSet
        Dim dsReceipt As DataSet
        Dim arisParam(12) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@int_PermitID", SqlDbType.BigInt)
        arisParam(0).Value = _intPermitID
        arisParam(1) = New SqlClient.SqlParameter("@nv_Amount", SqlDbType.NVarChar, 50)
        arisParam(1).Value = _nvAmount
        arisParam(2) = New SqlClient.SqlParameter("@nv_Number", SqlDbType.NVarChar, 20)
        arisParam(2).Value = _nvNumber
        arisParam(3) = New SqlClient.SqlParameter("@nv_PIN", SqlDbType.NVarChar, 20)
        arisParam(3).Value = _nvPIN
        arisParam(4) = New SqlClient.SqlParameter("@nv_PayeeName", SqlDbType.NVarChar, 70)
        arisParam(4).Value = _nvPayeeName
        arisParam(5) = New SqlClient.SqlParameter("@nv_PayeeAddress", SqlDbType.NVarChar, 120)
        arisParam(5).Value = _nvPayeeAddress
        arisParam(6) = New SqlClient.SqlParameter("@bit_SMSforDriver", SqlDbType.Bit)
        arisParam(6).Value = _bitSMSforDriver
        arisParam(7) = New SqlClient.SqlParameter("@nv_SMSNumber", SqlDbType.NVarChar, 50)
        arisParam(7).Value = _nvSMSNumber
        arisParam(8) = New SqlClient.SqlParameter("@nv_ContactName", SqlDbType.NVarChar, 70)
        arisParam(8).Value = _nvContactName
        arisParam(9) = New SqlClient.SqlParameter("@nv_CardType", SqlDbType.NVarChar, 50)
        arisParam(9).Value = _nvCardType
        arisParam(10) = New SqlClient.SqlParameter("@nv_CardExpiry", SqlDbType.NVarChar, 50)
        arisParam(10).Value = _nvCardExpiry
        arisParam(11) = New SqlClient.SqlParameter("@nv_CardSecurityNumber", SqlDbType.NVarChar, 10)
        arisParam(11).Value = _nvCardSecurityNumber
        arisParam(12) = New SqlClient.SqlParameter("@char_ModeOfPayment", SqlDbType.Char, 1)
        arisParam(12).Value = _charModeOfPayment
        dsReceipt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPermitReceipt]", arisParam)
        ' This must run once on a fresh DataSet. A second call would try to add relation names
        ' that already exist, and DataRelationCollection rejects duplicate names.
        GenerateXmlSchema(dsReceipt)
        Return dsReceipt
    End Function
    ''' <summary>
    ''' This method renames the result tables by position and adds five DataRelations, changing the
    ''' passed DataSet in place. A DataRelation built this way also creates a unique constraint on
    ''' its parent columns and a foreign-key constraint on its child columns. The Add throws if the
    ''' returned rows repeat a parent key or hold a child key with no matching parent. Paired
    ''' columns must have matching data types, and column names such as "Permit ID", spaces
    ''' included, must match the procedure's output exactly.
    ''' </summary>
    Private Sub GenerateXmlSchema(ByVal dsReceipt As DataSet)
        ' The procedure's result-set order decides which data receives each name. Fewer than six
        ' result sets makes the first missing index throw.
        dsReceipt.Tables(0).TableName = "Permit"
        dsReceipt.Tables(1).TableName = "Payment"
        dsReceipt.Tables(2).TableName = "Organisation"
        dsReceipt.Tables(3).TableName = "PermitTypes"
        dsReceipt.Tables(4).TableName = "PermitCharges"
        dsReceipt.Tables(5).TableName = "PermitZones"

        Dim relation As DataRelation
        Dim strRelationName As String = "Payment_Permit_Key"

        ' Permit is the parent and Payment the child on Permit ID. Permit ID must therefore be
        ' unique in Permit, and each payment row's Permit ID must appear there.
        Dim parentColumnsMap(0) As DataColumn
        parentColumnsMap(0) = dsReceipt.Tables("Permit").Columns("Permit ID")
        Dim childColumnsMap(0) As DataColumn
        childColumnsMap(0) = dsReceipt.Tables("Payment").Columns("Permit ID")
        relation = New DataRelation(strRelationName, parentColumnsMap, childColumnsMap)
        dsReceipt.Relations.Add(relation)

        ' DataRelation takes its parent columns first, so the Organisation columns placed in
        ' childColumnsMap act as the parent key here and Permit is the child. Each (Organisation
        ' ID, Permit ID) pair must be unique in Organisation.
        strRelationName = "Permit_Organisation_Key"
        'Set the parent columns...
        childColumnsMap = New DataColumn(1) {}
        childColumnsMap(0) = dsReceipt.Tables("Organisation").Columns("Organisation ID")
        childColumnsMap(1) = dsReceipt.Tables("Organisation").Columns("Permit ID")
        'Set the child columns...
        parentColumnsMap = New DataColumn(1) {}
        parentColumnsMap(0) = dsReceipt.Tables("Permit").Columns("Organisation ID")
        parentColumnsMap(1) = dsReceipt.Tables("Permit").Columns("Permit ID")
        relation = New DataRelation(strRelationName, childColumnsMap, parentColumnsMap)
        dsReceipt.Relations.Add(relation)

        ' The first array passed is the parent, so Permit supplies the parent key (Permit ID,
        ' Permit Type ID, Organisation ID) and PermitTypes is the child. Columns are matched
        ' position by position, so each PermitTypes triple must exist in Permit.
        strRelationName = "PermitTypes_Permit_Key"
        'Set the parent columns...
        childColumnsMap = New DataColumn(2) {}
        childColumnsMap(0) = dsReceipt.Tables("Permit").Columns("Permit ID")
        childColumnsMap(1) = dsReceipt.Tables("Permit").Columns("Permit Type ID")
        childColumnsMap(2) = dsReceipt.Tables("Permit").Columns("Organisation ID")
        'Set the child columns...
        parentColumnsMap = New DataColumn(2) {}
        parentColumnsMap(0) = dsReceipt.Tables("PermitTypes").Columns("Permit ID")
        parentColumnsMap(1) = dsReceipt.Tables("PermitTypes").Columns("Permit Type ID")
        parentColumnsMap(2) = dsReceipt.Tables("PermitTypes").Columns("Organisation ID")
        relation = New DataRelation(strRelationName, childColumnsMap, parentColumnsMap)
        dsReceipt.Relations.Add(relation)

        ' This single-column link makes Permit the parent of PermitCharges on Permit ID, so one
        ' permit can have several charge rows.
        strRelationName = "PermitCharges_Permit_Key"
        childColumnsMap = New DataColumn(0) {}
        childColumnsMap(0) = dsReceipt.Tables("Permit").Columns("Permit ID")
        parentColumnsMap = New DataColumn(0) {}
        parentColumnsMap(0) = dsReceipt.Tables("PermitCharges").Columns("Permit ID")
        relation = New DataRelation(strRelationName, childColumnsMap, parentColumnsMap)
        dsReceipt.Relations.Add(relation)

        ' This link has the same three-column shape as the PermitTypes link, with Permit Zone ID
        ' in the middle position. Permit is the parent and PermitZones the child.
        strRelationName = "PermitZones_Permit_Key"
        'Set the parent columns...
        childColumnsMap = New DataColumn(2) {}
        childColumnsMap(0) = dsReceipt.Tables("Permit").Columns("Permit ID")
        childColumnsMap(1) = dsReceipt.Tables("Permit").Columns("Permit Zone ID")
        childColumnsMap(2) = dsReceipt.Tables("Permit").Columns("Organisation ID")
        'Set the child columns...
        parentColumnsMap = New DataColumn(2) {}
        parentColumnsMap(0) = dsReceipt.Tables("PermitZones").Columns("Permit ID")
        parentColumnsMap(1) = dsReceipt.Tables("PermitZones").Columns("Permit Zone ID")
        parentColumnsMap(2) = dsReceipt.Tables("PermitZones").Columns("Organisation ID")
        relation = New DataRelation(strRelationName, childColumnsMap, parentColumnsMap)
        dsReceipt.Relations.Add(relation)
    End Sub
    ''' <summary>
    ''' The permit lookups send their key as Int, while the ticket lookups send theirs as BigInt.
    ''' </summary>
    Public Function getCardTypesByPermitID(ByVal intPermitID As Integer) As DataTable
        Dim dtCardTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getCardTypesByPermitID"
        arisParam(1) = New SqlClient.SqlParameter("@int_PermitID", SqlDbType.Int)
        arisParam(1).Value = intPermitID
        dtCardTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtCardTypes
    End Function
    ''' <summary>
    ''' This method follows the same pattern, selecting payment types for the given permit.
    ''' </summary>
    Public Function getPaymentTypesByPermitID(ByVal intPermitID As Integer) As DataTable
        Dim dtPaymentTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getPaymentTypesByPermitID"
        arisParam(1) = New SqlClient.SqlParameter("@int_PermitID", SqlDbType.Int)
        arisParam(1).Value = intPermitID
        dtPaymentTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtPaymentTypes
    End Function
    ''' <summary>
    ''' The organisation key is sent as Int here, whereas getCardTypesByOrgID sends the same kind of
    ''' key as BigInt.
    ''' </summary>
    Public Function getPaymentTypesByOrgID(ByVal intOrganizationID As Integer) As DataTable
        Dim dtPaymentTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getPaymentTypesByOrgID"
        arisParam(1) = New SqlClient.SqlParameter("@int_OrganizationID", SqlDbType.Int)
        arisParam(1).Value = intOrganizationID
        dtPaymentTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtPaymentTypes
    End Function
    ''' <summary>
    ''' This call differs from getPaymentTypesByOrgID only in its operation text.
    ''' </summary>
    Public Function getPaymentTypesByOrgIDNoNone(ByVal intOrganizationID As Integer) As DataTable
        Dim dtPaymentTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getPaymentTypesByOrgIDNoNone"
        arisParam(1) = New SqlClient.SqlParameter("@int_OrganizationID", SqlDbType.Int)
        arisParam(1).Value = intOrganizationID
        dtPaymentTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtPaymentTypes
    End Function

    ''' <summary>
    ''' Only the operation name is given a value, so no ticket, permit or organisation key
    ''' accompanies this call.
    ''' </summary>
    Public Function getAllPaymentTypes() As DataTable
        Dim dtPaymentTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getAllPaymentTypes"
        dtPaymentTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtPaymentTypes
    End Function

    Public Function getRefundDetailsByObjectID(ByVal intObjectID As Integer) As DataTable
        Dim dtRefundDetails As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getRefundDetailsByObjectID"
        arisParam(1) = New SqlClient.SqlParameter("@intObjectID", SqlDbType.Int)
        arisParam(1).Value = intObjectID
        dtRefundDetails = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_GetRefundDetails]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtRefundDetails
    End Function
    ''' <summary>
    ''' This method follows the same pattern, with the organisation key sent as BigInt.
    ''' </summary>
    Public Function getCardTypesByOrgID(ByVal intOrgID As Integer) As DataTable
        Dim dtCardTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getCardTypesByOrgID"
        arisParam(1) = New SqlClient.SqlParameter("@int_OrganizationID", SqlDbType.BigInt)
        arisParam(1).Value = intOrgID
        dtCardTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtCardTypes
    End Function
    ''' <summary>
    ''' This call differs from getPaymentTypesByTicketID only in its operation text.
    ''' </summary>
    Public Function getPaymentTypesByTicketIDNoNone(ByVal intTicketID As Integer) As DataTable
        Dim dtPaymentTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getPaymentTypesByTicketIDNoNone"
        arisParam(1) = New SqlClient.SqlParameter("@int_TicketID", SqlDbType.BigInt)
        arisParam(1).Value = intTicketID
        dtPaymentTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtPaymentTypes
    End Function
    ''' <summary>
    ''' This call differs from getPaymentTypesByPermitID only in its operation text.
    ''' </summary>
    Public Function getPaymentTypesByPermitIDNoNone(ByVal intPermitID As Integer) As DataTable
        Dim dtPaymentTypes As DataTable
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getPaymentTypesByPermitIDNoNone"
        arisParam(1) = New SqlClient.SqlParameter("@int_PermitID", SqlDbType.Int)
        arisParam(1).Value = intPermitID
        dtPaymentTypes = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam).Tables(0)
        arisParam = Nothing
        Return dtPaymentTypes
    End Function
    ''' <summary>
    ''' ExecuteScalar keeps only the first column of the first returned row, which CStr then
    ''' converts. A DBNull in that cell cannot be converted by CStr and throws.
    ''' </summary>
    Public Function getCartTypeSymbolByID(ByVal intCardTypeID As Integer) As String
        Dim strCardTypeSymbol As String
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        arisParam(0).Value = "getCartTypeSymbolByID"
        arisParam(1) = New SqlClient.SqlParameter("@int_CardTypeID", SqlDbType.Int)
        arisParam(1).Value = intCardTypeID
        strCardTypeSymbol = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Payment]", arisParam))
        Return strCardTypeSymbol
    End Function

    ''' <summary>
    ''' Seventeen parameters are built from _AddPaymentReceiptRequestInfo and
    ''' [dbo].[GTKT_SP_AddReceipt] is run. Success sets ErrorCode "000" with an empty message, and a
    ''' SqlException sets its number and message instead. Only SqlException is caught, so any other
    ''' failure, such as a malformed Base64 attachment, propagates and leaves the response object
    ''' unchanged.
    ''' </summary>
    Public Sub AddReceiptDocument()

        Dim arisParam(17) As SqlClient.SqlParameter
        Dim strAttachment As String = String.Empty

        Try
            arisParam(0) = New SqlClient.SqlParameter("@intObjectID", SqlDbType.BigInt)
            arisParam(0).Value = _AddPaymentReceiptRequestInfo.intObjectID

            arisParam(1) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.BigInt)
            arisParam(1).Value = _AddPaymentReceiptRequestInfo.intAttendantID

            arisParam(2) = New SqlClient.SqlParameter("@binAttachment", SqlDbType.Image)
            ' An empty attachment string becomes SQL NULL. Any other value must be valid Base64
            ' and is decoded into raw bytes for the Image parameter; for example, "QUJD" becomes
            ' the three bytes 65, 66 and 67.
            If _AddPaymentReceiptRequestInfo.binAttachment.Equals(String.Empty) Then
                arisParam(2).Value = Convert.DBNull
            Else
                arisParam(2).Value = Convert.FromBase64String(_AddPaymentReceiptRequestInfo.binAttachment)
            End If
            arisParam(3) = New SqlClient.SqlParameter("@nvOriginalFileName", SqlDbType.NVarChar, 100)
            arisParam(3).Value = _AddPaymentReceiptRequestInfo.nvOriginalFileName

            arisParam(4) = New SqlClient.SqlParameter("@intSourceType", SqlDbType.BigInt)
            arisParam(4).Value = _AddPaymentReceiptRequestInfo.intSourceType

            ' The paid amount goes as Money, a numeric value, unlike the text amount used by the
            ' receipt methods.
            arisParam(5) = New SqlClient.SqlParameter("@monPaidAmount", SqlDbType.Money)
            arisParam(5).Value = _AddPaymentReceiptRequestInfo.monPaidAmount

            arisParam(6) = New SqlClient.SqlParameter("@bIsSaveStage", SqlDbType.Bit)
            arisParam(6).Value = _AddPaymentReceiptRequestInfo.boolIsSaveStage

            arisParam(7) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
            arisParam(7).Value = _AddPaymentReceiptRequestInfo.intOperationID

            arisParam(8) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 500)
            arisParam(8).Value = _AddPaymentReceiptRequestInfo.pstrDescCol

            arisParam(9) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
            arisParam(9).Value = _AddPaymentReceiptRequestInfo.pintEventDescID

            arisParam(10) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
            arisParam(10).Value = _AddPaymentReceiptRequestInfo.pintEventTypeID

            arisParam(11) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar, 500)
            arisParam(11).Value = _AddPaymentReceiptRequestInfo.pstrStatus

            arisParam(12) = New SqlClient.SqlParameter("@intNextStageID", SqlDbType.Int)
            arisParam(12).Value = _AddPaymentReceiptRequestInfo.intNextStageID

            arisParam(13) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NVarChar)
            arisParam(13).Value = _AddPaymentReceiptRequestInfo.strNotes

            arisParam(14) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
            arisParam(14).Value = _AddPaymentReceiptRequestInfo.nvLocaleId

            arisParam(15) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.NVarChar)
            arisParam(15).Value = _AddPaymentReceiptRequestInfo.intOrganizationId

            arisParam(16) = New SqlClient.SqlParameter("@intNextClampRemovalStage", SqlDbType.Int)
            arisParam(16).Value = _AddPaymentReceiptRequestInfo.pintNextClampRemovalStage

            SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddReceipt]", arisParam)
            ' These values are set only once ExecuteNonQuery has returned without throwing.
            Me.AddPaymentReceiptResponseInfo.ErrorCode = "000"
            Me.AddPaymentReceiptResponseInfo.ErrorMessage = ""
        Catch SqlExp As SqlException
            ' The SqlException number is turned into text, so a Number of 50000 becomes the code
            ' "50000".
            Me.AddPaymentReceiptResponseInfo.ErrorCode = CStr(SqlExp.Number)
            Me.AddPaymentReceiptResponseInfo.ErrorMessage = SqlExp.Message
        Finally
            arisParam = Nothing
        End Try

    End Sub

    Public Function GetParkingEvents(ByVal startEvent As UInt64, ByVal nmrOfEventsToRd As Integer) As ParkingEvent()
        Dim parkingEvents() As ParkingEvent = Nothing

        ' obtain the parking events for permit or ticket
        Dim arisParam(1) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@paymentID", SqlDbType.BigInt)
        arisParam(0).Value = startEvent
        arisParam(1) = New SqlClient.SqlParameter("@noRecords", SqlDbType.Int)
        arisParam(1).Value = nmrOfEventsToRd
        Dim sdrParkingEvents As SqlDataReader
        ' The reader opens before the Try, and the Finally below closes it whether reading
        ' finishes or a row conversion throws. Any such exception still reaches the caller.
        sdrParkingEvents = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_GetPaymentEvents]", arisParam)
        Dim paymentEentArrList As New ArrayList
        Try
        Do While sdrParkingEvents.Read()

            Dim currentEvent As ParkingEvent = New ParkingEvent()
            ' int_PaymentID and PaymentTypeID are read without a DBNull check, so every row must
            ' carry both. PaymentTypeID is cast to PaymentTypes by its integer value, and an
            ' integer with no named member still converts.
            currentEvent.eventId = CULng(sdrParkingEvents("int_PaymentID"))
            currentEvent.paymentType = CType(CInt(sdrParkingEvents("PaymentTypeID")), PaymentTypes)

            ' Each nullable column is copied only when present. A DBNull leaves that member at
            ' whatever value a new ParkingEvent gives it.
            If Not sdrParkingEvents("dt_PaymentDate") Is DBNull.Value Then
                currentEvent.paymentDateAndTime = CDate(sdrParkingEvents("dt_PaymentDate"))
            End If

            If Not sdrParkingEvents("dt_InsertDateAndTime") Is DBNull.Value Then
                currentEvent.entryDateAndTime = CDate(sdrParkingEvents("dt_InsertDateAndTime"))
            End If

            If Not sdrParkingEvents("mon_PaymentTotal") Is DBNull.Value Then
                currentEvent.paymentAmount = CDec(sdrParkingEvents("mon_PaymentTotal"))
            End If

            If Not sdrParkingEvents("CardNumber") Is DBNull.Value Then
                currentEvent.creditCardNumber = CStr(sdrParkingEvents("CardNumber"))
            End If
            If Not sdrParkingEvents("int_SourceType") Is DBNull.Value Then
                currentEvent.sourceType = CInt(sdrParkingEvents("int_SourceType"))
            End If

            If Not sdrParkingEvents("CardTypeID") Is DBNull.Value Then
                ' The card type maps onto CreditCardTypes by integer value, in the same way as the
                ' payment type.
                currentEvent.creditCardType = CType(CInt(sdrParkingEvents("CardTypeID")), CreditCardTypes)
            End If

            If Not sdrParkingEvents("Location") Is DBNull.Value Then
                currentEvent.location = CStr(sdrParkingEvents("Location"))
            End If

            paymentEentArrList.Add(currentEvent)
        Loop
        Finally
            sdrParkingEvents.Close()
        End Try

        ' Passing GetType(ParkingEvent) to ToArray builds a typed array that CType can cast to
        ' ParkingEvent(). Without that argument the result would be Object().
        GetParkingEvents = CType(paymentEentArrList.ToArray(GetType(ParkingEvent)), ParkingEvent())
    End Function
    ''' <summary>
    ''' The response object is created here and overwritten by each UndoPayement call. The request
    ''' starts as Nothing and must be assigned before use.
    ''' </summary>
    Public _UndoPaymentResponseInfo As New UndoPaymentResponseInfo
    Public _UndoPaymentRequestInfo As UndoPaymentRequestInfo
    ''' <summary>
    ''' Fifteen values from _UndoPaymentRequestInfo go to [dbo].[GTKT_SP_UndoPayment], and the
    ''' method returns True only when the procedure completes. On success the procedure's scalar
    ''' result becomes ErrorMessage and ErrorCode is "000". Any exception returns False, the Boolean
    ''' default, with ErrorCode set to the SQL error number or to "111" for other failures.
    ''' Parameters are built before the Try, so an unassigned request throws straight to the caller.
    ''' </summary>
    Public Function UndoPayement() As Boolean
        Dim arisParam(15) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@intTicketId", SqlDbType.Int)
        arisParam(0).Value = _UndoPaymentRequestInfo.intTicketID

        arisParam(1) = New SqlClient.SqlParameter("@intPaymentID", SqlDbType.Int)
        arisParam(1).Value = _UndoPaymentRequestInfo.intPaymentID

        arisParam(2) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        arisParam(2).Value = _UndoPaymentRequestInfo.intAttendantID

        arisParam(3) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        ' Nothing and empty notes are both sent as SQL NULL rather than as an empty NText value.
        If String.IsNullOrEmpty(_UndoPaymentRequestInfo.strNotes) Then
            arisParam(3).Value = DBNull.Value
        Else
            arisParam(3).Value = _UndoPaymentRequestInfo.strNotes
        End If


        arisParam(4) = New SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        arisParam(4).Value = _UndoPaymentRequestInfo.intStageID

        arisParam(5) = New SqlClient.SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 means none and is sent as NULL. IIf evaluates both branches, which does
        ' no harm here because neither has side effects.
        arisParam(5).Value = IIf(_UndoPaymentRequestInfo.intReasonID = 0, DBNull.Value, _UndoPaymentRequestInfo.intReasonID)

        arisParam(6) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        arisParam(6).Value = _UndoPaymentRequestInfo.strStatus

        arisParam(7) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        arisParam(7).Value = _UndoPaymentRequestInfo.strDescCol

        arisParam(8) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
        arisParam(8).Value = _UndoPaymentRequestInfo.intEventDescID

        arisParam(9) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arisParam(9).Value = _UndoPaymentRequestInfo.intEventTypeID

        arisParam(10) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
        arisParam(10).Value = _UndoPaymentRequestInfo.intOperationID

        arisParam(11) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arisParam(11).Value = _UndoPaymentRequestInfo.nvLocaleID

        ' Balances are sent as NVarChar(10), so at most ten characters of their text reach the
        ' procedure.
        arisParam(12) = New SqlClient.SqlParameter("@balanceOutstanding", SqlDbType.NVarChar, 10)
        arisParam(12).Value = _UndoPaymentRequestInfo.balanceOutstanding

        arisParam(13) = New SqlClient.SqlParameter("@PaymentBalance", SqlDbType.NVarChar, 10)
        arisParam(13).Value = _UndoPaymentRequestInfo.PaymentBalance

        ' The size argument does not limit an Int parameter, because fixed-length types ignore
        ' Size.
        arisParam(14) = New SqlClient.SqlParameter("@intExitFromReapp", SqlDbType.Int, 10)
        arisParam(14).Value = _UndoPaymentRequestInfo.intExitFromReapp

        Try
            ' The first column of the procedure's first row, converted with CStr, is kept as the
            ' success message.
            Dim message As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_UndoPayment]", arisParam))
            _UndoPaymentResponseInfo.ErrorCode = "000"
            _UndoPaymentResponseInfo.ErrorMessage = message
            UndoPayement = True
        Catch sqlEx As SqlException
            Dim sException As String = sqlEx.Message
            _UndoPaymentResponseInfo.ErrorCode = CStr(sqlEx.Number)
            _UndoPaymentResponseInfo.ErrorMessage = sqlEx.Message
        Catch ex As Exception
            _UndoPaymentResponseInfo.ErrorCode = "111"
            _UndoPaymentResponseInfo.ErrorMessage = ex.Message
        Finally
            arisParam = Nothing
        End Try
    End Function
    ''' <summary>
    ''' These fields work like the UndoPayement pair: the response is pre-created and the request
    ''' must be assigned before UndoPaymentForPermit runs.
    ''' </summary>
    Public _UndoPaymentForPermitResponseInfo As New UndoPaymentForPermitResponseInfo
    Public _UndoPaymentForPermitRequestInfo As UndoPaymentForPermitRequestInfo
    Public Function UndoPaymentForPermit() As Boolean
        Dim arisParam(16) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@intPermitId", SqlDbType.Int)
        arisParam(0).Value = _UndoPaymentForPermitRequestInfo.intPermitID

        arisParam(1) = New SqlClient.SqlParameter("@intPaymentID", SqlDbType.Int)
        arisParam(1).Value = _UndoPaymentForPermitRequestInfo.intPaymentID

        arisParam(2) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        arisParam(2).Value = _UndoPaymentForPermitRequestInfo.intAttendantID

        arisParam(3) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        If String.IsNullOrEmpty(_UndoPaymentForPermitRequestInfo.strNotes) Then
            arisParam(3).Value = DBNull.Value
        Else
            arisParam(3).Value = _UndoPaymentForPermitRequestInfo.strNotes
        End If


        arisParam(4) = New SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        arisParam(4).Value = _UndoPaymentForPermitRequestInfo.intStageID

        arisParam(5) = New SqlClient.SqlParameter("@intReasonId", SqlDbType.Int)
        ' As with tickets, a reason ID of 0 is sent as NULL.
        arisParam(5).Value = IIf(_UndoPaymentForPermitRequestInfo.intReasonID = 0, DBNull.Value, _UndoPaymentForPermitRequestInfo.intReasonID)

        arisParam(6) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        arisParam(6).Value = _UndoPaymentForPermitRequestInfo.strStatus

        arisParam(7) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        arisParam(7).Value = _UndoPaymentForPermitRequestInfo.strDescCol

        arisParam(8) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
        arisParam(8).Value = _UndoPaymentForPermitRequestInfo.intEventDescID

        arisParam(9) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arisParam(9).Value = _UndoPaymentForPermitRequestInfo.intEventTypeID

        arisParam(10) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
        arisParam(10).Value = _UndoPaymentForPermitRequestInfo.intOperationID

        arisParam(11) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arisParam(11).Value = _UndoPaymentForPermitRequestInfo.nvLocaleID

        arisParam(12) = New SqlClient.SqlParameter("@balanceOutstanding", SqlDbType.NVarChar, 10)
        arisParam(12).Value = _UndoPaymentForPermitRequestInfo.balanceOutstanding

        arisParam(13) = New SqlClient.SqlParameter("@PaymentBalance", SqlDbType.NVarChar, 10)
        arisParam(13).Value = _UndoPaymentForPermitRequestInfo.PaymentBalance

        arisParam(14) = New SqlClient.SqlParameter("@intExitFromReapp", SqlDbType.Int, 10)
        arisParam(14).Value = _UndoPaymentForPermitRequestInfo.intExitFromReapp

        ' Of the three undo methods, only this permit variant passes a save-stage flag.
        arisParam(15) = New SqlParameter("@bitSaveStage", SqlDbType.Bit)
        arisParam(15).Value = _UndoPaymentForPermitRequestInfo.bitSaveStage
        Try
            Dim message As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_UndoPaymentForPermit]", arisParam))
            _UndoPaymentForPermitResponseInfo.ErrorCode = "000"
            _UndoPaymentForPermitResponseInfo.ErrorMessage = message
            UndoPaymentForPermit = True
        Catch sqlEx As SqlException
            Dim sException As String = sqlEx.Message
            _UndoPaymentForPermitResponseInfo.ErrorCode = CStr(sqlEx.Number)
            _UndoPaymentForPermitResponseInfo.ErrorMessage = sqlEx.Message
        Catch ex As Exception
            _UndoPaymentForPermitResponseInfo.ErrorCode = "111"
            _UndoPaymentForPermitResponseInfo.ErrorMessage = ex.Message
        Finally
            arisParam = Nothing
        End Try
    End Function

    ''' <summary>
    ''' These fields work like the other undo pairs: the response is pre-created and the request
    ''' must be assigned before UndoPrePaidCard runs.
    ''' </summary>
    Public _UndoPrePaidCardResponseInfo As New UndoPrePaidCardResponseInfo
    Public _UndoPrePaidCardRequestInfo As UndoPrePaidCardRequestInfo
    ''' <summary>
    ''' Eleven values keyed by inteCardID go to [dbo].[GTKT_SP_UndoPrePaidCard], with no payment ID,
    ''' balances or exit flag. The outcome is reported in _UndoPrePaidCardResponseInfo in the same
    ''' way as UndoPayement.
    ''' </summary>
    Public Function UndoPrePaidCard() As Boolean
        Dim arisParam(11) As SqlClient.SqlParameter
        arisParam(0) = New SqlClient.SqlParameter("@inteCardID", SqlDbType.Int)
        arisParam(0).Value = _UndoPrePaidCardRequestInfo.inteCardID

        arisParam(1) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        arisParam(1).Value = _UndoPrePaidCardRequestInfo.intAttendantID

        arisParam(2) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        If String.IsNullOrEmpty(_UndoPrePaidCardRequestInfo.strNotes) Then
            arisParam(2).Value = DBNull.Value
        Else
            arisParam(2).Value = _UndoPrePaidCardRequestInfo.strNotes
        End If

        ' The request's intStageID is sent here as @intNextStageId, whereas the other two undo
        ' methods send it as @intStageId.
        arisParam(3) = New SqlClient.SqlParameter("@intNextStageId", SqlDbType.Int)
        arisParam(3).Value = _UndoPrePaidCardRequestInfo.intStageID

        arisParam(4) = New SqlClient.SqlParameter("@intReasonId", SqlDbType.Int)
        arisParam(4).Value = IIf(_UndoPrePaidCardRequestInfo.intReasonID = 0, DBNull.Value, _UndoPrePaidCardRequestInfo.intReasonID)

        arisParam(5) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        arisParam(5).Value = _UndoPrePaidCardRequestInfo.strStatus

        arisParam(6) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        arisParam(6).Value = _UndoPrePaidCardRequestInfo.strDescCol

        arisParam(7) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
        arisParam(7).Value = _UndoPrePaidCardRequestInfo.intEventDescID

        arisParam(8) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arisParam(8).Value = _UndoPrePaidCardRequestInfo.intEventTypeID

        arisParam(9) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
        arisParam(9).Value = _UndoPrePaidCardRequestInfo.intOperationID

        arisParam(10) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arisParam(10).Value = _UndoPrePaidCardRequestInfo.nvLocaleID

        Try
            ' On success the scalar result becomes the message, as in the other undo methods.
            Dim message As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_UndoPrePaidCard]", arisParam))
            _UndoPrePaidCardResponseInfo.ErrorCode = "000"
            _UndoPrePaidCardResponseInfo.ErrorMessage = message
            UndoPrePaidCard = True
        Catch sqlEx As SqlException
            Dim sException As String = sqlEx.Message
            _UndoPrePaidCardResponseInfo.ErrorCode = CStr(sqlEx.Number)
            _UndoPrePaidCardResponseInfo.ErrorMessage = sqlEx.Message
        Catch ex As Exception
            _UndoPrePaidCardResponseInfo.ErrorCode = "111"
            _UndoPrePaidCardResponseInfo.ErrorMessage = ex.Message
        Finally
            arisParam = Nothing
        End Try
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) below.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' This only records that disposal happened. No connection or reader stays open between
        ' calls, since GetParkingEvents closes its reader before returning.
        Me.disposedValue = True
    End Sub


#End Region

End Class
End Namespace
