Option Strict On
Option Explicit On

Partial Public Class KohoList
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents body1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents LtlSenkyoMei As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents LtlKohoList As Global.System.Web.UI.WebControls.Literal
End Class
