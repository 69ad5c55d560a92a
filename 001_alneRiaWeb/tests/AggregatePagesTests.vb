Imports NPOI.HSSF.UserModel

''' <summary>
''' 開票画面を、配信中のサイト（scripts/start-web.sh）に対して HTTP で確かめる。投票は投票者の画面から行う。
''' 試験の間は正・副・バックアップの選挙コードのフォルダと集計済フォルダを脇に寄せ（集計済フォルダは空で作る）、
''' 終わると試験の会員・投票Ｔ・ファイルを消し、フォルダとシステムＭ・選挙Ｍ・会員Ｍを元に戻す。
''' </summary>
Public Class AggregatePagesTests
    Implements IDisposable

    ''' <summary>
    ''' Password given to every test member and typed by Vote at each member login.
    ''' </summary>
    Private Const Pass As String = "g6pass"
    ''' <summary>
    ''' Six members, one per vote in the largest case. TallyByCandidate zips exactly six candidate
    ''' IDs with them, and Dispose deletes each member's 投票T row.
    ''' </summary>
    Private ReadOnly members As String() = {"g6m1", "g6m2", "g6m3", "g6m4", "g6m5", "g6m6"}
    ''' <summary>
    ''' Copy of システムM, 選挙M and 会員M taken before anything changes. Sys reads settings from it, so
    ''' values set later by a test are not seen. Dispose writes all three tables back from it.
    ''' </summary>
    Private ReadOnly saved As New DataSet1
    ''' <summary>
    ''' Trimmed ID of the first 選挙M row. It is used in the voter URLs, in the 投票T deletion and in
    ''' the name of the recorded-tally file.
    ''' </summary>
    Private ReadOnly senkyo As String
    ''' <summary>
    ''' Filled in a fixed order: 正, 副 and backup roots (予備１～３), then the 集計済 folder, each followed
    ''' by 選挙コード. Tests index it by position: 0 is the 正 folder and 3 is the 集計済 folder.
    ''' </summary>
    Private ReadOnly folders As New List(Of String)

    Public Sub New()
        Using db As New MyDataBase
            db.FillシステムM(saved)
            db.Fill選挙M全件(saved)
            db.Fill会員M(saved)
            ' Starts from the current 会員M rows, so the replacing DeleteInsert keeps the existing
            ' members and adds the six test ones.
            Dim ds As New DataSet1
            db.Fill会員M(ds)
            For Each m In members
                ds.会員M.Add会員MRow(m, Pass, 1, "", "", "")
            Next
            db.DeleteInsert会員M(ds)
        End Using
        ' Takes the first 選挙M row, so the table must hold at least one election, otherwise this
        ' throws.
        Dim r = saved.選挙M(0)
        senkyo = r.選挙ID.TrimEnd()
        ' The order of this array fixes the folder indexes used in the tests.
        For Each root In {r.予備１, r.予備２, r.予備３, Sys("集計済フォルダパス")}
            Dim dir = root & Sys("選挙コード")
            folders.Add(dir)
            ' An existing folder is moved aside rather than deleted, so each test starts empty and
            ' Dispose can move the original back.
            If Directory.Exists(dir) Then Directory.Move(dir, dir & ".g6save")
        Next
        ' 報告書の画面は集計済フォルダを一覧するので、開く前にあること。
        Directory.CreateDirectory(folders(3))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using db As New MyDataBase
            For Each m In members
                ' Removes any vote the tests cast, per member, in the election captured at
                ' construction.
                db.Delete投票T(senkyo, m)
            Next
            ' Replacing the tables from the snapshot also undoes SetSys changes, the extra 補欠選挙
            ' election and the added members.
            db.DeleteInsertシステムM(saved)
            db.DeleteInsert選挙M(saved)
            db.DeleteInsert会員M(saved)
        End Using
        For Each d In folders
            ' The folder the tests wrote is deleted first, because moving the saved copy back
            ' needs its name free.
            If Directory.Exists(d) Then Directory.Delete(d, True)
            If Directory.Exists(d & ".g6save") Then Directory.Move(d & ".g6save", d)
        Next
        ' The site caches システムM per new session: start one so it reads the restored rows.
        Dim c As New SiteClient()
        c.Open("Aggregate/Login.aspx")
    End Sub

    Private Function Sys(name As String) As String
        Return saved.システムM.FindBy項目名(name).値
    End Function

    ' 会員ログイン→選挙一覧のボタン→候補者を選んで投票し、スタート画面に戻る（今日の原本ファイルが書かれる）。
    Private Sub Vote(member As String, koho As String)
        ' Each vote uses a new client, so each has its own cookies and session.
        Dim c As New SiteClient()
        c.Open("Login2.aspx")
        c.Submit("TxtId", member, "TxtPassword", Pass, "BtnLogin", "ログイン")
        ' Posts the hidden field and button that the election list's button would send.
        c.Submit("hdnSetData", "選挙,KohoList.aspx?senkyoId=" & senkyo, "btnClick", "送信")
        ' Choosing a candidate by kohoId must end on Voting.aspx; otherwise the vote was not
        ' taken.
        c.Open("KohoList.aspx?kohoId=" & koho)
        Assert.EndsWith("/Voting.aspx", c.Url)
        c.Open("Default.aspx")
    End Sub

    ' 開票画面にログインしたブラウザ
    Private Function Counter() As SiteClient
        ' A new client per call, so every report is fetched in a fresh admin session.
        Dim c As New SiteClient()
        c.Open("Aggregate/Login.aspx")
        c.Submit("TxtId", Sys("管理者ID"), "TxtPassword", Sys("管理者パスワード"), "BtnLogin", "ログイン")
        Assert.EndsWith("/Aggregate/Menu.aspx", c.Url)
        Return c
    End Function

    ' ダウンロードしたブックのシートごとの行（セルを "|" で繋ぐ）
    Friend Shared Function Book(bytes As Byte()) As Dictionary(Of String, String())
        ' Reads the .xls bytes in memory. Each sheet name maps to its rows, and every row is
        ' joined with "|", for example "1|青木 一郎|2|同数".
        Dim wb As New HSSFWorkbook(New MemoryStream(bytes))
        Dim ret As New Dictionary(Of String, String())
        For i = 0 To wb.NumberOfSheets - 1
            Dim sh = wb.GetSheetAt(i)
            ' Rows absent from the sheet are dropped, so an index such as rows(3) counts only the
            ' rows that exist.
            ret(sh.SheetName) = Enumerable.Range(0, sh.LastRowNum + 1).Select(Function(n) sh.GetRow(n)).Where(Function(row) row IsNot Nothing) _
                .Select(Function(row) String.Join("|", row.Cells.Select(Function(x) x.ToString()))).ToArray()
        Next
        Return ret
    End Function

    ' 報告書の画面でダウンロードを押す（候補者別は隠し iframe の XlsDownloadPage から受け取る）
    Private Function Report(page As String, ParamArray fields() As String) As Dictionary(Of String, String())
        Dim c = Counter()
        c.Open("Aggregate/" & page)
        ' The caller's name/value pairs are followed by the download button, so one post both sets
        ' the options and asks for the file.
        c.Submit(fields.Concat({"BtnDownload", "ダウンロード"}).ToArray())
        ' ReportKoho answers with a script that loads XlsDownloadPage in a hidden iframe. The
        ' client runs no script, so it fetches that page itself in the same session.
        If page = "ReportKoho.aspx" Then
            Assert.Contains("InsertIFrameDownloadPage('XlsDownloadPage.aspx');", c.Html)
            c.Download("Aggregate/XlsDownloadPage.aspx")
        End If
        Assert.Equal("application/msexcel", c.ContentType)
        ' The file name must be 選挙コード, then 投票所コード (left out when "ChkAll" is among the fields),
        ' then 集計結果報告書, anything, then 12 digits and ".xls".
        Assert.Matches("^" & Sys("選挙コード") & If(fields.Contains("ChkAll"), "", Sys("投票所コード")) & "集計結果報告書.*\d{12}\.xls$", c.FileName)
        Return Book(c.Bytes)
    End Function

    <Fact>
    Public Sub PagesWithoutLoginGoToLogin_WrongPasswordRefused_RightOneOpensMenu()
        Dim c As New SiteClient()
        ' Every admin page, opened without logging in, must send the browser to Login.aspx.
        For Each page In {"Menu.aspx", "ReportKoho.aspx", "ReportDaily.aspx", "ReportHourly.aspx"}
            c.Open("Aggregate/" & page)
            Assert.EndsWith("/Aggregate/Login.aspx", c.Url)
        Next
        ' A wrong password keeps the client on the login page with the failure message.
        c.Submit("TxtId", Sys("管理者ID"), "TxtPassword", "wrong", "BtnLogin", "ログイン")
        Assert.EndsWith("/Aggregate/Login.aspx", c.Url)
        Assert.Contains("認証に失敗しました。", c.Html)
        c.Submit("TxtId", Sys("管理者ID"), "TxtPassword", Sys("管理者パスワード"), "BtnLogin", "ログイン")
        Assert.EndsWith("/Aggregate/Menu.aspx", c.Url)
    End Sub

    <Fact>
    Public Sub MenuOpensReportsOnlyWithTheDatesOriginalFile_LogoutReturnsToLogin()
        Dim c = Counter()
        ' Before any vote today there is no 原本 file for the calendar date, so the menu stays put
        ' and raises an alert.
        c.Submit("__EVENTTARGET", "btnRep1")
        Assert.EndsWith("/Aggregate/Menu.aspx", c.Url)
        Assert.Contains("alert('カレンダーの日付で設定した原本ファイルは見つかりませんでした。');", c.Html)

        ' One vote writes today's 原本 file. A fresh login then shows today's date in the date box.
        Vote(members(0), "001")
        c = Counter()
        Assert.Contains("value=""" & Date.Now.ToString("yyyy/MM/dd") & """", c.Html)
        ' Each menu button leads to its own report page once the 原本 file exists.
        For Each p In {("btnRep1", "ReportKoho.aspx"), ("btnRep2", "ReportDaily.aspx"), ("btnRep3", "ReportHourly.aspx")}
            c.Open("Aggregate/Menu.aspx")
            c.Submit("__EVENTTARGET", p.Item1)
            Assert.EndsWith("/Aggregate/" & p.Item2, c.Url)
        Next
        c.Open("Aggregate/Menu.aspx")
        ' A date with no 原本 file is refused even though today's file exists.
        c.Submit("__EVENTTARGET", "btnRep2", "txtDate", "2000/01/01")
        Assert.EndsWith("/Aggregate/Menu.aspx", c.Url)
        Assert.Contains("原本ファイルは見つかりませんでした", c.Html)

        c.Submit("BtnLogout", "ログアウト")
        Assert.EndsWith("/Aggregate/Login.aspx", c.Url)
        ' After logout the menu again redirects to login, so the session no longer counts as
        ' logged in.
        c.Open("Aggregate/Menu.aspx")
        Assert.EndsWith("/Aggregate/Login.aspx", c.Url)
    End Sub

    <Fact>
    Public Sub OneElection_VoteWithoutTheListsButton_StartPageSavesOriginalInEachRoot_AndItIsCounted()
        ' Logged in before the vote. The later btnRep1 post re-posts this menu page, and the file
        ' check happens at that post.
        Dim c = Counter()
        ' With one election SenkyoList forwards by itself (its onload) to the candidate list: no button post.
        Dim v As New SiteClient()
        v.Open("Login2.aspx")
        v.Submit("TxtId", members(0), "TxtPassword", Pass, "BtnLogin", "ログイン")
        ' The quotes arrive HTML-encoded. Because the client runs no script, the next line opens
        ' the forwarded URL itself.
        Assert.Contains("location.replace(&quot;KohoList.aspx?senkyoId=" & senkyo & "&quot;)", v.Html)
        v.Open("KohoList.aspx?senkyoId=" & senkyo)
        v.Open("KohoList.aspx?kohoId=002")
        v.Open("Default.aspx")
        ' Take(3) covers the 正, 副 and backup folders. Each must hold today's 原本 file with the vote
        ' for candidate 002.
        For Each d In folders.Take(3)
            Assert.Contains(",002,佐藤 花子,", File.ReadAllText(Path.Combine(d, Date.Now.ToString("yyyyMMdd"), MyConstant.Txt原本 & ".txt")))
        Next
        c.Submit("__EVENTTARGET", "btnRep1")
        Assert.EndsWith("/Aggregate/ReportKoho.aspx", c.Url)
        ' Each sheet is named after its election, and 佐藤 花子 is rank 1 with 1 vote.
        Assert.Contains("1|佐藤 花子|1", Report("ReportKoho.aspx")(saved.選挙M(0).選挙名称))
    End Sub

    <Fact>
    Public Sub TallyByCandidate_RankedWithTiesOrInFilingOrder_OneSheetPerElection_RecordedAndAskedAgain()
        Using db As New MyDataBase
            Dim ds As New DataSet1
            db.Fill選挙M全件(ds)
            ' A second election is added so the book has two sheets; Dispose puts 選挙M back.
            ds.選挙M.Add選挙MRow("g6", "補欠選挙", 1, 99, 1, 1, "", "", "")
            db.DeleteInsert選挙M(ds)
        End Using
        ' Pairs m1→001, m2→002, m3→001, m4→002, m5→003 and m6→blank. That makes 001 and 002 two
        ' votes each, 003 one, blank one, and six in total.
        For Each v In {"001", "002", "001", "002", "003", MyConstant.白票ID}.Zip(members, Function(k, m) (k, m))
            Vote(v.m, v.k)
        Next

        Dim b = Report("ReportKoho.aspx")
        Assert.Equal({saved.選挙M(0).選挙名称, "補欠選挙"}, b.Keys)
        Dim rows = b(saved.選挙M(0).選挙名称)
        Assert.Equal("投票所コード|" & Sys("投票所コード"), rows(3))
        ' 001 and 002 tie at 2; both are marked 同数 and are ranked 1 and 2 in filing order. The
        ' blank row has no rank.
        Assert.Equal({"順位|候補者名称|投票数|備考", "1|青木 一郎|2|同数", "2|佐藤 花子|2|同数", "3|山本 健|1", "|白票|1", "|合計|6"}, rows.Skip(6))
        ' An election with no votes still gets a sheet, with the heading and one empty row.
        Assert.Equal({"順位|候補者名称|投票数|備考", "||"}, b("補欠選挙").Skip(6))
        ' The tally is recorded: the count of files read, and the next visit asks before counting again.
        Dim rec = Directory.GetFiles(folders(3))
        ' The single file in the 集計済 folder holds "6", the number of vote files read.
        Assert.Equal({"6"}, rec.Select(Function(f) File.ReadAllText(f)))
        Assert.StartsWith(senkyo & "_" & Sys("投票所コード") & "_", Path.GetFileName(rec(0)))
        Dim c = Counter()
        c.Open("Aggregate/ReportKoho.aspx")
        ' After a recorded tally, the download button asks for confirmation before counting again.
        Assert.Contains("return confirm(&#39;一度集計していますが再集計しますか？&#39;);", c.Html)

        ' Order set to Chk_O2 lists by 届出番号 instead of rank and drops the tie remarks.
        rows = Report("ReportKoho.aspx", "Order", "Chk_O2")(saved.選挙M(0).選挙名称)
        Assert.Equal({"届出番号|候補者名称|投票数|備考", "001|青木 一郎|2", "002|佐藤 花子|2", "003|山本 健|1", "|白票|1", "|合計|6"}, rows.Skip(6))
    End Sub

    <Fact>
    Public Sub ChkAll_CountsEveryPollingPlace_WithoutItOnlyThisOne()
        ' Casts the first vote under polling place 0002.
        SetSys("投票所コード", "0002")
        Vote(members(0), "003")
        ' Sys reads the snapshot taken before SetSys ran, so this passes the original 投票所コード back.
        ' Only the first vote is cast under 0002.
        SetSys("投票所コード", Sys("投票所コード"))
        Vote(members(1), "001")

        ' Without ChkAll only this place's vote for 001 counts: total 1.
        Dim rows = Report("ReportKoho.aspx")(saved.選挙M(0).選挙名称)
        Assert.Equal({"1|青木 一郎|1", "2|佐藤 花子|0", "3|山本 健|0", "|白票|0", "|合計|1"}, rows.Skip(7))
        ' With ChkAll both places count, so 青木 and 山本 tie at 1, and 佐藤 is third with 0.
        rows = Report("ReportKoho.aspx", "ChkAll", "on")(saved.選挙M(0).選挙名称)
        ' A report over all places does not print this place's code in its fourth row.
        Assert.DoesNotContain(Sys("投票所コード"), rows(3))
        Assert.Equal({"1|青木 一郎|1|同数", "2|山本 健|1|同数", "3|佐藤 花子|0", "|白票|0", "|合計|2"}, rows.Skip(7))
        rows = Report("ReportDaily.aspx", "ChkAll", "on")(saved.選挙M(0).選挙名称)
        Assert.Equal("合計|2", rows.Last())
    End Sub

    ' Two votes, the first moved back to 2020/01/02 09:15 in its 正 file (counting reads the 正 root only).
    Private Function TwoVotesOnTwoDays() As String
        Vote(members(0), "001")
        Vote(members(1), MyConstant.白票ID)
        ' Searches only the 正 folder, because counting reads that root alone.
        Dim files = Directory.GetFiles(folders(0), "*.txt", SearchOption.AllDirectories)
        Dim first = files.Single(Function(f) f.EndsWith("_" & members(0) & ".txt"))
        ' Keeps the first five comma fields and replaces the sixth, the vote time, with the fixed
        ' earlier timestamp.
        File.WriteAllText(first, String.Join(",", File.ReadAllText(first).Split(","c).Take(5)) & ",2020/01/02 09:15:00")
        ' Returns the second vote's time field. Later tests cut the day from characters 0 to 9 and
        ' the hour from characters 11 to 12.
        Return File.ReadAllText(files.Single(Function(f) f.EndsWith("_" & members(1) & ".txt"))).Trim().Split(","c)(5)
    End Function

    <Fact>
    Public Sub DailyTally_VotesPerDayWithTotal()
        Dim t = TwoVotesOnTwoDays()
        Dim rows = Report("ReportDaily.aspx")(saved.選挙M(0).選挙名称)
        ' One row per day, the earlier day first, then the total of both.
        Assert.Equal({"2020/01/02|1", t.Substring(0, 10) & "|1", "合計|2"}, rows.Skip(7))
    End Sub

    <Fact>
    Public Sub HourlyTally_VotesPerHourWithTotal()
        Dim t = TwoVotesOnTwoDays()
        ' For a time field ending in " 14:05:33", hh is "14" and the expected row ends "
        ' 14:00-14:59|1".
        Dim hh = t.Substring(11, 2)
        Dim rows = Report("ReportHourly.aspx")(saved.選挙M(0).選挙名称)
        Assert.Equal({"2020/01/02 09:00-09:59|1", t.Substring(0, 10) & " " & hh & ":00-" & hh & ":59|1", "合計|2"}, rows.Skip(7))
    End Sub

End Class
