Option Strict Off
Option Explicit On

Partial Public Class getCode
End Class
