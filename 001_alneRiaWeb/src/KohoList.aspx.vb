Imports System.Text

''' <summary>
''' 候補者一覧（一覧表示パターン 1・4。5 のルーペ型は KohoListLoupe.aspx が同じクラスを拡大表示で使う）。
''' 選挙の表示候補者を seitoKey（政党ID、all か無しは全員）または nameKey（候補者名称かなの頭文字）で絞り、
''' 白票と共に並べる。選ばれた kohoId を Session("_候補者ID") に入れて Voting.aspx へ進む。
''' </summary>
Public Class KohoList
    Inherits System.Web.UI.Page

    Private logger As Logger = Nothing
    Private logProcessForm As String = ""

    Private Sub KohoList_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web.KohoList", Title)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称
        logProcessForm = "【" & Title & "】画面"
        ' Postbacks return here, so the selection check, the list and the log entry run only on
        ' GET requests such as the candidate links.
        If IsPostBack Then Return
        logger.SetUser(Request.UserHostAddress, "")

        'セッション切れチェック。
        If IsNothing(Session(MyConstant.SessionKey.投票者ID)) Then
            Throw New Exception("セッションタイムアウト、もしくは認証エラーが発生しました。最初の画面からやり直してください。")
        End If

        ' Query Stringから選挙IDへ、なければセッションから取得の流れ。
        If Not IsNothing(Request.QueryString.Get(MyConstant.QueryStringKey.選挙ID)) Then
            Session(MyConstant.SessionKey.選挙ID) = Request.QueryString.Get(MyConstant.QueryStringKey.選挙ID)
        End If
        ' Appending an empty string turns a missing session value into an empty ID, which the
        ' check below treats as no election.
        Dim senkyoId As String = Session(MyConstant.SessionKey.選挙ID) & ""
        ' 選挙一覧を経ない（1件の選挙）ときも、SenkyoList.btnClick_Click と同じく選挙を引き渡し、原本ファイルを保存させる。
        If senkyoId <> "" Then
            ' KanriFlg False marks the voter path, while the admin and aggregate menus set it
            ' True.
            MyProperty.mSenkyoID = senkyoId
            MyProperty.KanriFlg = False
        End If
        ' Each query value becomes an empty string when absent, so the checks below compare with
        ' an empty string rather than Nothing.
        Dim seitoKey As String = Request.QueryString.Get(MyConstant.QueryStringKey.政党検索キー) & ""
        Dim nameKey As String = Request.QueryString.Get(MyConstant.QueryStringKey.名前検索キー) & ""
        Dim kohoId As String = Request.QueryString.Get(MyConstant.QueryStringKey.候補者ID) & ""

        Dim ds As New DataSet1
        Using db As New MyDataBase
            LtlSenkyoMei.Text = db.Get選挙名称By選挙ID(senkyoId)
        End Using
        Using db As New MyDataBase
            db.Fill候補者MBy選挙ID(ds, senkyoId)
        End Using

        ' 候補者（または白票）が選ばれたら投票へ。
        If kohoId = MyConstant.白票ID OrElse (kohoId <> "" AndAlso ds.候補者M.Any(Function(r) r.候補者ID.TrimEnd = kohoId)) Then
            ' Reached only for the blank-vote ID or an ID that equals a displayed candidate of
            ' this election after trimming. Any other kohoId falls through, and the list is shown
            ' again.
            Session(MyConstant.SessionKey.候補者ID) = kohoId
            logger.Log("操作", logProcessForm & "　[" & kohoId & "]選択", Session(MyConstant.SessionKey.投票者ID) & "", "")
            ' Redirect ends the response, so no list is built once a candidate is chosen.
            Response.Redirect("Voting.aspx")
        End If

        ' 候補者リストを生成する（選択はこのページ自身へ kohoId 付きで戻る）。
        Dim page As String = System.IO.Path.GetFileName(Request.Path)
        ' The page name comes from the request path, so any .aspx page that runs this class links
        ' back to itself.
        Dim list As New StringBuilder
        For Each row In ds.候補者M
            ' An empty seitoKey or "all" keeps every party. Otherwise the trimmed party ID must
            ' equal the key exactly.
            If seitoKey <> "" AndAlso seitoKey <> "all" AndAlso row.政党ID.TrimEnd <> seitoKey Then Continue For
            ' nameKey is compared with the same Get頭文字 result that Keypad puts in its links, so a
            ' key from Keypad picks exactly the names that produced it.
            If nameKey <> "" AndAlso MyUtility.Get頭文字(row.候補者名称かな.TrimEnd) <> nameKey Then Continue For
            ' An empty file name gives no image; otherwise the candidate image folder is put in
            ' front of the trimmed name.
            Dim img As String = If(row.画像ファイル名.TrimEnd = "", "", MyConstant.候補者画像フォルダ & row.画像ファイル名.TrimEnd)
            list.Append(GetListItem(page, row.候補者ID.TrimEnd, img, row.候補者名称))
        Next
        ' The blank-vote entry is added last, whatever the party or name filters.
        list.Append(GetListItem(page, MyConstant.白票ID, MyConstant.白票画像パス, MyConstant.白票名称))
        LtlKohoList.Text = list.ToString

        logger.Log("操作", logProcessForm & "　表示", Session(MyConstant.SessionKey.投票者ID) & "", "")
    End Sub

    ''' <summary>
    ''' Builds one list item. The ID is URL-encoded into the link and the name is HTML-encoded. The
    ''' img tag is left out when img is empty, and otherwise img goes into src as given.
    ''' </summary>
    Private Function GetListItem(ByVal page As String, ByVal kohoId As String, ByVal img As String, ByVal name As String) As String
        Dim item As New StringBuilder
        item.Append("<li class=""person"">")
        item.Append("<a href=""" & page & "?" & MyConstant.QueryStringKey.候補者ID & "=" & Server.UrlEncode(kohoId) & """>")
        If img <> "" Then item.Append("<img src=""" & img & """ alt="""">")
        item.Append("<span>" & Server.HtmlEncode(name) & "</span>")
        item.Append("</a></li>")
        item.Append(Environment.NewLine)
        Return item.ToString
    End Function

End Class
