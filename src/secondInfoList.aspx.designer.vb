Option Strict On
Option Explicit On

Imports Wuqi.Webdiyer

Partial Public Class secondInfoList

    '''<summary>
    '''secondInfoDataList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents secondInfoDataList As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''pager control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pager As Global.Wuqi.Webdiyer.AspNetPager
End Class
