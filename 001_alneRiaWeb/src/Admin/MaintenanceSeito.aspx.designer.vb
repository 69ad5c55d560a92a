Partial Public Class MaintenanceSeito

    '''<summary>
    '''Head1 コントロール。
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''BtnDownload コントロール。
    '''</summary>
    Protected WithEvents BtnDownload As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''FileUpload1 コントロール。
    '''</summary>
    Protected WithEvents FileUpload1 As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''BtnUpload コントロール。
    '''</summary>
    Protected WithEvents BtnUpload As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LblMessage コントロール。
    '''</summary>
    Protected WithEvents LblMessage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnBack コントロール。
    '''</summary>
    Protected WithEvents btnBack As Global.System.Web.UI.HtmlControls.HtmlAnchor
End Class
