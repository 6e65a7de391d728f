Option Strict On
Option Explicit On


Partial Public Class Second_index

    '''<summary>
    '''InfoSearchBtn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents InfoSearchBtn As Global.System.Web.UI.WebControls.Button

    Protected WithEvents productNametxtBox As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents bigClassList As Global.System.Web.UI.WebControls.DropDownList

End Class
