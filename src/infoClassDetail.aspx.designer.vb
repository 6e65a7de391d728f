Option Strict Off
Option Explicit On

Partial Public Class infoClassDetail
End Class
