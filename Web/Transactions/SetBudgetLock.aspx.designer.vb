Option Strict On
Option Explicit On

Partial Public Class Transactions_SetBudgetLock

    '''<summary>
    '''hdnRoleID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnRoleID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnGUID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnGUID As Global.System.Web.UI.WebControls.HiddenField
End Class
