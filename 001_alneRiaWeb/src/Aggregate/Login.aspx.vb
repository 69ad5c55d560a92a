''' <summary>
''' Checks the entered ID and password against the administrator credentials in MyProperty.システムＭ. On
''' a match it stores the ID in Session("_認証ID") and redirects to Menu.aspx. The report pages read
''' that same session key and send the user back here when it is empty. Init sets the system code
''' and logger context before Page_Load writes any log entry.
''' </summary>
Public Class Login3
    Inherits System.Web.UI.Page

    Private logger As Logger = Nothing
    Private logProcessForm As String = ""

    Private Sub Login3_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        Page.Header.Title = MyProperty.システムＭ.選挙コード名称 + "【開票画面】"

        MyProperty.SysCode = MyEnum.システムコード.WEB開票
        If MyProperty.MyLogger Is Nothing Then MyProperty.MyLogger = My.Application.Logger
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString())
        logger.SetForm("Web.Aggregate.Login", Title)

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        logProcessForm = "【" + Title + "】画面"

        If IsPostBack = False Then

            logger.Log("操作", logProcessForm + "　表示", "", "")

            ' Removing the key on first display logs the user out, so the report pages redirect
            ' here until the next successful login.
            Session.Remove("_認証ID")

        End If

        ' フォーカスを設定
        TxtId.Focus()

    End Sub

    Private Sub BtnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnLogin.Click

        ' An empty ID does nothing at all: no log entry and no message.
        If TxtId.Text <> String.Empty Then

            logger.Log("操作", logProcessForm + "　[ログイン]ボタンクリック", "", "")

            If TxtId.Text = MyProperty.システムＭ.管理者ID And TxtPassword.Text = MyProperty.システムＭ.管理者パスワード Then

                Session("_認証ID") = TxtId.Text
                logger.Log("処理", logProcessForm + "　認証OK", "", "")

                Response.Redirect("Menu.aspx")

            Else

                LblMessage.Text = "認証に失敗しました。"
                logger.Log("処理", logProcessForm + "　認証NG", "", "認証に失敗しました。")

            End If

        End If

    End Sub

End Class
