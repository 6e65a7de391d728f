' Lists friend links in a grid with inline editing. The first request binds through
' SH_selectFriendLink, and Edit and Cancel set EditItemIndex and rebind. Update writes the edited
' name, site and description to SH_updateFriendLink over its own connection, then leaves edit mode
' and rebinds. DataKeys on friendLinkId map row indexes to ids.
Imports System.Data
Imports System.Data.SqlClient
Public Class ManageFriend
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents FriendsDgird As System.Web.UI.WebControls.DataGrid

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If IsPostBack = False Then
            BindingFriendWebSitetoGrid()
        End If
    End Sub

    Sub BindingFriendWebSitetoGrid()
        Dim myDb As New EduRes
        Dim mydS As DataSet
        mydS = myDb.DS("SH_selectFriendLink")
        FriendsDgird.DataSource = mydS
        FriendsDgird.DataKeyField = "friendLinkId"
        FriendsDgird.DataBind()

    End Sub

    ''' <summary>
    ''' Only normal and alternating rows get the hover effect. It keeps the old background in a
    ''' page-global script variable and restores it on mouseout.
    ''' </summary>
    Private Sub FriendsDgird_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles FriendsDgird.ItemDataBound

        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#eaeaea'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If

    End Sub

    Private Sub FriendsDgird_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FriendsDgird.SelectedIndexChanged

    End Sub

    Private Sub FriendsDgird_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles FriendsDgird.EditCommand
        ' Setting the clicked row's index and rebinding renders that row with the edit controls
        ' that the update handler reads.
        FriendsDgird.EditItemIndex = e.Item.ItemIndex
        BindingFriendWebSitetoGrid()
    End Sub

    Private Sub FriendsDgird_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles FriendsDgird.CancelCommand
        FriendsDgird.EditItemIndex = -1
        BindingFriendWebSitetoGrid()
    End Sub

    Private Sub FriendsDgird_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles FriendsDgird.UpdateCommand
        ' In edit mode cells 1 to 3 hold the name, address and description as each cell's first control.
        Using mycon As New SqlConnection(New EduRes().getconstr)
            mycon.Open()
            Dim comm As New SqlCommand("SH_updateFriendLink", mycon)
            comm.CommandType = CommandType.StoredProcedure
            ' The key comes from DataKeys by row index. Each text is trimmed, and a text longer
            ' than its declared parameter size is cut to that size when sent.
            comm.Parameters.Add("@friendLinkId", SqlDbType.Int, 4).Value = CInt(FriendsDgird.DataKeys(e.Item.ItemIndex))
            comm.Parameters.Add("@friendLinkName", SqlDbType.NVarChar, 50).Value = CType(e.Item.Cells(1).Controls(0), TextBox).Text.Trim()
            comm.Parameters.Add("@friendWebSite", SqlDbType.VarChar, 100).Value = CType(e.Item.Cells(2).Controls(0), TextBox).Text.Trim()
            comm.Parameters.Add("@webDescription", SqlDbType.VarChar, 500).Value = CType(e.Item.Cells(3).Controls(0), TextBox).Text.Trim()
            ' The affected-row count is converted to Boolean. Any nonzero count, including -1 when
            ' the procedure suppresses counts, shows the success message, and zero shows the
            ' failure alert.
            If comm.ExecuteNonQuery() Then
                Response.Write("<script language = 'javascript'>confirm('更新成功 ');</script>")
            Else
                Response.Write("<script language = 'javascript'>alert('没有成功 ');</script>")
            End If
            mycon.Close()
        End Using
        ' Edit mode is left whatever the outcome, before the rebind.
        FriendsDgird.EditItemIndex = -1
        BindingFriendWebSitetoGrid()
    End Sub
End Class
