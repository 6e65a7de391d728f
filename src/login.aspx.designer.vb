Option Strict Off
Option Explicit On

Partial Public Class login
End Class
