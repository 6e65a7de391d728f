Option Strict On
Option Explicit On

Partial Public Class register

    '''<summary>
    '''UserNameTxt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UserNameTxt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''UserPswTxtBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UserPswTxtBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''EmailTxtBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents EmailTxtBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''QQTxtBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents QQTxtBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''regBtn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents regBtn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''PswAgainTxtBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PswAgainTxtBox As Global.System.Web.UI.WebControls.TextBox
End Class
