Imports torriZa
Imports Microsoft.VisualBasic
Imports System

Namespace Global.RealexPayments.RealAuth
    ''' <summary>
    ''' Exception type for failed transactions. Deriving from ApplicationException lets callers
    ''' catch it separately from exceptions raised by the runtime.
    ''' </summary>
    Public Class TransactionFailedException
        Inherits ApplicationException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Keeps the original exception as InnerException, so its details and stack trace are
        ''' preserved.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class
End Namespace
