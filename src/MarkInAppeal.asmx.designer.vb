Option Strict On
Option Explicit On


Partial Public Class MarkInAppeal

End Class
