' Manages product small classes grouped under big classes. The first request fills the big-class
' drop-down and the small-class grid from stored procedures, and postbacks rely on view state.
' Adds and renames go through OtherOperation and deletes go through EduRes. Each of these ends by
' rebinding the grid through GetSmallClass. DataKeys, keyed on smallClassId, map each row index
' back to its database id.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Object

Public Class AddGoodsClass
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents smallClassTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents bigClassList As System.Web.UI.WebControls.DropDownList

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Protected WithEvents addSmallClassBtn As System.Web.UI.WebControls.Button
    Protected WithEvents productClassGrid As System.Web.UI.WebControls.DataGrid
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

#End Region

    Dim myDb As New EduRes

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If IsPostBack = False Then
            GetSmallClass()
            GetBigClass()
        End If
    End Sub

    ''' <summary>
    ''' Each item shows bigClassName and carries bigClassId as its value, which the add handler
    ''' later converts with CInt.
    ''' </summary>
    Sub GetBigClass()
        Dim ds As DataSet
        ds = myDb.DS("SH_selectInfoBigClasses")
        bigClassList.DataSource = ds
        bigClassList.DataTextField = "bigClassName"
        bigClassList.DataValueField = "bigClassId"
        bigClassList.DataBind()
    End Sub

    ''' <summary>
    ''' Rebinds the whole grid from the database. Every change handler calls it, so the grid shows
    ''' current rows and the current EditItemIndex.
    ''' </summary>
    Sub GetSmallClass()
        Dim ds As DataSet

        ds = myDb.DS("SH_selectBigAndSmallClass")
        productClassGrid.DataSource = ds

        ' The update and delete handlers read DataKeys by row index, and DataBind fills DataKeys
        ' from this column, so it must be set before binding.
        productClassGrid.DataKeyField = "smallClassId" '防止这一个字段在databind 时发生错误

        productClassGrid.DataBind()
    End Sub

    ''' <summary>
    ''' Adds the trimmed name under the selected big class and writes a result script ahead of the
    ''' page. It then rebinds so the new row shows.
    ''' </summary>
    Private Sub addSmallClassBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addSmallClassBtn.Click
        Dim addSmallClassOP As New OtherOperation
        If addSmallClassOP.AddSmallClass(CInt(bigClassList.SelectedValue), smallClassTxtBox.Text.Trim()) Then
            Response.Write("<script language = 'javascript'>confirm('添加成功 ');</script>")
        Else
            Response.Write("<script language = 'javascript'>alert('没有添加成功 ');</script>")
        End If

        GetSmallClass()
    End Sub

    Private Sub productClassGrid_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles productClassGrid.EditCommand

        productClassGrid.EditItemIndex = e.Item.ItemIndex
        GetSmallClass()
    End Sub

    Private Sub productClassGrid_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles productClassGrid.UpdateCommand

        Dim smallClassId As Integer
        Dim smallClass As TextBox
        Dim updateSmallClassOP As New OtherOperation

        ' The row index maps to the smallClassId that DataKeys stored when the grid was bound.
        smallClassId = CInt(productClassGrid.DataKeys(e.Item.ItemIndex))

        ' In edit mode the name is in the third cell, whose first control is a TextBox.
        smallClass = CType(e.Item.Cells(2).Controls(0), TextBox)

        If updateSmallClassOP.UpdateSmallClass(smallClassId, smallClass.Text.Trim()) Then

            Response.Write("<script language = 'javascript'>confirm('更新成功 ');</script>")
        Else
            Response.Write("<script language = 'javascript'>alert('没有成功 ');</script>")
        End If

        productClassGrid.EditItemIndex = -1
        GetSmallClass()
    End Sub

    Private Sub productClassGrid_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles productClassGrid.CancelCommand
        productClassGrid.EditItemIndex = -1
        GetSmallClass()
    End Sub

    Private Sub productClassGrid_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles productClassGrid.ItemDataBound

        If ((e.Item.ItemType = ListItemType.AlternatingItem) Or (e.Item.ItemType = ListItemType.EditItem)) Or (e.Item.ItemType = ListItemType.Item) Then
            Dim doButton As LinkButton

            ' The delete link is the second control of the fifth cell. Returning the confirm
            ' result stops the postback when the user cancels.
            doButton = CType(e.Item.Cells(4).Controls(1), LinkButton)
            doButton.Attributes.Add("onclick", "javascript:return confirm('确定删除" + ToJsStringContent(e.Item.Cells(2).Text) + "?');")
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#eaeaea'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If


    End Sub

    Private Shared Function ToJsStringContent(ByVal value As String) As String
        Dim text As String = System.Web.HttpUtility.HtmlDecode(value)
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer
        If text Is Nothing Then Return String.Empty
        For i = 0 To text.Length - 1
            Dim c As Char = text.Chars(i)
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u" & AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    Private Sub productClassGrid_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles productClassGrid.ItemCommand
        ' ItemCommand fires for every grid command, so the grid also rebinds after edit, update
        ' and cancel. Only Delete removes a row.
        If e.CommandName = "Delete" Then
            Dim myDb As New EduRes
            myDb.Execute(productClassGrid.DataKeys(e.Item.ItemIndex), "@smallClassId", "SH_deleteProductSmallClass")
        End If

        GetSmallClass()
    End Sub
End Class
