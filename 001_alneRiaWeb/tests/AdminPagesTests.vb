Imports System.Configuration
Imports System.Data.SqlClient
Imports NPOI.HSSF.UserModel

''' <summary>
''' 管理画面を、配信中のサイト（scripts/start-web.sh）に対して HTTP で確かめる。
''' 試験の間は正・副・バックアップの選挙コードのフォルダを脇に寄せ、終わると全テーブルとフォルダを元に戻す。
''' </summary>
Public Class AdminPagesTests
    Implements IDisposable

    ''' <summary>
    ''' The eight tables snapshotted before each test and rewritten from the snapshot afterwards.
    ''' </summary>
    Private Shared ReadOnly Tables As String() = {"システムM", "選挙M", "政党M", "候補者M", "会員M", "投票所M", "投票券T", "投票T"}
    ''' <summary>
    ''' Sys and Master read this snapshot, so they still give pre-test values after a test deletes
    ''' or changes rows.
    ''' </summary>
    Private ReadOnly saved As New Dictionary(Of String, DataTable)
    ''' <summary>
    ''' The three 選挙コード folders in the order 正, 副, バックアップ; PutFile uses index 0.
    ''' </summary>
    Private ReadOnly folders As New List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance per test, so this constructor and Dispose wrap each test.
    ''' </summary>
    Public Sub New()
        For Each t In Tables
            saved(t) = Query("SELECT * FROM " & t)
        Next
        ' Root plus code, the same concatenation MyFile.Get選挙フォルダ uses.
        For Each root In {Master("予備１"), Master("予備２"), Master("予備３")}
            Dim dir = root & Sys("選挙コード")
            folders.Add(dir)
            ' Existing folders are moved aside so each test starts without vote files; missing
            ' ones are simply absent.
            If Directory.Exists(dir) Then Directory.Move(dir, dir & ".a6save")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t In Tables
            ' Each table is emptied and refilled row by row; the INSERT lists no columns, so it
            ' relies on the snapshot's column order.
            Exec("DELETE FROM " & t)
            For Each r As DataRow In saved(t).Rows
                ' The indexed Select builds @p0, @p1, … in the same order Run names the
                ' parameters.
                Exec("INSERT INTO " & t & " VALUES(" & String.Join(", ", r.ItemArray.Select(Function(v, i) "@p" & i)) & ")", r.ItemArray)
            Next
        Next
        For Each d In folders
            ' The test's folder is removed first so the saved one can be moved back to the same
            ' path.
            If Directory.Exists(d) Then Directory.Delete(d, True)
            If Directory.Exists(d & ".a6save") Then Directory.Move(d & ".a6save", d)
        Next
        ' The site caches システムM per new session: start one so it reads the restored rows.
        Dim c As New SiteClient()
        c.Open("Admin/Login.aspx")
    End Sub

    Private Function Sys(name As String) As String
        ' DataTable.Select with a quoted filter; throws if the snapshot has no row for the name.
        Return saved("システムM").Select("項目名 = '" & name & "'")(0)("値").ToString()
    End Function

    Private Function Master(column As String) As String
        Return saved("選挙M").Rows(0)(column).ToString()
    End Function

    Private Shared Function Query(sql As String, ParamArray values() As Object) As DataTable
        Dim dt As New DataTable
        ' Load reads all rows before Run's Using closes the connection.
        Run(sql, values, Sub(cmd) dt.Load(cmd.ExecuteReader()))
        Return dt
    End Function

    Private Shared Sub Exec(sql As String, ParamArray values() As Object)
        Run(sql, values, Sub(cmd) cmd.ExecuteNonQuery())
    End Sub

    Private Shared Sub Run(sql As String, values() As Object, action As Action(Of SqlCommand))
        Using con As New SqlConnection(ConfigurationManager.ConnectionStrings("alneRiaDbConnection").ConnectionString),
              cmd As New SqlCommand(sql, con)
            For i = 0 To values.Length - 1
                ' Parameters are named by position, so @p0 is values(0); AddWithValue infers the
                ' type from each value.
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            con.Open()
            action(cmd)
        End Using
    End Sub

    Private Shared Function Count(table As String) As Integer
        Return Query("SELECT * FROM " & table).Rows.Count
    End Function

    Private Shared Sub AddTicket(no As String)
        ' A ticket row with the given number and the current time.
        Exec("INSERT INTO 投票券T VALUES(@p0, 1, 1, @p1, '', '', '', '')", no, DateTime.Now)
    End Sub

    Private Shared Sub AddVote(no As String, senkyo As String)
        ' The fixed time text is what TicketAndVoteTablesDownloadAsWorkbooks expects in the
        ' downloaded row.
        Exec("INSERT INTO 投票T VALUES(@p0, @p1, '2024/01/01 10:00:00', @p2, 0, '', '', '')", senkyo, no, DateTime.Now)
    End Sub

    ' 正フォルダの今日のフォルダに置いたファイル
    Private Function PutFile(name As String) As String
        ' Today's yyyyMMdd folder under 正, the folder MyFile writes vote files into.
        Dim dir = Path.Combine(folders(0), Date.Now.ToString("yyyyMMdd"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, name), "x")
        Return Path.Combine(dir, name)
    End Function

    ' 管理画面にログインしたブラウザ（ログイン画面を直に開く）
    Private Function Admin() As SiteClient
        Dim c As New SiteClient()
        c.Open("Admin/Login.aspx")
        ' Logs in with the snapshot's credentials and insists on landing on the menu.
        c.Submit("TxtId", Sys("管理者ID"), "TxtPassword", Sys("管理者パスワード"), "BtnLogin", "ログイン")
        Assert.EndsWith("/Admin/Menu.aspx", c.Url)
        Return c
    End Function

    ' ブックの最初のシートの行（セルを "|" で繋ぐ）
    Private Shared Function Sheet(bytes As Byte()) As String()
        ' HSSF reads the binary .xls format the download pages send.
        Dim sh = New HSSFWorkbook(New MemoryStream(bytes)).GetSheetAt(0)
        ' LastRowNum is zero-based, hence +1; missing rows are skipped and each row becomes its
        ' cells joined by "|".
        Return Enumerable.Range(0, sh.LastRowNum + 1).Select(Function(n) sh.GetRow(n)).Where(Function(r) r IsNot Nothing) _
            .Select(Function(r) String.Join("|", r.Cells.Select(Function(x) x.ToString()))).ToArray()
    End Function

    ''' <summary>
    ''' Page, database table, and the name that appears in the download file name.
    ''' </summary>
    Private Shared ReadOnly MasterPages As (Page As String, Table As String, Name As String)() = {
        ("MaintenanceSystem", "システムM", "システムＭ"), ("MaintenanceSenkyo", "選挙M", "選挙Ｍ"), ("MaintenanceSeito", "政党M", "政党Ｍ"),
        ("MaintenanceKoho", "候補者M", "候補者Ｍ"), ("MaintenanceKaiin", "会員M", "会員Ｍ"), ("MaintenanceVotePlace", "投票所M", "投票所Ｍ")}

    <Fact>
    Public Sub PageWithoutLoginGoesToLogin_MenuAddsEncryptionFlag_LinksOpenPages_LogoutSignsOut()
        ' Removing the flag row lets the test check that opening the menu adds it back with "0".
        Exec("DELETE FROM システムM WHERE 項目名 = '暗号化制御フラグ'")
        Dim c As New SiteClient()
        ' A protected page sends an anonymous user to login with ReturnUrl, and logging in returns
        ' to that page.
        c.Open("Admin/Cleanup.aspx")
        Assert.Contains("/Admin/Login.aspx?ReturnUrl=", c.Url)
        c.Submit("TxtId", Sys("管理者ID"), "TxtPassword", Sys("管理者パスワード"), "BtnLogin", "ログイン")
        Assert.EndsWith("/Admin/Cleanup.aspx", c.Url)

        c.Open("Admin/Menu.aspx")
        Assert.Equal("0", Query("SELECT 値 FROM システムM WHERE 項目名 = '暗号化制御フラグ'").Rows(0)(0))
        For Each l In {("lnkMM1", "MaintenanceSystem"), ("lnkMM2", "MaintenanceSenkyo"), ("lnkMM3", "MaintenanceSeito"), ("lnkMM4", "MaintenanceKoho"),
                       ("lnkMM5", "MaintenanceKaiin"), ("lnkTDL1", "DownloadTohyoKen"), ("lnkTDL2", "DownloadTohyo"), ("lnkTZ1", "CheckTohyoZero"),
                       ("lnkTC1", "CheckTohyoInfo"), ("lnkIN1", "Cleanup"), ("lnkAS1", "UpdateStatus2")}
            c.Open("Admin/Menu.aspx")
            ' Posting __EVENTTARGET imitates the postback an ASP.NET link button makes.
            c.Submit("__EVENTTARGET", l.Item1)
            Assert.EndsWith("/Admin/" & l.Item2 & ".aspx", c.Url)
            ' Each page's もどる goes back to the menu.
            c.Submit("__EVENTTARGET", "btnBack")
            Assert.EndsWith("/Admin/Menu.aspx", c.Url)
        Next

        c.Submit("BtnLogout", "ログアウト")
        Assert.Contains("/Admin/Login.aspx", c.Url)
        c.Open("Admin/Menu.aspx")
        Assert.Contains("/Admin/Login.aspx", c.Url)
    End Sub

    <Fact>
    Public Sub WrongIdOrPasswordIsRefused()
        Dim c As New SiteClient()
        c.Open("Admin/Login.aspx")
        ' Each pair has exactly one wrong side, and both must give the same refusal.
        For Each p In {(Sys("管理者ID"), "wrong"), ("wrong", Sys("管理者パスワード"))}
            c.Submit("TxtId", p.Item1, "TxtPassword", p.Item2, "BtnLogin", "ログイン")
            Assert.Contains("認証に失敗しました。", c.Html)
        Next
        ' After the failed logins there is still no session, so the menu redirects.
        c.Open("Admin/Menu.aspx")
        Assert.Contains("/Admin/Login.aspx", c.Url)
    End Sub

    <Fact>
    Public Sub EachMasterDownloadsFromItsTemplate_EditedFileUploadedReplacesTheTable()
        Dim c = Admin()
        For Each m In MasterPages
            c.Open("Admin/" & m.Page & ".aspx")
            c.Submit("BtnDownload", "ダウンロード")
            Assert.Equal("application/msexcel", c.ContentType)
            ' The polling-place master uses ALL in place of the station's 投票所コード in the file name.
            Dim place = If(m.Page = "MaintenanceVotePlace", "ALL", Sys("投票所コード"))
            Assert.Matches("^" & Sys("選挙コード") & place & m.Name & "\d{12}\.xls$", c.FileName)
            Dim rows = Sheet(c.Bytes)
            ' The header row must list the snapshot's column names in order, and the sheet has one
            ' row per table row plus the header.
            Assert.Equal(String.Join("|", saved(m.Table).Columns.Cast(Of DataColumn).Select(Function(col) col.ColumnName)), rows(0))
            Assert.Equal(saved(m.Table).Rows.Count + 1, rows.Length)

            ' Edit the file: one more row (a copy of the first with a new key), then upload it.
            Dim book = New HSSFWorkbook(New MemoryStream(c.Bytes))
            Dim sh = book.GetSheetAt(0)
            Dim added = sh.CreateRow(sh.LastRowNum + 1)
            ' Copies the first data row, keeping numeric cells numeric; every other cell type is
            ' read as a string.
            For Each cell In sh.GetRow(1).Cells
                If cell.CellType = NPOI.SS.UserModel.CellType.Numeric Then
                    added.CreateCell(cell.ColumnIndex).SetCellValue(cell.NumericCellValue)
                Else
                    added.CreateCell(cell.ColumnIndex).SetCellValue(cell.StringCellValue)
                End If
            Next
            ' Column 1 is the key for 候補者Ｍ and column 0 for the others; A6 makes the added row
            ' unique.
            added.GetCell(If(m.Page = "MaintenanceKoho", 1, 0)).SetCellValue("A6")
            Dim ms As New MemoryStream()
            book.Write(ms, False)
            c.Open("Admin/" & m.Page & ".aspx")
            c.Upload("FileUpload1", "edited.xls", ms.ToArray(), "BtnUpload", "アップロード")
            ' The page reports the file's row count, and the table must then hold exactly the
            ' file's rows.
            Assert.Contains("アップロードが完了しました。" & (saved(m.Table).Rows.Count + 1) & "件", c.Html)
            Assert.Equal(saved(m.Table).Rows.Count + 1, Count(m.Table))
            ' TrimEnd, because the stored key may come back space-padded.
            Assert.Contains("A6", Query("SELECT * FROM " & m.Table).Rows.Cast(Of DataRow).Select(Function(r) r(If(m.Page = "MaintenanceKoho", 1, 0)).ToString().TrimEnd()))
        Next
    End Sub

    <Fact>
    Public Sub UploadWithoutFileOrWithAFileThatIsNoWorkbook_ShowsItsMessage_TableUnchanged()
        Dim c = Admin()
        For Each m In MasterPages
            c.Open("Admin/" & m.Page & ".aspx")
            ' An empty name and no bytes stand for no file chosen.
            c.Upload("FileUpload1", "", New Byte() {}, "BtnUpload", "アップロード")
            Assert.Contains("アップロードファイルを指定してください。", c.Html)
            c.Upload("FileUpload1", "bad.xls", Text.Encoding.UTF8.GetBytes("not a workbook"), "BtnUpload", "アップロード")
            Assert.Contains("アップロードしたエクセルのフォーマットが不正です。", c.Html)
            ' Neither refused upload may change the table.
            Assert.Equal(saved(m.Table).Rows.Count, Count(m.Table))
        Next
    End Sub

    <Fact>
    Public Sub TicketAndVoteTablesDownloadAsWorkbooks()
        Exec("DELETE FROM 投票券T")
        Exec("DELETE FROM 投票T")
        AddTicket("0000001")
        AddVote("0000001", Master("選挙ID"))
        Dim c = Admin()
        ' Page, name in the file name, and how the data row must begin; the election ID is trimmed
        ' because the snapshot value may be padded.
        For Each p In {("DownloadTohyoKen", "投票券Ｔ", "0000001|1|1|"), ("DownloadTohyo", "投票Ｔ", Master("選挙ID").TrimEnd() & "|0000001|2024/01/01 10:00:00|")}
            c.Open("Admin/" & p.Item1 & ".aspx")
            c.Submit("BtnDownload", "ダウンロード")
            Assert.Equal("application/msexcel", c.ContentType)
            ' Accepts a timestamp of either 12 or 14 digits.
            Assert.Matches("^" & Sys("選挙コード") & Sys("投票所コード") & p.Item2 & "\d{12,14}\.xls$", c.FileName)
            Dim rows = Sheet(c.Bytes)
            ' Header plus the single inserted row.
            Assert.Equal(2, rows.Length)
            Assert.StartsWith(p.Item3, rows(1))
        Next
    End Sub

    <Fact>
    Public Sub ZeroCheckEnablesStartOnlyWithoutVoteFilesOrRows()
        Exec("DELETE FROM 投票T")
        ' Only a 原本ファイル sits in today's folder, which must not count as vote data.
        PutFile("原本ファイル.txt")
        Dim c = Admin()
        c.Open("Admin/CheckTohyoZero.aspx")
        ' The start button stays disabled until a check has passed.
        Assert.Matches("<input[^>]*name=""BtnKaisi""[^>]*disabled", c.Html)
        c.Submit("BtnCheck", "照合")
        Assert.Contains("投票データはありません。投票を開始します。", c.Html)
        Assert.DoesNotMatch("<input[^>]*name=""BtnKaisi""[^>]*disabled", c.Html)
    End Sub

    <Fact>
    Public Sub ZeroCheckWithAVoteRowOrAVoteFile_KeepsStartDisabled()
        Exec("DELETE FROM 投票T")
        Dim c = Admin()
        ' Runs twice: first a vote row alone, then a file with the table cleared again; each must
        ' block the start.
        For Each present In New Action() {Sub() AddVote("0000001", Master("選挙ID")), Sub() PutFile("vote.txt")}
            present()
            c.Open("Admin/CheckTohyoZero.aspx")
            c.Submit("BtnCheck", "照合")
            Assert.Contains("投票データがあります。投票フォルダを確認してください。", c.Html)
            Assert.Matches("<input[^>]*name=""BtnKaisi""[^>]*disabled", c.Html)
            Exec("DELETE FROM 投票T")
        Next
    End Sub

    <Fact>
    Public Sub WipesAskForThePassword_ThenEmptyVoteDataOrAllData()
        Dim c = Admin()
        c.Open("Admin/Cleanup.aspx")
        ' Button, its password box and the button caption; each wipe is tried first with an empty,
        ' then a wrong password.
        For Each b In {("BtnClear1", "TxtPass1", "投票データ初期化"), ("BtnClear2", "TxtPass2", "全データ初期化")}
            c.Submit(b.Item1, b.Item3, b.Item2, "")
            Assert.Contains("パスワードが未入力です。", c.Html)
            c.Submit(b.Item1, b.Item3, b.Item2, "wrong")
            Assert.Contains("パスワードが違います。", c.Html)
        Next
        ' Refused wipes must leave tickets and members untouched.
        Assert.Equal(saved("投票券T").Rows.Count, Count("投票券T"))
        Assert.Equal(saved("会員M").Rows.Count, Count("会員M"))

        AddTicket("9990601")
        AddVote("9990601", Master("選挙ID"))
        Dim vote = PutFile("vote.txt")
        c.Submit("BtnClear1", "投票データ初期化", "TxtPass1", Sys("管理者パスワード"))
        Assert.Contains("投票データの初期化が正常に終了しました。", c.Html)
        ' 投票データ初期化 empties both ticket and vote tables, removes the vote file, and keeps 会員M.
        Assert.Equal({0, 0}, {Count("投票券T"), Count("投票T")})
        Assert.False(File.Exists(vote))
        Assert.Equal(saved("会員M").Rows.Count, Count("会員M"))

        vote = PutFile("vote.txt")
        c.Submit("BtnClear2", "全データ初期化", "TxtPass2", Sys("管理者パスワード"))
        Assert.Contains("全データの初期化が正常に終了しました。", c.Html)
        ' 全データ初期化 empties every master except システムM, which must keep its rows.
        Assert.Equal({0, 0, 0, 0, 0}, {"選挙M", "政党M", "候補者M", "会員M", "投票所M"}.Select(AddressOf Count))
        Assert.Equal(saved("システムM").Rows.Count, Count("システムM"))
        Assert.False(File.Exists(vote))
    End Sub

    <Fact>
    Public Sub TicketsWithoutVotesAreListed_OrNoneIsTold()
        Exec("DELETE FROM 投票券T")
        Exec("DELETE FROM 投票T")
        AddTicket("0000001")
        ' An internet vote keeps the member ID in 投票券番号 beside the tickets.
        AddVote("user01", Master("選挙ID"))
        Dim c = Admin()
        c.Open("Admin/CheckTohyoInfo.aspx")
        c.Submit("BtnCheck", "開始")
        Assert.Contains("発券済みの投票券で未投票のものは1件です。", c.Html)
        ' The listed row shows ticket number, 1 and the election name.
        Assert.Matches("<td>0000001</td><td>1</td><td>" & Master("選挙名称") & "</td>", c.Html)

        Exec("DELETE FROM 投票券T")
        c.Submit("BtnCheck", "開始")
        Assert.Contains("発券済みの投票券で未投票のものはありません。", c.Html)
    End Sub

    <Fact>
    Public Sub FlagPagesShowTheStoredFlagAndStoreTheChosenOne()
        ' Page, flag name, radio to choose, and the value that must then be stored.
        For Each p In {("UpdateStatus", "投票制御フラグ", "Rdo3", "3"), ("UpdateStatus2", "暗号化制御フラグ", "Rdo2", "1")}
            ' A fresh login for each page.
            Dim c = Admin()
            c.Open("Admin/" & p.Item1 & ".aspx")
            ' On UpdateStatus the radio number equals the flag; on UpdateStatus2 it is one higher,
            ' so flag 0 checks Rdo1 and choosing Rdo2 stores 1.
            Dim stored = "Rdo" & (CInt(Sys(p.Item2)) + If(p.Item1 = "UpdateStatus", 0, 1))
            Assert.Matches("<input id=""" & stored & """[^>]*checked", c.Html)
            c.Submit("Rdo", p.Item3, "BtnUpdate", "更新")
            Assert.Contains("更新を反映しました。", c.Html)
            Assert.Equal(p.Item4, Query("SELECT 値 FROM システムM WHERE 項目名 = @p0", p.Item2).Rows(0)(0))
        Next
    End Sub

End Class
