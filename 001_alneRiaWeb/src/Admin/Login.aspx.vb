Option Explicit On

Imports System.Web.Security

Public Partial Class Login
    Inherits System.Web.UI.Page

#Region "変数定義"
    ''' <summary>ロガー</summary>
    Private pageLogger As Logger = Nothing
    ''' <summary>操作・処理ログ用画面名</summary>
    Private logProcessForm As String = ""
#End Region

#Region "画面イベント"

#Region "page_Init"
    ''' <summary>
    ''' page_Init
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub Login_Init(sender As Object, e As System.EventArgs) Handles Me.Init

        '選挙コード設定(仮)
        MyProperty.SysCode = MyEnum.システムコード.WEB管理

        ' The logger is kept in MyProperty for the current request. It is created only when the
        ' request has none yet.
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        pageLogger = MyProperty.MyLogger
        '選挙コード設定
        pageLogger.SetCode(MyProperty.SysCode.ToString)
        '画面ID、画面名設定
        pageLogger.SetForm("Web.Admin.Login", Me.Title)

        End Sub
#End Region

#Region "page_Load"
        ''' <summary>
        ''' page_Load
        ''' </summary>
        ''' <param name="sender">イベント発生オブジェクト</param>
        ''' <param name="e">イベント</param>
        ''' <remarks></remarks>
        Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'ブラウザのタイトルに選挙名称を設定
        Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【管理画面】"
        '操作・処理ログ用画面名設定
        logProcessForm = "【" & Me.Title & "】画面"
        ' The display is logged only on the first request, not on postbacks.
        If Not IsPostBack Then
            '操作ログ出力
            pageLogger.Log("操作", logProcessForm & "　表示", "", "")
        End If

        'IDのテキストボックスにフォーカスを設定する
        Me.TxtId.Focus()

    End Sub
#End Region

#End Region

#Region "画面項目イベント"

#Region "ログイン クリック"
    ''' <summary>
    ''' [ログイン]クリック
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Protected Sub BtnLogin_Click(sender As Object, e As EventArgs) Handles BtnLogin.Click

        ' An empty ID does nothing: no log entry and no message. The ID is not trimmed, so spaces
        ' count as input.
        If Not Me.TxtId.Text = "" Then
            '操作ログ出力
            pageLogger.Log("操作", logProcessForm & "　[ログイン]ボタンクリック", "", "")

            ' Both values must match the system master exactly, with no trimming.
            ' RedirectFromLoginPage with False issues a non-persistent auth cookie and redirects.
            If Me.TxtId.Text = MyProperty.システムＭ.管理者ID And Me.TxtPassword.Text = MyProperty.システムＭ.管理者パスワード Then

                '処理ログ出力
                pageLogger.Log("処理", logProcessForm & "　認証OK", "", "")

                'メニュー一覧画面へ遷移する
                FormsAuthentication.RedirectFromLoginPage(Me.TxtId.Text, False)

            Else
                '処理ログ出力
                pageLogger.Log("処理", logProcessForm & "　認証NG", "", "認証に失敗しました。")

                ' The same message is shown whether the ID or the password was wrong.
                Me.LblMessage.Text = "認証に失敗しました。"
            End If
        End If

    End Sub
#End Region

#End Region

End Class
