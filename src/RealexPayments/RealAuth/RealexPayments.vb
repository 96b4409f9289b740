Imports torriZa
Imports System.Web
Imports System.Security.Cryptography

Namespace Global.RealexPayments.RealAuth



    ''' <summary>Represents a thrown exception containing Real Auth validation error(s).</summary>
    Public Class DataValidationException
        Inherits ApplicationException
        ''' <summary>
        ''' Both constructors only forward to ApplicationException, so Message and InnerException
        ''' behave exactly as in the base class, and the type adds no state.
        ''' </summary>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>
    ''' Has the same shape as DataValidationException and differs only by its type, so callers
    ''' distinguish the two with separate Catch clauses.
    ''' </summary>
    Public Class ReadOnlyException
        Inherits ApplicationException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

End Namespace
