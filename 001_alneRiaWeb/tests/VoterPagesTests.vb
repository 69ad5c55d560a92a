Imports System.Configuration
Imports System.Data.SqlClient

''' <summary>
''' 投票者の画面を、配信中のサイト（scripts/start-web.sh）に対して HTTP で確かめる。
''' 試験用の会員と投票券を足し、終わるとそれらと投票Ｔ・投票ファイル・システムＭ・選挙Ｍを元に戻す。
''' </summary>
Public Class VoterPagesTests
    Implements IDisposable

    ''' <summary>
    ''' Test voter credentials and ticket number. Dispose removes vote rows and vote files under
    ''' both Member and Ticket, because a member's vote is stored under its user ID and a barcode
    ''' voter's vote under its ticket number.
    ''' </summary>
    Private Const Member As String = "h5member", Pass As String = "h5pass", Ticket As String = "9990001"
    ''' <summary>
    ''' Snapshot of システムM, 選挙M and 会員M, taken before the test member is added. Dispose writes it
    ''' back, and Sys and VoteFiles read from it, so later SetSys calls do not show through.
    ''' </summary>
    Private ReadOnly saved As New DataSet1
    ''' <summary>
    ''' Trimmed 選挙ID of the first 選挙M row; every test votes in this election.
    ''' </summary>
    Private ReadOnly senkyo As String

    ''' <summary>
    ''' xUnit creates a new instance for each test, so this runs before every test and Dispose runs
    ''' after it; each test therefore starts from the same data.
    ''' </summary>
    Public Sub New()
        Using db As New MyDataBase
            ' The snapshot is filled before the member is added, so the copy that Dispose writes
            ' back does not contain the test member.
            db.FillシステムM(saved)
            db.Fill選挙M全件(saved)
            db.Fill会員M(saved)
            ' A separate set holds the current members plus the test one (投票数 1), which leaves
            ' saved untouched.
            Dim ds As New DataSet1
            db.Fill会員M(ds)
            ds.会員M.Add会員MRow(Member, Pass, 1, "", "", "")
            db.DeleteInsert会員M(ds)
            ' The ticket is inserted under the polling place from システムM. The barcode built in the
            ' tests (選挙コード, then 投票所コード, then Ticket) therefore matches it.
            db.Insert投票券T(Ticket, 1, 1, DateTime.Now, Sys("投票所コード"), "", "")
        End Using
        ' TrimEnd drops trailing spaces from the stored ID so it matches URLs and vote-file lines.
        ' An empty 選挙M makes this index throw.
        senkyo = saved.選挙M(0).選挙ID.TrimEnd()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using db As New MyDataBase
            ' Deletes the vote under both identities: member votes use the user ID as the ticket
            ' number, and barcode votes use Ticket.
            For Each id In {Member, Ticket}
                db.Delete投票T(senkyo, id)
            Next
            ' Writing the snapshot back undoes SetSys changes, the 一覧表示パターン edits of the barcode
            ' test, and the added member.
            db.DeleteInsertシステムM(saved)
            db.DeleteInsert選挙M(saved)
            db.DeleteInsert会員M(saved)
        End Using
        ' Removes the ticket inserted by the constructor with a parameterized DELETE on the
        ' alneRiaDbConnection connection string.
        Using con As New SqlConnection(ConfigurationManager.ConnectionStrings("alneRiaDbConnection").ConnectionString),
              cmd As New SqlCommand("DELETE FROM 投票券T WHERE 投票券番号 = @no", con)
            cmd.Parameters.AddWithValue("@no", Ticket)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
        ' Only files named *_h5member.txt or *_9990001.txt are matched, so vote files of other
        ' voters stay.
        For Each f In VoteFiles()
            File.Delete(f)
        Next
    End Sub

    ''' <summary>
    ''' Reads the snapshot, not the database. After SetSys("インターネット投票型フラグ", "0") it still returns
    ''' the value from construction time, and an unknown name throws on the Nothing row.
    ''' </summary>
    Private Function Sys(name As String) As String
        Return saved.システムM.FindBy項目名(name).値
    End Function

    ' 正・副・バックアップに置かれた試験用投票者の投票ファイル
    Private Function VoteFiles() As List(Of String)
        ' The roots are 予備１ to 予備３ of the first election. Each root is joined with 選挙コード and
        ' searched in every subfolder.
        Dim r = saved.選挙M(0)
        Dim list As New List(Of String)
        For Each root In {r.予備１, r.予備２, r.予備３}
            Dim dir = Path.Combine(root, Sys("選挙コード"))
            ' A root folder that does not exist yet adds nothing, so before any vote the list is
            ' empty.
            If Directory.Exists(dir) Then
                ' Each vote writes one file under each root, so a single vote yields three entries
                ' here.
                list.AddRange(Directory.GetFiles(dir, "*_" & Member & ".txt", SearchOption.AllDirectories))
                list.AddRange(Directory.GetFiles(dir, "*_" & Ticket & ".txt", SearchOption.AllDirectories))
            End If
        Next
        Return list
    End Function

    ' 会員ログイン（Login2）を済ませたブラウザ
    Private Function Voter() As SiteClient
        ' Each call logs in on a new client. After the post the client is on SenkyoList.aspx, as
        ' MemberLogin_WrongPasswordShowsMessage_RightOneOpensElectionList checks.
        Dim c As New SiteClient()
        c.Open("Login2.aspx")
        c.Submit("TxtId", Member, "TxtPassword", Pass, "BtnLogin", "ログイン")
        Return c
    End Function

    <Fact>
    Public Sub StartPage_InternetTypeStartsLogin2_OnSiteTypeMovesToLogin1()
        ' Relies on the database starting in the internet type: the start page shows that message,
        ' and its button leads to Login2.aspx.
        Dim c As New SiteClient()
        c.Open("Default.aspx")
        Assert.Contains(Sys("メッセージ.Default.インターネット型"), c.Html)
        ' Posting __EVENTTARGET imitates the ASP.NET postback sent by clicking btnLogin.
        c.Submit("__EVENTTARGET", "btnLogin")
        Assert.EndsWith("/Login2.aspx", c.Url)

        SetSys("インターネット投票型フラグ", "0")
        c = New SiteClient()
        c.Open("Default.aspx")
        Assert.Contains(Sys("メッセージ.Default.開始処理中"), c.Html)
        Assert.DoesNotContain("btnLogin", c.Html)
        ' In the on-site type the start page redirects by script; the quotes appear HTML-encoded
        ' in the markup.
        Assert.Contains("location.replace(&quot;Login1.aspx&quot;)", c.Html)
    End Sub

    <Fact>
    Public Sub TicketBarcode_OpensThePageOfTheListPattern_WrongTicketShowsMessage()
        ' Barcode login belongs to the on-site type, so the flag is switched first.
        SetSys("インターネット投票型フラグ", "0")
        ' Each pair maps a 一覧表示パターン value to the page the barcode must open: 1 KohoList, 2
        ' SeitoList, 3 Keypad.
        For Each p In {(1, "KohoList.aspx"), (2, "SeitoList.aspx"), (3, "Keypad.aspx")}
            Using db As New MyDataBase
                Dim ds As New DataSet1
                db.Fill選挙M全件(ds)
                ds.選挙M(0).一覧表示パターン = p.Item1
                db.DeleteInsert選挙M(ds)
            End Using
            Dim c As New SiteClient()
            c.Open("Login1.aspx")
            ' The barcode is 選挙コード, 投票所コード and the ticket number joined with nothing between them.
            c.Submit("TxtBarcode", Sys("選挙コード") & Sys("投票所コード") & Ticket)
            Assert.EndsWith("/" & p.Item2 & "?senkyoId=" & senkyo, c.Url)
        Next
        Dim w As New SiteClient()
        w.Open("Login1.aspx")
        ' 9990002 was never inserted, so the login stays on Login1 and shows the match-error
        ' message.
        w.Submit("TxtBarcode", Sys("選挙コード") & Sys("投票所コード") & "9990002")
        Assert.EndsWith("/Login1.aspx", w.Url)
        Assert.Contains(Sys("メッセージ.Login.照合エラー"), w.Html)
    End Sub

    <Fact>
    Public Sub MemberLogin_WrongPasswordShowsMessage_RightOneOpensElectionList()
        Dim c As New SiteClient()
        c.Open("Login2.aspx")
        c.Submit("TxtId", Member, "TxtPassword", "wrong", "BtnLogin", "ログイン")
        Assert.EndsWith("/Login2.aspx", c.Url)
        Assert.Contains(Sys("メッセージ.Login2.認証エラー"), c.Html)
        ' The right password is sent on the same client after the failed attempt, so recovery from
        ' a failure is covered too.
        c.Submit("TxtId", Member, "TxtPassword", Pass, "BtnLogin", "ログイン")
        Assert.EndsWith("/SenkyoList.aspx", c.Url)
    End Sub

    <Fact>
    Public Sub ElectionList_LinksTheElection_AndItsButtonPostIsFollowed()
        Dim c = Voter()
        Dim target = "KohoList.aspx?senkyoId=" & senkyo
        ' Expects this exact anchor markup, including attribute order and the btn class, with the
        ' election name as its text.
        Assert.Contains("<a href=""" & target & """ class=""btn"">" & saved.選挙M(0).選挙名称 & "</a>", c.Html)
        ' What js/btnclick.js posts when the voter clicks the election's button.
        c.Submit("hdnSetData", saved.選挙M(0).選挙名称 & "," & target, "btnClick", "送信")
        ' The hdnSetData value has the form "name,url"; the page redirects to the url part.
        Assert.EndsWith("/" & target, c.Url)
    End Sub

    <Fact>
    Public Sub PartyList_LinksEachPartyWithCandidates()
        Dim c = Voter()
        c.Open("SeitoList.aspx?senkyoId=" & senkyo)
        Assert.Contains(saved.選挙M(0).選挙名称, c.Html)
        ' The party with key 01 must appear as a link that narrows KohoList to that party.
        Assert.Contains("KohoList.aspx?senkyoId=" & senkyo & "&seitoKey=01", c.Html)
        Assert.Contains("みらい市民党", c.Html)
        Assert.Contains("seitoKey=all"" class=""btn"">指定しない", c.Html)
    End Sub

    <Fact>
    Public Sub CandidateChoice_NarrowsByPartyAndInitial_KeypadListsInitials()
        Dim c = Voter()
        Dim names = {"青木 一郎", "佐藤 花子", "山本 健"}
        ' seitoKey=all lists every candidate plus the blank-ballot link.
        c.Open("KohoList.aspx?senkyoId=" & senkyo & "&seitoKey=all")
        Assert.All(names, Sub(n) Assert.Contains(n, c.Html))
        Assert.Contains("KohoList.aspx?kohoId=blank"">", c.Html)
        ' An unmatched party key hides all three names but still offers the blank ballot.
        c.Open("KohoList.aspx?senkyoId=" & senkyo & "&seitoKey=99")
        Assert.All(names, Sub(n) Assert.DoesNotContain(n, c.Html))
        Assert.Contains(MyConstant.白票名称, c.Html)
        c.Open("KohoList.aspx?senkyoId=" & senkyo & "&nameKey=" & Uri.EscapeDataString("さ"))
        ' nameKey さ keeps only the second name, so the result is {False, True, False}.
        Assert.Equal({False, True, False}, names.Select(Function(n) c.Html.Contains(n)))

        c.Open("Keypad.aspx?senkyoId=" & senkyo)
        ' Collects the text of every btn anchor in page order. あ, さ and や are the initials of the
        ' three names above.
        Dim keys = Text.RegularExpressions.Regex.Matches(c.Html, "class=""btn"">([^<]*)</a>").Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value)
        Assert.Equal({"あ", "さ", "や", "指定しない"}, keys)

        c.Open("KohoListLoupe.aspx?senkyoId=" & senkyo)
        Assert.Contains("KohoListLoupe.aspx?kohoId=001", c.Html)
    End Sub

    <Fact>
    Public Sub VoteIsStoredInTableAndThreeFiles_VotedShowsCandidate_StartPageSavesOriginal()
        Dim c = Voter()
        ' The election is chosen on SenkyoList first, because the later start-page visit depends
        ' on that choice.
        c.Submit("hdnSetData", "選挙,KohoList.aspx?senkyoId=" & senkyo, "btnClick", "送信")
        ' Opening KohoList with kohoId casts the vote and redirects to Voting.aspx, which links on
        ' to Voted.aspx.
        c.Open("KohoList.aspx?kohoId=002")
        Assert.EndsWith("/Voting.aspx", c.Url)
        Assert.Contains("Voted.aspx", c.Html)
        Dim ds As New DataSet1
        Using db As New MyDataBase
            ' The member's vote row is looked up with the user ID in place of the ticket number.
            db.Fill投票TBy選挙ID投票券番号(ds, senkyo, Member)
        End Using
        Assert.Equal(1, ds.投票T.Rows.Count)
        Assert.Equal(1, ds.投票T(0).インターネット投票フラグ)
        Dim files = VoteFiles()
        Assert.Equal(3, files.Count)
        ' Each file begins with election ID, election name, candidate ID, candidate name and flag
        ' 1, separated by commas.
        Assert.All(files, Sub(f) Assert.StartsWith(senkyo & ",サンプル市長選挙,002,佐藤 花子,1,", File.ReadAllText(f)))

        c.Open("Voted.aspx")
        Assert.Contains("佐藤 花子", c.Html)
        Assert.Contains("みらい市民党", c.Html)

        ' The election chosen on SenkyoList makes the start page rewrite today's 原本ファイル.
        c.Open("Default.aspx")
        ' The 原本 file sits in the same folder as the first vote file.
        Dim original = Path.Combine(Path.GetDirectoryName(files(0)), MyConstant.Txt原本 & ".txt")
        Assert.Contains(",002,佐藤 花子,", File.ReadAllText(original))
    End Sub

    <Fact>
    Public Sub BlankBallot_IsStoredAsBlank_VotedShowsBlankPaper()
        Dim c = Voter()
        ' A blank vote puts blank and 白票 into the candidate fields of every file.
        c.Open("KohoList.aspx?senkyoId=" & senkyo & "&kohoId=" & MyConstant.白票ID)
        Assert.EndsWith("/Voting.aspx", c.Url)
        Assert.All(VoteFiles(), Sub(f) Assert.Contains(",blank,白票,", File.ReadAllText(f)))
        c.Open("Voted.aspx")
        Assert.Contains(MyConstant.白票単票文字, c.Html)
        Assert.Contains(MyConstant.白票画像パス, c.Html)
        c.Open(MyConstant.白票画像パス)
        Assert.Equal(200, c.Status)
        Assert.Equal("image/png", c.ContentType)
    End Sub

    <Fact>
    Public Sub SecondVote_GoesToErrorVoteWithDoubleVoteText_AdminPasswordShowsButtons()
        Dim c = Voter()
        ' Voting again in the same election, for 003, is refused.
        c.Open("KohoList.aspx?senkyoId=" & senkyo & "&kohoId=001")
        c.Open("KohoList.aspx?senkyoId=" & senkyo & "&kohoId=003")
        Assert.Contains("/ErrorVote.aspx", c.Url)
        Assert.Contains("投票済みの選挙に２重投票しようとしました。", c.Html)
        Assert.Contains(Sys("メッセージ.Error.エラー時インターネット型"), c.Html)
        ' Every file still holds 001, so the refused vote changed nothing.
        Assert.All(VoteFiles(), Sub(f) Assert.Contains(",001,", File.ReadAllText(f)))
        c.Submit("TxtPassword", "wrong")
        Assert.DoesNotContain("元の画面へ", c.Html)
        ' Only the admin password from システムM reveals the buttons that the wrong one left hidden.
        c.Submit("TxtPassword", Sys("管理者パスワード"))
        Assert.Contains("元の画面へ", c.Html)
        Assert.Contains("<a href=""Default.aspx"" class=""btn"">最初の画面へ</a>", c.Html)
    End Sub

    <Fact>
    Public Sub Complete_TellsContinueBeforeTheLastVote_AndAllVotedAfterIt()
        Dim c = Voter()
        c.Open("Complete.aspx")
        ' Before any vote the continue message is shown, formatted with "3"; after the vote, the
        ' end message with the same argument.
        Assert.Contains(String.Format(Sys("メッセージ.Complete.投票継続"), "3"), c.Html)
        c.Open("KohoList.aspx?senkyoId=" & senkyo & "&kohoId=001")
        c.Open("Complete.aspx")
        Assert.Contains(String.Format(Sys("メッセージ.Complete.投票終了"), "3"), c.Html)
        ' The voter is signed off: the election list now needs a new login.
        c.Open("SenkyoList.aspx")
        Assert.Contains("/Error.aspx", c.Url)
    End Sub

    <Fact>
    Public Sub PageWithoutSession_ShowsErrorPageMessage_AdminPasswordShowsButtons()
        Dim c As New SiteClient()
        c.Open("Default.aspx")
        ' Opening SenkyoList without logging in ends on Error.aspx with the internet-type message.
        c.Open("SenkyoList.aspx")
        Assert.Contains("/Error.aspx", c.Url)
        Assert.Contains(Sys("メッセージ.Error.エラー時インターネット型"), c.Html)

        SetSys("インターネット投票型フラグ", "0")
        c = New SiteClient()
        c.Open("Login1.aspx")
        ' In the on-site type, opening KohoList without a barcode login also goes to Error.aspx,
        ' this time with the on-site message.
        c.Open("KohoList.aspx?senkyoId=" & senkyo)
        Assert.Contains("/Error.aspx", c.Url)
        Assert.Contains(Sys("メッセージ.Error.エラー時来場型"), c.Html)
        c.Submit("TxtPassword", "wrong")
        Assert.DoesNotContain("最初の画面へ", c.Html)
        c.Submit("TxtPassword", Sys("管理者パスワード"))
        Assert.Contains("元の画面へ", c.Html)
        ' Once the admin password is accepted, the 最初の画面へ button post returns to the start page.
        c.Submit("hdnSetData", "最初の画面へ,Default.aspx", "btnClick", "送信")
        Assert.EndsWith("/Default.aspx", c.Url)
    End Sub

End Class
