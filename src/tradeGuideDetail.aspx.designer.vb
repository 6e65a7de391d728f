Option Strict On
Option Explicit On

Partial Public Class tradeGuideDetail
End Class
