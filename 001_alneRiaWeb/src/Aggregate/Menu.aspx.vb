' Serves the counting-side menu page. On Init it titles the page from the system master, binds the
' request logger, and sends any session without an auth ID back to Login.aspx. On first load it
' logs the view and fills the date box with today. Each report link first calls CheckVoteDate to
' confirm that an original file exists for the date in that box; if none exists it shows an alert
' and stays put, otherwise it logs and redirects to its report page. pageLogger and logProcessForm
' are set in Init and Load and read by every handler after them.
Partial Public Class Menu1
    Inherits System.Web.UI.Page

    Private pageLogger As Logger = Nothing
    Private logProcessForm As String = ""
    Private Sub Menu1_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Reading 選挙コード名称 loads the cached system master table on first use and throws if the row
        ' is missing, so the page fails before the auth check is reached.
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【開票画面】"

        ' MyLogger is kept per request, so each request creates its own logger.
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        pageLogger = MyProperty.MyLogger
        ' SetCode receives the shared SysCode as text, which is "40" (WEB投票) unless other code
        ' changes it.
        pageLogger.SetCode(MyProperty.SysCode.ToString)
        pageLogger.SetForm("Web.Aggregate.Menu", Me.Title)

        '認証IDがなかったらログアウトさせる
        Dim authId As String

        ' A missing key yields Nothing, which DirectCast passes through; a non-string value makes
        ' it throw, and the catch treats that the same as no ID.
        Try
            authId = DirectCast(Session.Item("_認証ID"), String)
        Catch ex As Exception
            authId = String.Empty
        End Try

        ' Response.Redirect with the default endResponse ends the request, so for an
        ' unauthenticated request neither the Else branch nor Page_Load runs.
        If String.IsNullOrEmpty(authId) Then
            pageLogger.Log("処理", "【" & Me.Title & "】画面　認証NG", "", "")
            Response.Redirect("Login.aspx")
        Else
            ' mUserID is kept per request, so it holds this session's ID.
            MyProperty.mUserID = authId
        End If

    End Sub


    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Set on every request, postbacks included, because the click handlers build their log
        ' text from it.
        logProcessForm = "【" & Me.Title & "】画面"
        If IsPostBack = False Then
            ' KanriFlg is Shared, so this write is seen by every session, not just this one.
            MyProperty.KanriFlg = True
            pageLogger.Log("操作", logProcessForm & "　表示", "", "")

            ' Filled only on first display; on postback the user's entry is kept and is what
            ' CheckVoteDate reads.
            txtDate.Text = Now.ToString("yyyy/MM/dd")
        End If
    End Sub

    ''' <summary>
    ''' 各ボタンの画面へ
    ''' </summary>
    Private Sub btnRep_Click(sender As Object, e As EventArgs) Handles btnRep1.Click, btnRep2.Click, btnRep3.Click

        '原本ファイルが見つかるか確認する
        If CheckVoteDate() = False Then
            ' The check runs before the clicked button is identified, so all three links are
            ' blocked alike when no file matches the date.
            Dim str As String = "alert('カレンダーの日付で設定した原本ファイルは見つかりませんでした。');"
            ClientScript.RegisterStartupScript(Me.GetType(), "key", str, True)
            Exit Sub
        End If

        Dim btn As LinkButton
        ' One handler serves three LinkButtons; the assignment relies on implicit conversion, so
        ' sender must be a LinkButton.
        btn = sender

        Select Case btn.ID
            Case btnRep1.ID
                pageLogger.Log("操作", logProcessForm & "　[" & btnRep1.Text & "]リンククリック", "", "")
                Response.Redirect("ReportKoho.aspx")
            Case btnRep2.ID
                pageLogger.Log("操作", logProcessForm & "　[" & btnRep2.Text & "]リンククリック", "", "")
                Response.Redirect("ReportDaily.aspx")
            Case btnRep3.ID
                pageLogger.Log("操作", logProcessForm & "　[" & btnRep3.Text & "]リンククリック", "", "")
                Response.Redirect("ReportHourly.aspx")
            ' An unmatched ID does nothing and the page simply re-renders.
            Case Else
        End Select

    End Sub

    Private Sub BtnLogout_Click(sender As Object, e As EventArgs) Handles BtnLogout.Click
        ' Only the auth ID is removed; other session values stay, but Init will redirect any later
        ' request to this page.
        Session.Remove("_認証ID")
        pageLogger.Log("操作", logProcessForm & "　[ログアウト]ボタンクリック", "", "")
        Response.Redirect("Login.aspx")
    End Sub

    Private Function CheckVoteDate() As Boolean
        Dim bRtn As Boolean = False
        Dim VoteDate As String

        ' A parsable entry is normalised to yyyyMMdd, so a date typed with single-digit month and
        ' day still gives eight digits; text that does not parse, including empty, is passed on
        ' exactly as typed.
        If IsDate(txtDate.Text) Then
            VoteDate = Convert.ToDateTime(txtDate.Text).ToString("yyyyMMdd")
        Else
            VoteDate = txtDate.Text
        End If

        ' Using disposes the checker even if the check throws; the result is whatever Check原本ファイル
        ' returns for that string.
        Using fileChecker As New MyFile
            bRtn = fileChecker.Check原本ファイル(VoteDate)
        End Using

        Return bRtn
    End Function

End Class
