Public Partial Class Login2
    Inherits System.Web.UI.Page

    Dim logger As Logger = Nothing
    Dim logProcessForm As String = ""
    ''' <summary>
    ''' Same logger setup as Login1: the shared logger is created on first use, then tagged with
    ''' this form.
    ''' </summary>
    Private Sub Login2_Init(sender As Object, e As EventArgs) Handles Me.Init
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web.Login2", Me.Title)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Unlike Login1, the title and log prefix are set on every request, so postback log lines
        ' carry the form name.
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称
        logProcessForm = "【" & Title & "】画面"

        ' Postbacks do nothing here; authentication runs in BtnLogin_Click, which fires after
        ' Page_Load.
        If IsPostBack Then

        Else
            '初期処理
            logger.SetUser(Request.UserHostAddress, "")
            logger.Log("操作", logProcessForm & "　表示", "", "")
        End If

        TxtId.Focus()
    End Sub

    Protected Sub BtnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnLogin.Click
        If TxtId.Text <> "" Then
            logger.Log("操作", logProcessForm & "　[" & BtnLogin.Text & "]ボタンクリック", "", "")
            Dim ds As New DataSet1
            Using db As New MyDataBase
                ' Looks up the member by the trimmed ID.
                db.Fill会員MByユーザID(ds, TxtId.Text.TrimEnd)
            End Using
            If ds.会員M.Rows.Count > 0 Then
                ' Only the first matching row is checked. Its stored password is compared as a
                ' plain string with the trimmed input.
                If ds.会員M(0).パスワード = TxtPassword.Text.TrimEnd Then
                    Session("_投票者ID") = ds.会員M(0).ユーザID.TrimEnd
                    Session("_認証日時") = DateTime.Now.ToString
                    Session("_投票数") = ds.会員M(0).投票数.ToString
                    ' The redirect ends the response, so the error message is shown only when the
                    ' lookup or password check fails.
                    Response.Redirect("SenkyoList.aspx")
                End If
            End If

            LblMessage.Text = MyProperty.システムＭ.メッセージ.Login2.認証エラー
            ' On a fresh session the ID is missing and is logged as an empty string.
            logger.Log("処理", logProcessForm & "　認証エラー", Session("_投票者ID") & "", "")

        End If
    End Sub

End Class
