Imports System.Web.UI

Public Class _Default : Inherits System.Web.UI.Page

#Region "定数宣言"

#End Region

#Region "変数宣言"
    Private logger As Logger = Nothing
    Private logProcessForm As String = ""
#End Region

    Private Sub _Default_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Set SysCode before SetCode so every log entry from this page carries this system code.
        MyProperty.SysCode = enumSysCode.e開票用処理サーバＤＢ
        ' Each request creates its logger once and keeps it in MyProperty.
        If MyProperty.MyLogger Is Nothing Then MyProperty.MyLogger = My.Application.Logger
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web.Default", Me.Title)
    End Sub

    ''' <summary>
    ''' ページロード
    ''' 
    ''' ※本ページは、処理を行わず、次の開票処理画面へ自動的に遷移するためのページ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称
        logProcessForm = "【" & Me.Title & "】画面"

        If Me.IsPostBack = True Then
            'ポストバックの場合は処理を行わない
        Else
            logger.SetUser(Request.UserHostAddress, "")
            logger.Log("操作", logProcessForm & "　表示", "", "")
            ' The session keys are cleared only on first display, so the next voter starts with no
            ' values left from the previous one.
            Session.Item("_選挙ID") = Nothing
            Session.Item("_投票者ID") = Nothing
            Session.Item("_認証日時") = Nothing
            Session.Item("_投票数") = Nothing
            Session.Item("_候補者ID") = Nothing
            Session.Item("_選挙名称") = Nothing
            Session.Item("_候補者名称") = Nothing

            ' The original file is saved only when KanriFlg is False and an election ID is set.
            If MyProperty.KanriFlg = False AndAlso MyProperty.mSenkyoID.Length > 0 Then
                Using obj As New MyFile
                    obj.Save原本ファイル()
                End Using
            End If

            ' Internet voting keeps the start button. On-site voting hides it and moves to
            ' Login1.aspx (the barcode login) after 5000 ms. location.replace keeps this page out of the browser
            ' history.
            If MyProperty.システムＭ.Isインターネット投票型 Then
                PnlProgress.Visible = False
                LblMessage.Text = MyProperty.システムＭ.メッセージ.Defaultaspx.インターネット型
            Else
                PnlTaioBrowser.Visible = False
                PnlStartButton.Visible = False
                LblMessage.Text = MyProperty.システムＭ.メッセージ.Defaultaspx.開始処理中

                'パトライト制御アプレット
                LtlPatlite.Text = "<APPLET CODE="" PatliteG.class"" ARCHIVE="" PatliteG.jar"" WIDTH="" 0"" HEIGHT="" 0""></APPLET>"

                'タイマーOFFアプレット
                LtlTimerOff.Text = "<APPLET CODE="" TimerOff.class"" ARCHIVE="" TimerOff.jar"" WIDTH="" 0"" HEIGHT="" 0""></APPLET>"

                'メニューへ自動遷移
                body1.Attributes("onload") = "setTimeout('location.replace(""Login1.aspx"");', 5000);"
            End If

        End If
    End Sub

    Private Sub btnLogin_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogin.ServerClick
        logger.Log("操作", logProcessForm & "　[" & btnLogin.InnerText & "]ボタンクリック", "", "")
        ' This goes to Login2.aspx, not to Login1.aspx, which the on-site auto move uses.
        Response.Redirect("Login2.aspx")

    End Sub
End Class
