Option Strict On
Option Explicit On


Partial Public Class WarrantRequestConfirmed

End Class
