Imports torriZa.DAL
Namespace BO
''' <summary>
''' Wraps one stored-procedure lookup. Set intOrganisationID before calling
''' getHearingTypesByOrganisationId, because that property is the only input it reads.
''' </summary>
Public Class BO_HearingTypes
    Implements IDisposable


    Private _intOrganisationID As Integer


    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal value As Integer)
            _intOrganisationID = value
        End Set
    End Property

    Public Function getHearingTypesByOrganisationId() As DataTable

        Dim dt As DataTable = Nothing
        ' The array has two slots, indexes 0 and 1, one for each parameter below.
        Dim myParams(1) As SqlClient.SqlParameter
        myParams(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        myParams(0).Value = "getHearingTypesByOrganisationId"

        myParams(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        myParams(1).Value = _intOrganisationID

        dt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_HearingTypes]", myParams).Tables(0)
        Erase myParams
        Return dt
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The class holds only an integer and this flag, so disposing just marks the object as
        ' disposed.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
End Namespace
