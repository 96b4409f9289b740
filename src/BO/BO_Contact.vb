' Sends a contact add-or-update request to the stored procedure [dbo].[GTKT_SP_AddUpdateContact]
' and records the outcome as an error code and a message. A caller assigns
' AddUpdateContactRequestInfo, calls AddUpdateContact, then reads AddUpdateContactResponseInfo.
' That response object is created with the instance and is overwritten by each call. Empty string
' fields go to the database as NULL. An exception raised while the procedure runs becomes code
' "111" with the exception text, and a completed call gives "000" with the procedure's scalar
' result as the message.
Imports Microsoft.VisualBasic
Imports System.DBNull
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Data.SqlDbType

Namespace BO

Public Class BO_Contact
    Implements IDisposable

    ''' <summary>
    ''' Starts as Nothing. AddUpdateContact reads it while building parameters outside its Try
    ''' block, so calling it before a request is assigned raises a NullReferenceException to the
    ''' caller instead of giving a "111" response.
    ''' </summary>
    Private _AddUpdateContactRequestInfo As AddUPdateContactRequestInfo
    ''' <summary>
    ''' Written in place by AddUpdateContact, so a second call overwrites the code and message of
    ''' the first; assigning a new object through the setter sends later results there.
    ''' </summary>
    Private _AddUpdateContactResponseInfo As New AddUPdateContactResponseInfo
    
    Public Property AddUpdateContactResponseInfo() As AddUPdateContactResponseInfo
        Get
            Return _AddUpdateContactResponseInfo
        End Get
        Set(ByVal value As AddUPdateContactResponseInfo)
            _AddUpdateContactResponseInfo = value
        End Set
    End Property

    Public Property AddUpdateContactRequestInfo() As AddUPdateContactRequestInfo
        Get
            Return _AddUpdateContactRequestInfo
        End Get
        Set(ByVal value As AddUPdateContactRequestInfo)
            _AddUpdateContactRequestInfo = value
        End Set
    End Property

    Public Sub AddUpdateContact()
        ' Visual Basic declares the upper bound, so this array holds 16 parameters, indices 0 to
        ' 15, each filled below.
        Dim arrParams(15) As SqlParameter

        arrParams(0) = New SqlParameter("@strOperation", SqlDbType.NVarChar, 100)
        arrParams(0).Value = _AddUpdateContactRequestInfo.strOperation

        arrParams(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        arrParams(1).Value = _AddUpdateContactRequestInfo.intOrganisationID

        arrParams(2) = New SqlParameter("@intContactID", SqlDbType.Int)
        arrParams(2).Value = _AddUpdateContactRequestInfo.intContactID

        arrParams(3) = New SqlParameter("@int_ContactCategoryID", SqlDbType.Int)
        arrParams(3).Value = _AddUpdateContactRequestInfo.int_ContactCategoryID

        arrParams(4) = New SqlParameter("@nv_ContactName", SqlDbType.NVarChar, 100)
        ' Only an exact empty string becomes DBNull.Value: "" sends NULL and "Main Office" is sent
        ' as is. Nothing is passed through unchanged, because String.Equals(Nothing, String.Empty)
        ' is False.
        arrParams(4).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nv_ContactName, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nv_ContactName)

        arrParams(5) = New SqlParameter("@nv_ContactAddress1", SqlDbType.NVarChar, 100)
        arrParams(5).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nv_ContactAddress1, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nv_ContactAddress1)

        arrParams(6) = New SqlParameter("@nv_ContactAddress2", SqlDbType.NVarChar, 100)
        arrParams(6).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nv_ContactAddress2, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nv_ContactAddress2)

        arrParams(7) = New SqlParameter("@nv_ContactAddress3", SqlDbType.NVarChar, 100)
        arrParams(7).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nv_ContactAddress3, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nv_ContactAddress3)

        arrParams(8) = New SqlParameter("@nv_ContactAddress4", SqlDbType.NVarChar, 100)
        arrParams(8).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nv_ContactAddress4, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nv_ContactAddress4)

        arrParams(9) = New SqlParameter("@nv_ContactAddress5", SqlDbType.NVarChar, 100)
        arrParams(9).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nv_ContactAddress5, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nv_ContactAddress5)

        arrParams(10) = New SqlParameter("@nv_ContactPostCode", SqlDbType.NVarChar, 100)
        arrParams(10).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nv_ContactPostCode, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nv_ContactPostCode)

        arrParams(11) = New SqlParameter("@nv_ContactCountry", SqlDbType.NVarChar, 100)
        arrParams(11).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nv_ContactCountry, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nv_ContactCountry)

        arrParams(12) = New SqlParameter("@nv_ContactTelephoneNumber", SqlDbType.NVarChar, 100)
        arrParams(12).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nv_ContactTelephoneNumber, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nv_ContactTelephoneNumber)

        arrParams(13) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        ' Object.Equals against String.Empty picks DBNull.Value only when the value is itself an
        ' empty String; any other value, such as 42, is sent as is.
        arrParams(13).Value = IIf(Object.Equals(_AddUpdateContactRequestInfo.intAttendantID, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.intAttendantID)

        arrParams(14) = New SqlParameter("@intStageID", SqlDbType.Int)
        arrParams(14).Value = IIf(Object.Equals(_AddUpdateContactRequestInfo.intStageID, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.intStageID)

        arrParams(15) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arrParams(15).Value = IIf(String.Equals(_AddUpdateContactRequestInfo.nvLocaleID, String.Empty), DBNull.Value, _AddUpdateContactRequestInfo.nvLocaleID)

        Dim message = String.Empty
        Try
            ' The procedure's scalar result becomes the response message, and "000" is set only
            ' after this call returns without an exception.
            message = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddUpdateContact]", arrParams)
            _AddUpdateContactResponseInfo.ErrorCode = "000"
            _AddUpdateContactResponseInfo.ErrorMessage = message
        Catch ex As SqlException
            ' Errors reported by SQL Server or the connection arrive as SqlException and get the
            ' same "111" code as other exceptions, so only the message tells them apart.
            _AddUpdateContactResponseInfo.ErrorCode = "111"
            _AddUpdateContactResponseInfo.ErrorMessage = ex.Message
        Catch ex As Exception
            ' "111" marks failures, including those that are not SqlExceptions, such as a failed
            ' conversion of the scalar result.
            _AddUpdateContactResponseInfo.ErrorCode = "111"
            _AddUpdateContactResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Runs on both success and failure, and only clears this local reference.
            arrParams = Nothing
        End Try
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' Set by Dispose(disposing); the class holds only the request and response objects, so
    ''' disposal releases nothing else.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
End Namespace
