' Passes a ticket's identifiers plus vehicle owner name, address, make and model values to one
' stored procedure, and reports the outcome through a response object with a code and a message.
' Callers set NVDFEventRequestInfo, call NVDFEvent, and then read NVDFEventResponseInfo. The
' request must be set first because NVDFEvent reads every parameter from it. SQL errors are mapped
' into the response, but any other exception goes to the caller. Dispose only marks the object as
' disposed.
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Public Class BO_EPReader
    Implements IDisposable

    Dim _NVDFEventRequestInfo As NVDFEventRequestInfo
    ''' <summary>
    ''' This field is created with the object, so NVDFEvent can write its fields without a Nothing
    ''' check. The request field has no such default.
    ''' </summary>
    Dim _NVDFEventResponseInfo As New NVDFEventResponseInfo

    Public Property NVDFEventResponseInfo() As NVDFEventResponseInfo
        Get
            Return _NVDFEventResponseInfo
        End Get
        Set(ByVal Value As NVDFEventResponseInfo)
            _NVDFEventResponseInfo = Value
        End Set
    End Property

    Public Property NVDFEventRequestInfo() As NVDFEventRequestInfo
        Get
            Return _NVDFEventRequestInfo
        End Get

        Set(ByVal Value As NVDFEventRequestInfo)
            _NVDFEventRequestInfo = Value
        End Set
    End Property

    Public Sub NVDFEvent()
        ' An upper bound of 13 gives fourteen slots, one per stored-procedure parameter, and every
        ' slot is filled below.
        Dim objParams(13) As SqlParameter
        objParams(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        objParams(0).Value = _NVDFEventRequestInfo.intTicketID
        objParams(1) = New SqlParameter("@intStageId", SqlDbType.Int)
        objParams(1).Value = _NVDFEventRequestInfo.intStageID
        objParams(2) = New SqlParameter("@intOrganizationId", SqlDbType.Int)
        objParams(2).Value = _NVDFEventRequestInfo.intOrganisationID
        objParams(3) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        objParams(3).Value = _NVDFEventRequestInfo.intAttendantId
        ' Text parameters are declared NVarChar with size 100, so a longer value is cut to that
        ' size when sent.
        objParams(4) = New SqlParameter("@nv_VehicleOwnerName", SqlDbType.NVarChar, 100)
        objParams(4).Value = _NVDFEventRequestInfo.nv_VehicleOwnerName
        objParams(5) = New SqlParameter("@nv_VehicleOwnerAddr1", SqlDbType.NVarChar, 100)
        objParams(5).Value = _NVDFEventRequestInfo.nv_VehicleOwnerAddr1
        objParams(6) = New SqlParameter("@nv_VehicleOwnerAddr2", SqlDbType.NVarChar, 100)
        objParams(6).Value = _NVDFEventRequestInfo.nv_VehicleOwnerAddr2
        objParams(7) = New SqlParameter("@nv_VehicleOwnerAddr3", SqlDbType.NVarChar, 100)
        objParams(7).Value = _NVDFEventRequestInfo.nv_VehicleOwnerAddr3
        objParams(8) = New SqlParameter("@nv_VehicleOwnerAddr4", SqlDbType.NVarChar, 100)
        objParams(8).Value = _NVDFEventRequestInfo.nv_VehicleOwnerAddr4
        objParams(9) = New SqlParameter("@nv_VehicleOwnerAddr5", SqlDbType.NVarChar, 100)
        objParams(9).Value = _NVDFEventRequestInfo.nv_VehicleOwnerAddr5
        objParams(10) = New SqlParameter("@nv_VehicleOwnerCountry", SqlDbType.NVarChar, 100)
        objParams(10).Value = _NVDFEventRequestInfo.nv_VehicleOwnerCountry
        objParams(11) = New SqlParameter("@nv_VehicleOwnerPostCode", SqlDbType.NVarChar, 100)
        objParams(11).Value = _NVDFEventRequestInfo.nv_VehicleOwnerPostCode
        objParams(12) = New SqlParameter("@nv_LAMake", SqlDbType.NVarChar, 100)
        objParams(12).Value = _NVDFEventRequestInfo.nv_LAMake
        objParams(13) = New SqlParameter("@nv_LAModel", SqlDbType.NVarChar, 100)
        objParams(13).Value = _NVDFEventRequestInfo.nv_LAModel

        Try
            Dim strMessage As String
            ' The scalar result, meaning the first column of the first row, is converted to String
            ' on assignment and becomes the message.
            strMessage = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_NVDFEvent]", objParams)
            ' "000" marks success, and the procedure's returned text is passed back unchanged as
            ' the message.
            NVDFEventResponseInfo.ErrorCode = "000"
            NVDFEventResponseInfo.ErrorMessage = strMessage

        Catch sqlExp As SqlException
            ' Only a SqlException whose whole message is exactly "003" gets the fixed ticket
            ' message. Any other error keeps its own text, and its Number becomes the code; for
            ' example, Number 2627 gives ErrorCode "2627".
            Select Case sqlExp.Message
                Case "003"
                    NVDFEventResponseInfo.ErrorCode = "003"
                    NVDFEventResponseInfo.ErrorMessage = "Can not find given Ticket ID."
                Case Else
                    NVDFEventResponseInfo.ErrorCode = sqlExp.Number
                    NVDFEventResponseInfo.ErrorMessage = sqlExp.Message
            End Select
        Finally
            ' This runs whether or not an exception escapes, and it clears only the local array
            ' reference.
            objParams = Nothing
        End Try
    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag is set whatever the value of disposing; no other member is released.
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this instance once Dispose has run.
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
