' Stand-in for the third-party paging control Wuqi.Webdiyer.AspNetPager (not served by any registry here).
' It holds only what the site calls: RecordCount, PageSize, CurrentPageIndex (1-based), PageCount,
' CustomInfoText and the PageChanged event. It renders CustomInfoText and one postback link a page.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Wuqi.Webdiyer

    Public Class PageChangedEventArgs
        Inherits EventArgs
        Public ReadOnly NewPageIndex As Integer
        Public Sub New(ByVal newPageIndex As Integer)
            Me.NewPageIndex = newPageIndex
        End Sub
    End Class

    Public Class AspNetPager
        Inherits WebControl
        Implements IPostBackEventHandler

        Public Event PageChanged(ByVal src As Object, ByVal e As PageChangedEventArgs)

        Private Function GetState(ByVal key As String, ByVal fallback As Object) As Object
            If ViewState(key) Is Nothing Then Return fallback
            Return ViewState(key)
        End Function

        Public Property RecordCount() As Integer
            Get
                Return CInt(GetState("RecordCount", 0))
            End Get
            Set(ByVal value As Integer)
                ViewState("RecordCount") = value
            End Set
        End Property

        Public Property PageSize() As Integer
            Get
                Return CInt(GetState("PageSize", 10))
            End Get
            Set(ByVal value As Integer)
                ViewState("PageSize") = value
            End Set
        End Property

        Public Property CurrentPageIndex() As Integer
            Get
                Return CInt(GetState("CurrentPageIndex", 1))
            End Get
            Set(ByVal value As Integer)
                ViewState("CurrentPageIndex") = value
            End Set
        End Property

        Public Property CustomInfoText() As String
            Get
                Return CStr(GetState("CustomInfoText", ""))
            End Get
            Set(ByVal value As String)
                ViewState("CustomInfoText") = value
            End Set
        End Property

        Public ReadOnly Property PageCount() As Integer
            Get
                If PageSize <= 0 Then Return 0
                Return (RecordCount + PageSize - 1) \ PageSize
            End Get
        End Property

        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            CurrentPageIndex = CInt(eventArgument)
            RaiseEvent PageChanged(Me, New PageChangedEventArgs(CurrentPageIndex))
        End Sub

        ''' <summary>
        ''' Every page gets its own link here, with no first, previous, next or last links and no
        ''' limit on how many numbers show, unlike the real AspNetPager, which shows those links and
        ''' only NumericButtonCount page numbers at a time.
        ''' </summary>
        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            writer.Write(CustomInfoText)
            For i As Integer = 1 To PageCount
                writer.Write(" <a href=""" & Page.ClientScript.GetPostBackClientHyperlink(Me, i.ToString()) & """>" & i.ToString() & "</a>")
            Next
        End Sub
    End Class

End Namespace
