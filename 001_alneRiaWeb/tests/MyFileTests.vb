''' <summary>
''' MyFile's rules on a temporary folder: 選挙M is replaced by one election "T9" whose 予備１～３ point at
''' three roots there (put back afterwards); 選挙コード and 投票所コード are the seeded システムM values.
''' </summary>
Public Class MyFileTests
    Implements IDisposable

    ''' <summary>
    ''' A new root per test instance, deleted in Dispose.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "alneRiaMyFile" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Each root ends in "/" because MyFile paths are built as root &amp; 選挙コード.
    ''' </summary>
    Private ReadOnly roots() As String = {Path.Combine(root, "sei") & "/", Path.Combine(root, "fuku") & "/", Path.Combine(root, "bak") & "/"}
    Private ReadOnly saved As New DataSet1
    Private ReadOnly code As String
    Private ReadOnly place As String
    ''' <summary>
    ''' Name of the day folder that vote files are written under.
    ''' </summary>
    Private ReadOnly today As String = DateTime.Now.ToString("yyyyMMdd")

    Public Sub New()
        ' Logs go inside the root, so Dispose removes them and the failure test can read the
        ' single log file.
        MyProperty.LOGフォルダパス = Path.Combine(root, "logs") & "/"
        ' Loads システムM before code and place are read from it.
        MyProperty.システムＭ.FillシステムMDataTable()
        code = MyProperty.システムＭ.選挙コード
        place = MyProperty.システムＭ.投票所コード.Trim()
        Dim ds As New DataSet1
        ' T9's 予備１～３ are the three temporary roots.
        ds.選挙M.Add選挙MRow("T9", "テスト選挙", 1, 1, 1, 1, roots(0), roots(1), roots(2))
        Using db As New MyDataBase
            db.Fill選挙M全件(saved)
            db.DeleteInsert選挙M(ds)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using db As New MyDataBase
            db.DeleteInsert選挙M(saved)
        End Using
        If Directory.Exists(root) Then Directory.Delete(root, True)
    End Sub

    Private Function Vote(ByVal ticket As String, ByVal kohoId As String, ByVal count As Integer, Optional ByVal atPlace As String = Nothing) As String
        Using f As New MyFile
            ' Uses this test's polling place unless atPlace is given.
            Dim name As String = f.Get投票ファイル名(code, "T9", If(atPlace, place), ticket)
            ' Returns "" when the vote is saved, or a message otherwise.
            Return f.Save投票ファイル(name, "T9", "テスト選挙", kohoId, "候補", CStr(count))
        End Using
    End Function

    Private Function CountFor(ByVal kohoId As String, ByVal isAll As Boolean, ByRef files As Integer) As Integer
        Using f As New MyFile
            ' files receives the number of vote files read.
            Return f.Count投票数By候補者ID("T9", kohoId, isAll, files, "")
        End Using
    End Function

    <Fact>
    Public Sub VotesAreNamedFiledInTheThreeRootsAndCountedForThisPlace()
        Using f As New MyFile
            ' Trailing blanks in the election ID and the ticket are trimmed out of the name.
            Assert.Equal(code & "_T9_" & place & "_0000001.txt", f.Get投票ファイル名(code, "T9 ", place, "0000001   "))
        End Using
        Assert.Equal("", Vote("0000001", "K1", 1))
        Assert.Equal("", Vote("0000002", "blank", 2))
        ' This vote is at place ZZ, so it counts only when all places are asked for.
        Assert.Equal("", Vote("0000003", "K1", 3, "ZZ"))
        For Each r As String In roots
            Assert.True(File.Exists(Path.Combine(r & code, today, code & "_T9_" & place & "_0000001.txt")))
        Next

        Dim files As Integer
        ' This place only: ticket 1 gives K1 one vote, from two files read (tickets 1 and 2).
        Assert.Equal(1, CountFor("K1", False, files))
        Assert.Equal(2, files)
        ' All places: K1 is 1 + 3 = 4 from three files.
        Assert.Equal(4, CountFor("K1", True, files))
        Assert.Equal(3, files)
        Assert.Equal(2, CountFor("blank", True, files))

        Using f As New MyFile
            Dim list As New List(Of String)
            ' Only this place's two files are listed.
            f.GetAllFiles("T9", False, list)
            Assert.Equal(2, list.Count)
            ' The ZZ vote's ticket is still listed by election.
            Assert.Contains(New KeyValuePair(Of String, String)("T9", "0000003"), f.Get投票ファイル名_投票券番号())
        End Using
    End Sub

    <Fact>
    Public Sub DayAndHourTotalsReadEncryptedAndPlainFiles()
        ' Saved flag, put back in Finally.
        Dim flag As String = MyProperty.システムＭ.暗号化制御フラグ
        Using db As New MyDataBase
            Try
                db.UpdateシステムM暗号化制御フラグ("1")
                Vote("0000001", "K1", 2)
                db.UpdateシステムM暗号化制御フラグ("0")
                Vote("0000002", "K1", 3)
            Finally
                db.UpdateシステムM暗号化制御フラグ(flag)
            End Try
        End Using
        Dim dayDir As String = Path.Combine(roots(0) & code, today)
        ' The vote written with the flag at 1 does not hold the election name in plain text; the
        ' one written at 0 does.
        Assert.DoesNotContain("テスト選挙", File.ReadAllText(Directory.GetFiles(dayDir, "*_0000001.txt").Single()))
        Assert.Contains("テスト選挙", File.ReadAllText(Directory.GetFiles(dayDir, "*_0000002.txt").Single()))
        ' A vote of an earlier day, as an earlier run of the site left it.
        Dim earlier As DateTime = DateTime.Today.AddDays(-1).AddHours(10).AddMinutes(15)
        Dim earlierDir As String = Path.Combine(roots(0) & code, earlier.ToString("yyyyMMdd"))
        Directory.CreateDirectory(earlierDir)
        ' An unencrypted vote for yesterday at 10:15, K2 with 4 votes, in the 正 root only.
        File.WriteAllText(Path.Combine(earlierDir, code & "_T9_" & place & "_0000003.txt"), "T9,テスト選挙,K2,候補,4," & earlier.ToString("yyyy/MM/dd HH:mm:ss"))

        Dim files As Integer
        Dim ds As New DataSet1
        Using f As New MyFile
            ' Totals by day for this place: yesterday 4 (the K2 file) and today 2 + 3 = 5, from 3
            ' files.
            f.Fill日時投票数("T9", ds, False, False, files, "")
        End Using
        Assert.Equal(3, files)
        Assert.Equal({earlier.ToString("yyyyMMdd") & ":4", today & ":5"}, ds.集計結果日時T.Select(Function(r) r.日時 & ":" & r.投票数))

        ds.集計結果日時T.Clear()
        Using f As New MyFile
            ' With the first flag True the totals go by hour, and the first row is yesterday's
            ' hour 10.
            f.Fill日時投票数("T9", ds, True, False, files, "")
        End Using
        Assert.Equal(earlier.ToString("yyyyMMddHH"), ds.集計結果日時T(0).日時)
        Assert.Equal(5, ds.集計結果日時T.Where(Function(r) r.日時.StartsWith(today)).Sum(Function(r) r.投票数))
        ' K1 gets 2 + 3 from one encrypted file and one plain file.
        Assert.Equal(5, CountFor("K1", False, files))
    End Sub

    <Fact>
    Public Sub AFailedCopyIsLoggedAndOnlyBoth正And副FailingFailsTheVote()
        ' A file where a root's 選挙コード folder should be makes that copy fail.
        Array.ForEach(roots, Sub(r) Directory.CreateDirectory(r))
        ' Blocks the 正 and backup roots but leaves 副 writable.
        File.WriteAllText(roots(0) & code, "")
        File.WriteAllText(roots(2) & code, "")
        ' One writable copy is enough: the vote still returns "" and logs the 正 and backup
        ' failures only.
        Assert.Equal("", Vote("0000001", "K1", 1))
        Dim log As String = File.ReadAllText(Directory.GetFiles(MyProperty.LOGフォルダパス).Single())
        Assert.Contains(MyMessage.ログ.投票ファイル出力失敗, log)
        Assert.Contains(MyMessage.ログ.投票バックアップファイル出力失敗, log)
        Assert.DoesNotContain(MyMessage.ログ.投票副ファイル出力失敗, log)

        Directory.Delete(roots(1) & code, True)
        ' With 副 blocked as well, the vote fails with the both-failed message, and so does saving
        ' the 原本 file.
        File.WriteAllText(roots(1) & code, "")
        Assert.Equal(MyMessage.ログ.投票ファイル両方出力失敗, Vote("0000002", "K1", 1))
        Using f As New MyFile
            Assert.Equal(MyMessage.ログ.原本ファイル両方出力失敗, f.Save原本ファイル())
        End Using
    End Sub

    <Fact>
    Public Sub 原本ファイルHoldsTheDaysVotesAndTheWipeEmptiesTheRoots()
        Vote("0000001", "K1", 1)
        ' A second vote at another place, so the 原本 file is shown to hold every place's votes.
        Vote("0000002", "K1", 1, "ZZ")
        Dim files As Integer
        Using f As New MyFile
            Assert.Equal("", f.Save原本ファイル())
            Assert.True(f.Check原本ファイル(today))
            Assert.False(f.Check原本ファイル("19000101"))
        End Using
        For Each r As String In roots
            ' Each root's 原本 file has two lines, one per vote.
            Assert.Equal(2, File.ReadAllLines(Path.Combine(r & code, today, "原本ファイル.txt")).Length)
        Next
        Assert.Equal(2, CountFor("K1", True, files))

        Using f As New MyFile
            ' Empties every root's 選挙コード folder, after which no 原本 file is found for today.
            f.Delete投票ファイル()
            Assert.False(f.Check原本ファイル(today))
        End Using
        For Each r As String In roots
            Assert.Empty(Directory.GetFileSystemEntries(r & code))
        Next
    End Sub

End Class
