Imports System.Globalization
Imports System.Threading

' Cutting a string to a display width, under the site's culture zh-CN.
Public Class CutStringTests
    Private ReadOnly ops As New OtherOperation

    Public Sub New()
        ' xUnit builds a new instance for each test, so every test here starts with zh-CN set on
        ' the current thread.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
    End Sub

    <Fact>
    Public Sub ChineseCharacterCountsTwo()
        ' Each Chinese character counts 2 and each Latin letter 1, so "ab中" gives 1+1+2 = 4; a
        ' string of spaces gives 0.
        Assert.Equal(4, ops.strlen("ab中"))
        Assert.Equal(0, ops.strlen("  "))
    End Sub

    <Fact>
    Public Sub WiderStringIsCutWithEllipsis()
        ' Width 4 holds 二手 (2+2), so the rest becomes "..."; with width "3", 二 fits but 手 would
        ' make 4.
        Assert.Equal("二手...", ops.CutString1("二手交易市场", 4))
        Assert.Equal("二...", ops.gotTopic("二手交易", "3"))
    End Sub

    <Fact>
    Public Sub StringWithinWidthComesBackAsItWas()
        Assert.Equal("二手ab", ops.CutString1("二手ab", 6))
    End Sub
End Class
