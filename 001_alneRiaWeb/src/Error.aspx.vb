' Shows an error page whose links depend on where the user came from. A referrer under /Admin/
' gets a note to check the error log and a back link. An internet-voting referrer gets a link to
' Default.aspx, while an on-site voting referrer must first enter the administrator password. The
' first load keeps the referrer in hdnReferrer so a later postback can build the back link, and
' IsHttpUrl and IsLocalUrl decide which URLs may become a link or a redirect.
Imports System.Web.UI

Public Class _Error : Inherits System.Web.UI.Page

#Region "定数宣言"

#End Region

#Region "変数宣言"
    Private logger As Logger = Nothing
    Private logProcessForm As String = ""
#End Region

    Private Sub _Error_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Reuses the logger kept in MyProperty and creates it only when none exists yet.
        If MyProperty.MyLogger Is Nothing Then MyProperty.MyLogger = My.Application.Logger
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web._Error", Me.Title)
    End Sub

    ''' <summary>
    ''' ページロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称
        logProcessForm = "【" & Me.Title & "】画面"
        If Me.IsPostBack = True Then
            ' Clears the applet markup so the on-site alert is written only on the first load.
            LtlPatlite.Text = ""
            ' Only a matching administrator password reveals both links; a wrong one leaves the
            ' page unchanged.
            If TxtPassword.Text = MyProperty.システムＭ.管理者パスワード Then
                TxtPassword.Visible = False
                LblAnnotation.Visible = False
                If IsHttpUrl(hdnReferrer.Value) Then
                    LtlBackButton.Text = "<a href=""" & System.Web.HttpUtility.HtmlAttributeEncode(hdnReferrer.Value) & """ class=""btn"">元の画面へ</a>"
                End If
                LtlDefaultButton.Text = "<a href=""Default.aspx"" class=""btn"">最初の画面へ</a>"
            End If
        Else
            'エラー画面からの遷移を表示判定
            If IsNothing(Request.UrlReferrer) = False Then
                ' Kept in a hidden field so the postback branch can still build the back link from
                ' it.
                hdnReferrer.Value = Request.UrlReferrer.ToString
                logger.SetUser(Request.UserHostAddress, "")
                ' Any referrer path containing /Admin/ skips the password box.
                If Request.UrlReferrer.LocalPath.IndexOf("/Admin/") >= 0 Then
                    LblAnnotation.Text = "エラーログを確認してください。"
                    TxtPassword.Visible = False
                    If IsHttpUrl(hdnReferrer.Value) Then
                        LtlBackButton.Text = "<a href=""" & System.Web.HttpUtility.HtmlAttributeEncode(hdnReferrer.Value) & """ class=""btn"">元の画面へ</a>"
                    End If
                Else
                    If MyProperty.システムＭ.Isインターネット投票型 Then
                        TxtPassword.Visible = False
                        LblAnnotation.Text = MyProperty.システムＭ.メッセージ.Erroraspx.エラー時インターネット型
                        LtlDefaultButton.Text = "<a href=""Default.aspx"" class=""btn"">最初の画面へ</a>"
                    Else
                        LblAnnotation.Text = MyProperty.システムＭ.メッセージ.Erroraspx.エラー時来場型

                        'パトライト制御アプレット
                        LtlPatlite.Text = "<APPLET CODE=""PatliteR.class"" ARCHIVE=""PatliteR.jar"" WIDTH=""0"" HEIGHT=""0""></APPLET>"
                    End If
                End If
            End If
            logger.Log("操作", logProcessForm & "　表示", "", "")
        End If
        TxtPassword.Focus()
    End Sub

    Protected Sub btnClick_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClick.Click
        ' hdnSetData holds a label and a target joined by a comma, e.g. "Back,Default.aspx" gives
        ' the label "Back" and the target "Default.aspx"; with no comma the array has one element
        ' and nothing happens.
        Dim arr As String() = Split(hdnSetData.Value, ",")
        If arr.Length > 1 AndAlso IsLocalUrl(arr(1)) Then
            logger.Log("操作", logProcessForm & "　[" & arr(0) & "]クリック", "", "")
            Response.Redirect(arr(1))
        End If
    End Sub

    Private Shared Function IsHttpUrl(ByVal url As String) As Boolean
        Dim u As Uri = Nothing
        ' Only absolute http or https URLs pass; relative paths and other schemes return False.
        If String.IsNullOrEmpty(url) OrElse Not Uri.TryCreate(url, UriKind.Absolute, u) Then Return False
        Return u.Scheme = Uri.UriSchemeHttp OrElse u.Scheme = Uri.UriSchemeHttps
    End Function

    Private Shared Function IsLocalUrl(ByVal url As String) As Boolean
        If String.IsNullOrEmpty(url) Then Return False
        Dim s As String = url.Trim()
        For Each c As Char In s
            If Char.IsControl(c) Then Return False
        Next
        ' Paths starting with these can point to another host, so they are refused.
        If s.StartsWith("//") OrElse s.StartsWith("/\") OrElse s.StartsWith("\") Then Return False
        Dim u As Uri = Nothing
        Return Uri.TryCreate(s, UriKind.Relative, u)
    End Function


End Class
