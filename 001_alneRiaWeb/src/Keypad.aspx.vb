Imports System.Text

''' <summary>
''' 名前検索（一覧表示パターン 3）。選挙の表示候補者が持つ頭文字（候補者名称かな）を並べ、
''' 各頭文字は nameKey 付きで、「指定しない」は絞り込み無しで KohoList.aspx へ進む。
''' </summary>
Public Class Keypad
    Inherits System.Web.UI.Page

    Private logger As Logger = Nothing
    Private logProcessForm As String = ""

    Private Sub Keypad_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web.Keypad", Title)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称
        logProcessForm = "【" & Title & "】画面"
        ' Postbacks stop here, so the election name, the key list and the display log entry are
        ' built only on the first request.
        If IsPostBack Then Return
        logger.SetUser(Request.UserHostAddress, "")

        'セッション切れチェック。
        If IsNothing(Session(MyConstant.SessionKey.投票者ID)) Then
            ' A missing voter ID aborts the page with an unhandled exception, which reaches
            ' Application_Error.
            Throw New Exception("セッションタイムアウト、もしくは認証エラーが発生しました。最初の画面からやり直してください。")
        End If

        ' Query Stringから選挙IDへ、なければセッションから取得の流れ。
        If Not IsNothing(Request.QueryString.Get(MyConstant.QueryStringKey.選挙ID)) Then
            Session(MyConstant.SessionKey.選挙ID) = Request.QueryString.Get(MyConstant.QueryStringKey.選挙ID)
        End If
        ' Appending an empty string turns a missing session value into an empty ID, and UrlEncode
        ' keeps the ID from breaking the query strings built below.
        Dim senkyoIdParam As String = Server.UrlEncode(Session(MyConstant.SessionKey.選挙ID) & "")

        Dim ds As New DataSet1
        Using db As New MyDataBase
            LtlSenkyoMei.Text = db.Get選挙名称By選挙ID(Session(MyConstant.SessionKey.選挙ID) & "")
        End Using
        Using db As New MyDataBase
            db.Fill候補者MBy選挙ID(ds, Session(MyConstant.SessionKey.選挙ID) & "")
        End Using

        ' 候補者の頭文字（五十音順）
        Dim keys As New List(Of String)
        For Each row In ds.候補者M
            ' TrimEnd drops trailing spaces before the initial is taken. An empty initial is
            ' skipped and a repeated one is kept once, so three names with the same initial give
            ' one key.
            Dim key As String = MyUtility.Get頭文字(row.候補者名称かな.TrimEnd)
            If key <> "" AndAlso Not keys.Contains(key) Then keys.Add(key)
        Next
        ' Ordinal comparison sorts by character code, not by culture rules, so the order does not
        ' depend on the server's culture.
        keys.Sort(StringComparer.Ordinal)

        Dim list As New StringBuilder
        For Each key In keys
            ' Each button links to KohoList.aspx with the election ID and the URL-encoded initial,
            ' and the same initial is used as the button's text.
            list.Append("<li><a href=""KohoList.aspx?" & MyConstant.QueryStringKey.選挙ID & "=" & senkyoIdParam & "&" & MyConstant.QueryStringKey.名前検索キー & "=" & Server.UrlEncode(key) & """ class=""btn"">" & key & "</a></li>")
            list.Append(Environment.NewLine)
        Next
        ' The last button has no name key, so KohoList shows every displayed candidate of the
        ' election.
        list.Append("<li><a href=""KohoList.aspx?" & MyConstant.QueryStringKey.選挙ID & "=" & senkyoIdParam & """ class=""btn"">指定しない</a></li>")
        LtlKeypad.Text = list.ToString

        logger.Log("操作", logProcessForm & "　表示", Session(MyConstant.SessionKey.投票者ID) & "", "")
    End Sub

End Class
