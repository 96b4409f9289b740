' Stand-in shared by the card-payment (billing) stand-ins of stubs/: they reach no network and decline,
' unless a test's own call has just asked for one approval by writing the file named here.
Imports System.IO

Friend Module GatewayStandIn
    Friend ReadOnly ApproveFile As String = Path.Combine(Path.GetTempPath(), "torriZa-gateway-approve")

    ''' <summary>True once for each approval a test asked for; the request is consumed.</summary>
    Friend Function ApprovedByTest() As Boolean
        If Not File.Exists(ApproveFile) Then Return False
        File.Delete(ApproveFile)
        Return True
    End Function
End Module
