''' <summary>
''' Shows a voting error page with a session-held error detail. On first load it keeps the referring
''' URL in a hidden field, picks an annotation by voting type and logs the display. On postback, the
''' administrator password hides the details and shows links to the referrer and to Default.aspx.
''' The button handler logs a click and redirects. Both the back link and the redirect need
''' IsLocalTarget to pass.
''' </summary>
Public Class ErrorVote
    Inherits System.Web.UI.Page

    Dim logger As Logger = Nothing
    Dim logProcessForm As String = ""
    Private ErrInfo As KeyValuePair(Of Integer, String)

    ''' <summary>
    ''' Runs before Page_Load, which uses this logger. If no shared logger is set yet, the
    ''' application logger is stored for later requests.
    ''' </summary>
    Private Sub ErrorVote_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        If Web.MyProperty.MyLogger Is Nothing Then
            Web.MyProperty.MyLogger = My.Application.Logger
        End If
        logger = Web.MyProperty.MyLogger
        logger.SetCode(Web.MyProperty.SysCode.ToString)
        logger.SetForm("Web.ErrorVote", Me.Title)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Page.Header.Title = Web.MyProperty.システムＭ.選挙コード名称

        If Page.IsPostBack Then
            LtlPatlite.Text = ""
            ' On a wrong password the page is left as it was, except that the applet markup is
            ' cleared.
            If TxtPassword.Text = Web.MyProperty.システムＭ.管理者パスワード Then
                TxtPassword.Visible = False
                LblAnnotation.Visible = False
                lblDetails.Visible = False
                If IsLocalTarget(hdnReferrer.Value) Then
                    LtlBackButton.Text = "<a href=""" & Global.System.Web.HttpUtility.HtmlAttributeEncode(hdnReferrer.Value) & """ class=""btn"">元の画面へ</a>"
                End If
                LtlDefaultButton.Text = "<a href=""Default.aspx"" class=""btn"">最初の画面へ</a>"
            End If
        Else
            logger.SetUser(Request.UserHostAddress, "")

            ' Without a referrer, no detail or annotation is set, but the display is still logged.
            If IsNothing(Request.UrlReferrer) = False Then
                hdnReferrer.Value = Request.UrlReferrer.ToString

                If Not Session("_投票エラー情報") Is Nothing Then
                    ErrInfo = CType(Session("_投票エラー情報"), KeyValuePair(Of Integer, String))
                    Dim dtl As String = ""
                    ' An unknown error code leaves dtl empty, so only the session text appears.
                    Select Case ErrInfo.Key
                        Case MyEnum.投票エラー.DB登録
                            dtl = "投票情報の登録に失敗しました。"
                        Case MyEnum.投票エラー.ファイル出力
                            dtl = "投票ファイルの出力に失敗しました。"
                    End Select
                    If ErrInfo.Value.Length > 0 Then dtl &= vbCrLf & ErrInfo.Value

                    lblDetails.Text = dtl.Replace(vbCrLf, "<br />")

                End If

                If Web.MyProperty.システムＭ.Isインターネット投票型 Then
                    LblAnnotation.Text = Web.MyProperty.システムＭ.メッセージ.Erroraspx.エラー時インターネット型
                    LtlDefaultButton.Text = "<a href=""Default.aspx"" class=""btn"">最初の画面へ</a>"
                Else
                    LblAnnotation.Text = Web.MyProperty.システムＭ.メッセージ.Erroraspx.エラー時来場型
                    ' The applet markup is only written on first load, because every postback
                    ' empties it.
                    LtlPatlite.Text = "<APPLET CODE=""PatliteR.class"" ARCHIVE=""PatliteR.jar"" WIDTH=""0"" HEIGHT=""0""></APPLET>"

                End If
            End If
            'ログ書き込み
            logger.Log("操作", logProcessForm & "　表示", CStr(If(Session("_投票者ID"), "")), "")
        End If

        TxtPassword.Focus()
    End Sub

    Protected Sub btnClick_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClick.Click
        ' Expects "label,url", e.g. "Back,Default.aspx" gives "Back" for the log and
        ' "Default.aspx" as the target. With fewer than two parts nothing happens.
        Dim setData() As String = Split(hdnSetData.Value, ",")
        If setData.Length > 1 Then
            logger.Log("操作", logProcessForm & "　[" & setData(0) & "]クリック", CStr(If(Session("_投票者ID"), "")), "")
            If IsLocalTarget(setData(1)) Then
                Response.Redirect(setData(1))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves url against the current request, so "Default.aspx" passes, while "//other/x" fails
    ''' because its host differs.
    ''' </summary>
    Private Function IsLocalTarget(ByVal url As String) As Boolean
        If String.IsNullOrEmpty(url) Then Return False
        Dim target As Uri = Nothing
        If Not Uri.TryCreate(Request.Url, url, target) Then Return False
        Return (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) AndAlso
            String.Equals(target.Host, Request.Url.Host, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
