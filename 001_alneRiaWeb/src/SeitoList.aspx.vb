Imports System.Text

''' <summary>
''' Builds the party-selection page for one election. On first load it requires a voter session and
''' takes the election id from the query string, falling back to the session. It loads all parties
''' and this election's candidates into one dataset, then renders a link only for each party with at
''' least one candidate. Each link, and the "all" button, leads to KohoList.aspx with the election
''' id and a party key. The Init handler sets up the shared logger that Load and the click handler
''' use.
''' </summary>
Public Class SeitoList
    Inherits System.Web.UI.Page

    Private logger As Logger = Nothing
    Private logProcessForm As String = ""

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    Private Sub SeitoList_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        ' Log出力準備
        If MyProperty.MyLogger Is Nothing Then
            ' The logger lives in a shared property, so it is created once and later pages reuse
            ' the same instance.
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web.SeitoList", Title)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称
        logProcessForm = "【" & Title & "】画面"
        ' Only the first request builds the page; on a postback, Load does nothing and the click
        ' event does the work.
        If IsPostBack Then
        Else
            'ログデータ設定を行う。
            logger.SetUser(Request.UserHostAddress, "")

            'セッション切れチェック。
            If IsNothing(Session("_投票者ID")) Then
                Throw New Exception("セッションタイムアウト、もしくは認証エラーが発生しました。最初の画面からやり直してください。")
            End If

            ' Query Stringから選挙IDへ、なければセッションから取得の流れ。
            If Not IsNothing(Page.Request.QueryString.Get("senkyoId")) Then
                ' Writing the query value into the session lets later pages that lack the
                ' parameter still find this election.
                Session("_選挙ID") = Page.Request.QueryString.Get("senkyoId")
            End If

            ' 選挙名称を表示。
            Using db As New MyDataBase
                LtlSenkyoMei.Text = db.Get選挙名称By選挙ID(Session("_選挙ID"))
            End Using

            ' 政党・候補者情報を取得。
            Dim ds As New DataSet1
            Using db As New MyDataBase
                db.Fill政党M(ds)
            End Using
            Using db As New MyDataBase
                ' Parties are loaded in full, but candidates only for this election, so isExist候補者
                ' can drop parties with nobody standing here.
                db.Fill候補者MBy選挙ID(ds, Session("_選挙ID"))
            End Using

            ' 残り何票投票できるのかを表示。
            lblNumOfVotes.Text = Session("_投票数") & "票の投票"

            'リスト表示を生成する。
            Dim senkyoIdParam As String = Server.UrlEncode(Session("_選挙ID") & "")
            Dim list As New StringBuilder
            For Each row In ds.政党M
                ' Ids are compared after TrimEnd on both sides, so trailing spaces do not stop a
                ' party from matching its candidates.
                If isExist候補者(row.政党ID.TrimEnd, ds) Then
                    list.Append("<li class=""person"">")
                    list.Append("<a href=""KohoList.aspx?senkyoId=" + senkyoIdParam + "&" + "seitoKey" + "=" + row.政党ID.TrimEnd + """>")
                    list.Append("<img src=""img/seito/" & row.画像ファイル名 & """>")
                    list.Append("<span>" & row.政党名称 & "</span>")
                    list.Append("</a>")
                    list.Append("</li>")
                    list.Append(Environment.NewLine)
                End If
            Next

            ' 政党リストをレンダリング
            LtlSeitoList.Text = list.ToString

            ' 指定しないボタン部分の処理
            LtlAllButton.Text = "<a href=""KohoList.aspx?senkyoId=" + senkyoIdParam + "&" + "seitoKey" + "=all"" class=""btn"">指定しない</a>"

            ' ログに記録
            logger.Log("操作", logProcessForm & "　表示", Session("_投票者ID") & "", "")
        End If
    End Sub

    ''' <summary>
    ''' Scans every candidate row for each party and stops at the first match, so the cost grows
    ''' with parties times candidates.
    ''' </summary>
    Private Function isExist候補者(ByVal seitoId As String, ByVal ds As DataSet1) As Boolean
        For Each row In ds.候補者M
            If row.政党ID.TrimEnd = seitoId Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 画面フォーム上のButtonへの入力をJavaScriptで代行
    ''' </summary>
    Protected Sub btnClick_Click(sender As Object, e As EventArgs) Handles btnClick.Click
        ' The hidden field is split on commas: sep(0) is logged as the clicked label and sep(1) is
        ' the redirect target.
        Dim sep() As String = Split(hdnSetData.Value, ",")
        logger.Log("操作", logProcessForm & "　[" & sep(0) & "]クリック", Session("_投票者ID") & "", "")
        ' A target on another host is still logged, but the page does not redirect.
        If IsLocalUrl(sep(1)) Then
            Response.Redirect(sep(1))
        End If
    End Sub

    Private Function IsLocalUrl(ByVal url As String) As Boolean
        Dim target As Uri = Nothing
        ' Relative values resolve against the current request, so "KohoList.aspx" passes, while an
        ' empty or unparsable value returns False.
        If String.IsNullOrEmpty(url) OrElse Not Uri.TryCreate(Request.Url, url, target) Then
            Return False
        End If
        ' Only scheme, host and port are compared, ignoring case, so a URL whose host differs from
        ' the current one fails.
        Return Uri.Compare(target, Request.Url, UriComponents.SchemeAndServer, UriFormat.Unescaped, StringComparison.OrdinalIgnoreCase) = 0
    End Function

End Class
