Option Strict On
Option Explicit On


Partial Public Class Voted

    '''<summary>
    '''Head1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''body1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents body1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''LtlSenkyoMei コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents LtlSenkyoMei As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''person コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents person As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''LtlKohoImg コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents LtlKohoImg As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LtlKohoMei コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents LtlKohoMei As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LtlSeitoMei コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents LtlSeitoMei As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LtlSenkyoMeiTate コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents LtlSenkyoMeiTate As Global.System.Web.UI.WebControls.Literal
End Class
