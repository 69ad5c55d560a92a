Imports System.Text

''' <summary>
''' Builds the election-selection page. On first load it requires a voter session, loads every
''' election and checks whether this voter has already voted in each. Each unvoted election becomes
''' a link to the page chosen by its list display pattern. Voted elections appear as disabled
''' buttons only when the total count is within MyConstant.MAX選挙ボタン数. If unvoted elections remain
''' and only one election exists, body onload jumps to it at once. If none remain, a message is
''' shown and the browser returns to Default.aspx after a delay. The click handler records the
''' election id and flag in shared properties before a same-host redirect.
''' </summary>
Public Class SenkyoList
    Inherits System.Web.UI.Page

    Private logger As Logger = Nothing
    Private logProcessForm As String = ""

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    Private Sub SenkyoList_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        ' Log出力準備
        If MyProperty.MyLogger Is Nothing Then
            ' The logger is created on first use and kept in a shared property for other pages to
            ' reuse.
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web.SenkyoList", Title)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称
        logProcessForm = "【" & Title & "】画面"
        If IsPostBack Then
        Else
            'ログデータ設定を行う。
            logger.SetUser(Request.UserHostAddress, "")

            'セッション切れチェック。
            If IsNothing(Session("_投票者ID")) Then
                ' Without a voter id in the session, the request ends with this error, and nothing
                ' is rendered.
                Throw New Exception("セッションタイムアウト、もしくは認証エラーが発生しました。最初の画面からやり直してください。")
            End If

            '選挙一覧を取得
            Dim ds As New DataSet1
            Using db As New MyDataBase
                db.Fill選挙M(ds)
            End Using

            ' 投票済かどうかをチェックし、リスト項目としてレンダリング
            Dim list As New StringBuilder
            Dim notVotedYetExists As Boolean = False
            ' Holds the URL of the last unvoted election in list order; with a single election,
            ' that is the auto-jump target.
            Dim elect_notVotedYet As String = ""
            Dim isSingleSenkyo As Boolean = False
            ' 選挙が1件のみ登録されているのか？
            isSingleSenkyo = (ds.選挙M.Rows.Count = 1)
            For Each row In ds.選挙M
                If MyUtility.Is投票済み(row.選挙ID.TrimEnd, Session("_投票者ID")) Then
                    ' 投票済み
                    If ds.選挙M.Rows.Count <= MyConstant.MAX選挙ボタン数 Then ' 選挙数5以下のときのみ投票済みの選挙も表示
                        list.Append("<li class=""voted""><a class=""btn disabled"">" & row.選挙名称 & "</a></li>")
                    End If

                Else
                    'まだ投票していない選挙があれば、ジャンプ先を設定。
                    notVotedYetExists = True
                    ' For example, pattern 政党検索 with id "001" gives "SeitoList.aspx?senkyoId=001".
                    elect_notVotedYet = GetNextURI(row.一覧表示パターン) & "?senkyoId=" & row.選挙ID.TrimEnd
                    list.Append("<li><a href=""" & elect_notVotedYet & """ class=""btn"">" & row.選挙名称 & "</a></li>")
                End If

                list.Append(Environment.NewLine)
            Next

            ' 選挙リストをレンダリング
            LtlList.Text = list.ToString

            '未投票の選挙があれば、次の選挙画面へ遷移する設定を行う。
            If notVotedYetExists Then
                'onloadの遷移先URIをセット。
                '1件だけの選挙の場合は自動で選挙画面へ
                PnlProgress.Visible = False
                ' The applet tag is emitted only outside internet-voting mode.
                If Not MyProperty.システムＭ.Isインターネット投票型 Then
                    LtlTimerOn.Text = "<APPLET CODE=""TimerOn.class"" ARCHIVE=""TimerOn.jar"" " _
                                    & "WIDTH=""0"" HEIGHT=""0"" MAYSCRIPT></APPLET>"
                End If
                If isSingleSenkyo Then
                    ' A zero-delay location.replace sends the voter straight on and keeps this
                    ' list out of the browser history.
                    body1.Attributes.Item("onload") = "setTimeout('location.replace(""" & elect_notVotedYet & """);', 0);"
                End If
            Else
                '全ての作業が終わっていれば、3秒後に初期画面へ遷移する設定を行う。
                LblMessage.Text = String.Format(MyProperty.システムＭ.メッセージ.SenkyoList.投票済み, MyConstant.自動画面遷移時間秒)
                ' The shown message uses the seconds constant and the timer uses the milliseconds
                ' constant, so the two must agree.
                body1.Attributes.Item("onload") = "setTimeout('location.replace(""Default.aspx"");', " & MyConstant.自動画面遷移時間ミリ秒 & ");"
            End If

            If Not MyProperty.システムＭ.Isインターネット投票型 Then
                ' Patliteオブジェクト
                LtlPatlite.Text = "<APPLET CODE=""PatliteY.class"" ARCHIVE=""PatliteY.jar"" " _
                    & "WIDTH=""0"" HEIGHT=""0""></APPLET>"
            End If
            ' ログに記録
            logger.Log("操作", logProcessForm & "　表示", Session("_投票者ID") & "", "")
        End If
    End Sub

    ''' <summary>
    ''' 選挙の表示パターンに基づいて遷移先URIを返す。
    ''' </summary>
    Private Function GetNextURI(ByVal pattern As String) As String
        ' Any value not listed, like the standard and ポスケ型 patterns, leads to KohoList.aspx.
        Select Case pattern
            Case MyEnum.一覧表示パターン.標準型, MyEnum.一覧表示パターン.ポスケ型
                Return "KohoList.aspx"
            Case MyEnum.一覧表示パターン.政党検索
                Return "SeitoList.aspx"
            Case MyEnum.一覧表示パターン.名前検索
                Return "Keypad.aspx"
            Case MyEnum.一覧表示パターン.ルーペ型
                Return "KohoListLoupe.aspx"
            Case Else
                Return "KohoList.aspx"
        End Select
    End Function

    ''' <summary>
    ''' 画面フォーム上のButtonへの入力をJavaScriptで代行
    ''' </summary>
    Protected Sub btnClick_Click(sender As Object, e As EventArgs) Handles btnClick.Click

        Dim sep() As String = Split(hdnSetData.Value, ",")

        ' 選挙ID取得（遷移先より）
        MyProperty.mSenkyoID = sep(1)
        ' Keeps the last three characters of the target, for example "KohoList.aspx?senkyoId=012"
        ' gives "012", so the id must end the URL and be three characters long.
        MyProperty.mSenkyoID = Right(MyProperty.mSenkyoID, 3)
        ' Cleared on every click from this page, before the redirect.
        MyProperty.KanriFlg = False

        logger.Log("操作", logProcessForm & "　[" & sep(0) & "]クリック", Session("_投票者ID") & "", "")

        ' The shared properties are set even when the target fails the same-host check and no
        ' redirect follows.
        If IsLocalUrl(sep(1)) Then
            Response.Redirect(sep(1))
        End If
    End Sub

    Private Function IsLocalUrl(ByVal url As String) As Boolean
        Dim target As Uri = Nothing
        ' A relative target resolves against the current request, and empty or unparsable input
        ' returns False.
        If String.IsNullOrEmpty(url) OrElse Not Uri.TryCreate(Request.Url, url, target) Then
            Return False
        End If
        ' Only scheme, host and port must match, ignoring case.
        Return Uri.Compare(target, Request.Url, UriComponents.SchemeAndServer, UriFormat.Unescaped, StringComparison.OrdinalIgnoreCase) = 0
    End Function

End Class
