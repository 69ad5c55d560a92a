Option Strict On
Option Explicit On

Partial Public Class Keypad
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents body1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents LtlSenkyoMei As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents LtlKeypad As Global.System.Web.UI.WebControls.Literal
End Class
