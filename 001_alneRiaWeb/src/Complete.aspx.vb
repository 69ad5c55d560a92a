''' <summary>
''' Ends a voting session after a ballot is cast. On first load, Page_Load logs the visit, requires
''' a voter ID in session, and asks Is全投票終了 whether that voter has a vote record for every election.
''' If so, it clears the voting session keys and either hides progress or redirects to Default.aspx.
''' Otherwise it clears only the candidate ID and redirects to SenkyoList.aspx. Complete_Init must
''' run first because it sets the logger that Page_Load uses.
''' </summary>
Public Class Complete
    Inherits System.Web.UI.Page

    Private pageLogger As Logger = Nothing
    Private logProcessForm As String = ""

    Private Sub Complete_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        'ロガーの生成
        If MyProperty.MyLogger Is Nothing Then MyProperty.MyLogger = My.Application.Logger
        pageLogger = MyProperty.MyLogger
        pageLogger.SetCode(MyProperty.SysCode.ToString())
        pageLogger.SetForm("Web.Complete", Me.Title)
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack Then
            Return
        End If

        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称

        logProcessForm = "【" & Title & "】" & "画面"
        pageLogger.SetUser(Request.UserHostAddress, "")
        ' Logging comes before the session check, so a timed-out visit is still logged with an
        ' empty voter ID.
        pageLogger.Log("操作", logProcessForm + "　表示", CStr(If(Session("_投票者ID"), "")), "")

        If IsNothing(Session("_投票者ID")) Then
            Throw New Exception("セッションタイムアウト、もしくは認証エラーが発生しました。最初の画面からやり直してください。")
        End If

        If Is全投票終了() Then
            Session("_選挙ID") = Nothing
            Session("_投票者ID") = Nothing
            Session("_認証日時") = Nothing
            Session("_投票数") = Nothing
            Session("_候補者ID") = Nothing
            PnlNextImage.Visible = False
            ' The message shows the delay in seconds and the timer uses the milliseconds constant,
            ' so both constants must describe the same delay.
            LblMessage.Text = String.Format(MyProperty.システムＭ.メッセージ.Complete.投票終了, MyConstant.自動画面遷移時間秒)
            If MyProperty.システムＭ.Isインターネット投票型 Then
                PnlProgress.Visible = False
            Else
                PnlCloseMessage.Visible = False
                body1.Attributes("onload") = "setTimeout('location.replace(""Default.aspx"");', " & MyConstant.自動画面遷移時間ミリ秒 & ");"
            End If
        Else
            ' The voter ID stays in session so the voter can go on to the remaining elections.
            Session("_候補者ID") = Nothing
            PnlThanksImage.Visible = False
            PnlCloseMessage.Visible = False
            LblMessage.Text = String.Format(MyProperty.システムＭ.メッセージ.Complete.投票継続, MyConstant.自動画面遷移時間秒)
            body1.Attributes("onload") = "setTimeout('location.replace(""SenkyoList.aspx"");', " & MyConstant.自動画面遷移時間ミリ秒 & ");"
        End If

    End Sub

    Private Function Is全投票終了() As Boolean
        Dim dtSet As New DataSet1
        Using db As New MyDataBase
            db.Fill選挙M(dtSet)
        End Using

        For Each row As DataSet1.選挙MRow In dtSet.選挙M
            Using db As New MyDataBase
                ' The session voter ID is passed as the ballot number, and the election ID is
                ' right-trimmed first.
                db.Fill投票TBy選挙ID投票券番号(dtSet, row.選挙ID.TrimEnd, CStr(Session("_投票者ID")))
            End Using
            ' Returns False at the first election with no vote. An empty election table gives
            ' True.
            If dtSet.投票T.Rows.Count = 0 Then
                Return False
            End If
        Next
        Return True

    End Function
End Class
