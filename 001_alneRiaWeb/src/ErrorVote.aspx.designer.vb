Option Strict On
Option Explicit On

Partial Public Class ErrorVote

    '''<summary>
    '''Head1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''body1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents body1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''LblAnnotation コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents LblAnnotation As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblDetails コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents lblDetails As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TxtPassword コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents TxtPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LtlBackButton コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents LtlBackButton As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LtlDefaultButton コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents LtlDefaultButton As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''hdnReferrer コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents hdnReferrer As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''LtlPatlite コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents LtlPatlite As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''btnClick コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents btnClick As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''hdnSetData コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーのファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents hdnSetData As Global.System.Web.UI.WebControls.HiddenField
End Class
