Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' The vote files. A vote is one text file of one CSV line (選挙ID, 選挙名称, 候補者ID, 候補者名称, 投票数,
''' 投票日時) named 選挙コード_選挙ID_投票所コード_投票券番号.txt, written to the 正, 副 and バックアップ roots
''' (予備１, ２, ３ of the first 選挙Ｍ row), each followed by 選挙コード and a yyyyMMdd folder per day.
''' When 暗号化制御フラグ is "1" the line is stored encrypted with DPAPI (Base64, no commas), and every
''' reader takes both forms. Counting reads the 正 root only.
''' </summary>
Public Class MyFile
    Implements IDisposable

#Region " 定数・変数 "

    ''' <summary>
    ''' Search pattern in Get投票ファイル and the ending of every vote, 原本 and 集計済 file name; callers
    ''' strip it with GetFileNameWithoutExtension before splitting.
    ''' </summary>
    Private Const CON_拡張子 As String = ".txt"
    ''' <summary>
    ''' File names are split on this character and a vote file must give exactly four parts, so a
    ''' code or number containing it would keep that file out of every listing.
    ''' </summary>
    Private Const CON_区切り As Char = "_"c
    ''' <summary>
    ''' Save投票ファイル writes the time and Fill日時投票数 parses it back with this same format and
    ''' InvariantCulture, so both uses must change together.
    ''' </summary>
    Private Const CON_日時書式 As String = "yyyy/MM/dd HH:mm:ss"

    ''' <summary>
    ''' 正・副・バックアップのルート。Shared なので、全データ初期化で選挙Ｍが空になった後も前に読んだ
    ''' フォルダを消せる。
    ''' </summary>
    Private Shared m投票フォルダ() As String = New String() {}

#End Region

#Region " コンストラクタ・リソース開放 "

    ''' <summary>
    ''' 選挙Ｍ（全件、表示順）の先頭行から投票フォルダを読む
    ''' </summary>
    Public Sub New()
        ' All 選挙Ｍ rows are filled, but only row 0 supplies the three roots.
        Dim ds As New DataSet1
        Using db As New MyDataBase
            db.Fill選挙M全件(ds)
        End Using
        ' With no rows, m投票フォルダ keeps whatever an earlier instance stored, because the field is
        ' Shared.
        If ds.選挙M.Rows.Count > 0 Then
            With ds.選挙M(0)
                m投票フォルダ = New String() {.予備１, .予備２, .予備３}
            End With
        End If
    End Sub

    ''' <summary>
    ''' Nothing to release: the database object is already disposed by the Using in the constructor.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose

    End Sub

#End Region

#Region " 投票ファイル "

    ''' <summary>
    ''' 投票ファイル名を作る（選挙コード_選挙ID_投票所コード_投票券番号.txt）
    ''' </summary>
    Public Function Get投票ファイル名(ByVal 選挙コード As String, ByVal 選挙ID As String, ByVal 投票所コード As String, ByVal 投票券番号 As String) As String
        ' Each part is trimmed, so "01 ", "2", "A", "0000001" gives 01_2_A_0000001.txt.
        Return String.Join(CON_区切り, 選挙コード.Trim, 選挙ID.Trim, 投票所コード.Trim, 投票券番号.Trim) & CON_拡張子
    End Function

    ''' <summary>
    ''' 投票ファイルを正・副・バックアップの今日のフォルダに書く。失敗した出力先は警告ログに残す。
    ''' </summary>
    ''' <returns>書けたときは空文字。正と副の両方に書けなかったときは投票ファイル両方出力失敗</returns>
    Public Function Save投票ファイル(ByVal fileName As String, ByVal 選挙ID As String, ByVal 選挙名称 As String, _
                                      ByVal 候補者ID As String, ByVal 候補者名称 As String, ByVal 投票数 As String) As String
        ' One captured time feeds both the line's 投票日時 and the day folder, so a vote near midnight
        ' gets its time and folder from the same day.
        Dim now As DateTime = DateTime.Now
        Dim line As String = String.Join(",", 選挙ID, 選挙名称, 候補者ID, 候補者名称, 投票数, now.ToString(CON_日時書式, Globalization.CultureInfo.InvariantCulture))
        Try
            If MyProperty.システムＭ.暗号化制御フラグ = "1" Then
                ' Base64 never contains a comma, which is how Read投票ファイル tells the two forms
                ' apart; with LocalMachine scope only this machine can decrypt the line.
                line = Convert.ToBase64String(ProtectedData.Protect(Text.Encoding.UTF8.GetBytes(line), Nothing, DataProtectionScope.LocalMachine))
            End If
        Catch ex As Exception
            ' Nothing can be written, so the caller takes the vote back as for two failed copies.
            MyLog.AddWarningLog(MyMessage.ログ.投票ファイル両方出力失敗 & " " & ex.Message)
            Return MyMessage.ログ.投票ファイル両方出力失敗
        End Try
        ' The three messages are passed in the order 正, 副, バックアップ, matching the folder index used
        ' in Write共通.
        Return Me.Write共通(now.ToString("yyyyMMdd"), fileName, line, MyMessage.ログ.投票ファイル両方出力失敗, _
                          MyMessage.ログ.投票ファイル出力失敗, MyMessage.ログ.投票副ファイル出力失敗, MyMessage.ログ.投票バックアップファイル出力失敗)
    End Function

    ''' <summary>
    ''' 今日の原本ファイル.txt（正フォルダにある今日の投票ファイルの行、保存された形のまま）を
    ''' 正・副・バックアップに書き直す
    ''' </summary>
    ''' <returns>書けたときは空文字。正と副の両方に書けなかったときは原本ファイル両方出力失敗</returns>
    Public Function Save原本ファイル() As String
        Dim day As String = DateTime.Now.ToString("yyyyMMdd")
        Dim lines As New List(Of String)
        ' Without this guard Get選挙フォルダ gives Nothing and Path.Combine would throw on it.
        If m投票フォルダ.Length > 0 Then
            ' Every election and every polling place of today, in the ordinal order Get投票ファイル
            ' returns, so the lines follow the file names.
            For Each f As String In Me.Get投票ファイル(Path.Combine(Me.Get選挙フォルダ(0), day), Nothing, True)
                ' Lines are copied as stored, so encrypted votes stay encrypted; Trim drops any
                ' trailing line break so each file adds one line.
                lines.Add(File.ReadAllText(f).Trim())
            Next
        End If
        ' With no votes the file is still written, empty; with no roots loaded each Path.Combine
        ' throws, each target is logged and 原本ファイル両方出力失敗 comes back.
        Return Me.Write共通(day, MyConstant.Txt原本 & CON_拡張子, String.Join(Environment.NewLine, lines), MyMessage.ログ.原本ファイル両方出力失敗, _
                          MyMessage.ログ.原本ファイル出力失敗, MyMessage.ログ.原本副ファイル出力失敗, MyMessage.ログ.原本バックアップファイル出力失敗)
    End Function

    ''' <summary>
    ''' 正フォルダにその日の原本ファイルがあるか
    ''' </summary>
    ''' <param name="voteDate">yyyyMMdd</param>
    Public Function Check原本ファイル(ByVal voteDate As String) As Boolean
        ' AndAlso stops before Path.Combine when no roots were loaded.
        Return m投票フォルダ.Length > 0 AndAlso File.Exists(Path.Combine(Me.Get選挙フォルダ(0), voteDate, MyConstant.Txt原本 & CON_拡張子))
    End Function

    ''' <summary>
    ''' 正・副・バックアップの選挙コードのフォルダを空にする。消せないときは例外のまま返す。
    ''' </summary>
    Public Sub Delete投票ファイル()
        ' Day folders are removed recursively, then loose files, leaving the 選挙コード folder itself;
        ' any exception stops the loop with earlier deletions already done.
        For i As Integer = 0 To m投票フォルダ.Length - 1
            Dim dir As String = Me.Get選挙フォルダ(i)
            If Directory.Exists(dir) Then
                For Each d As String In Directory.GetDirectories(dir)
                    Directory.Delete(d, True)
                Next
                For Each f As String In Directory.GetFiles(dir)
                    File.Delete(f)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' 正フォルダの全投票ファイル（全選挙・全投票所）の選挙ID（Key）と投票券番号（Value）
    ''' </summary>
    Public Function Get投票ファイル名_投票券番号() As List(Of KeyValuePair(Of String, String))
        Dim ret As New List(Of KeyValuePair(Of String, String))
        ' A missing 正 folder yields an empty list; the four-part filter guarantees parts(1) and
        ' parts(3) exist.
        For Each f As String In Me.Get投票ファイル(Me.Get選挙フォルダ(0), Nothing, True)
            Dim parts() As String = Path.GetFileNameWithoutExtension(f).Split(CON_区切り)
            ret.Add(New KeyValuePair(Of String, String)(parts(1), parts(3)))
        Next
        Return ret
    End Function

#End Region

#Region " 集計 "

    ''' <summary>
    ''' 選挙の投票ファイルを一覧に加える
    ''' </summary>
    ''' <param name="isAll">False のときはこの投票所の分だけ</param>
    Public Sub GetAllFiles(ByVal 選挙ID As String, ByVal isAll As Boolean, ByVal list As List(Of String))
        ' Appends without clearing, so one list can collect several calls.
        list.AddRange(Me.Get投票ファイル(Me.Get選挙フォルダ(0), 選挙ID, isAll))
    End Sub

    ''' <summary>
    ''' 候補者（白票は "blank"）の投票数を合計する
    ''' </summary>
    ''' <param name="files">読んだファイル数</param>
    ''' <param name="name">集計済ファイルの名前</param>
    ''' <returns>投票数の合計</returns>
    Public Function Count投票数By候補者ID(ByVal 選挙ID As String, ByVal 候補者ID As String, ByVal isAll As Boolean, _
                                            ByRef files As Integer, ByRef name As String) As Integer
        Dim total As Integer = 0
        Dim list As List(Of String) = Me.Get投票ファイル(Me.Get選挙フォルダ(0), 選挙ID, isAll)
        For Each f As String In list
            Dim vote() As String = Me.Read投票ファイル(f)
            ' vote(2) is compared untrimmed; CInt throws on a non-numeric count. Three files for
            ' candidate 5 holding 1, 1 and 2 give 4.
            If vote(2) = 候補者ID Then total += CInt(vote(4))
        Next
        ' Counts every file of the election read, not only those matching the candidate.
        files = list.Count
        name = Me.Get集計済ファイル名(選挙ID, isAll)
        Return total
    End Function

    ''' <summary>
    ''' 集計結果日時Ｔに日（yyyyMMdd）または時間（yyyyMMddHH）ごとの投票数を加える
    ''' </summary>
    ''' <param name="files">読んだファイル数</param>
    ''' <param name="name">集計済ファイルの名前</param>
    Public Sub Fill日時投票数(ByVal 選挙ID As String, ByVal ds As DataSet1, ByVal isHourly As Boolean, ByVal isAll As Boolean, _
                               ByRef files As Integer, ByRef name As String)
        ' yyyyMMdd and yyyyMMddHH keys sort as text in time order, so the table rows come out
        ' chronological.
        Dim totals As New SortedDictionary(Of String, Integer)
        Dim list As List(Of String) = Me.Get投票ファイル(Me.Get選挙フォルダ(0), 選挙ID, isAll)
        For Each f As String In list
            Dim vote() As String = Me.Read投票ファイル(f)
            ' The hourly key has ten digits and the daily key eight, so votes at 09:05 and 09:55
            ' of one day share one hourly key.
            Dim key As String = DateTime.ParseExact(vote(5), CON_日時書式, Globalization.CultureInfo.InvariantCulture).ToString(If(isHourly, "yyyyMMddHH", "yyyyMMdd"))
            totals(key) = If(totals.ContainsKey(key), totals(key), 0) + CInt(vote(4))
        Next
        For Each t As KeyValuePair(Of String, Integer) In totals
            ds.集計結果日時T.Add集計結果日時TRow(選挙ID, t.Key, t.Value)
        Next
        files = list.Count
        name = Me.Get集計済ファイル名(選挙ID, isAll)
    End Sub

    ''' <summary>
    ''' 集計した記録を集計済フォルダ（集計済フォルダパス＋選挙コード）に name.txt で残す。中身は読んだファイル数。
    ''' </summary>
    Public Sub Add集計済ファイル(ByVal name As String, ByVal files As Integer)
        ' Plain concatenation: 集計済フォルダパス must end with a path separator.
        Dim dir As String = MyProperty.システムＭ.集計済フォルダパス & MyProperty.システムＭ.選挙コード
        Directory.CreateDirectory(dir)
        ' The name ends in a seconds timestamp, so two counts of the same scope within one second
        ' write to the same file.
        File.WriteAllText(Path.Combine(dir, name & CON_拡張子), files.ToString())
    End Sub

#End Region

#Region " 共通 "

    ''' <summary>
    ''' ルート（0:正 1:副 2:バックアップ）の選挙コードのフォルダ。選挙Ｍを一度も読めていなければ Nothing。
    ''' </summary>
    Private Function Get選挙フォルダ(ByVal index As Integer) As String
        If m投票フォルダ.Length = 0 Then Return Nothing
        ' Plain concatenation, so each root must end with a separator, e.g. D:\vote\ plus 01 gives
        ' D:\vote\01.
        Return m投票フォルダ(index) & MyProperty.システムＭ.選挙コード
    End Function

    ''' <summary>
    ''' dir の下（日のフォルダを含む）の投票ファイルを名前順に返す。原本ファイルや集計済の名前は形が違うので入らない。
    ''' </summary>
    ''' <param name="選挙ID">Nothing は全選挙</param>
    ''' <param name="isAll">False のときはこの投票所の分だけ</param>
    Private Function Get投票ファイル(ByVal dir As String, ByVal 選挙ID As String, ByVal isAll As Boolean) As List(Of String)
        Dim ret As New List(Of String)
        If dir Is Nothing OrElse Not Directory.Exists(dir) Then Return ret
        ' Compared with the third name part, which Get投票ファイル名 trimmed when the file was made.
        Dim place As String = If(isAll, Nothing, MyProperty.システムＭ.投票所コード.Trim)
        ' AllDirectories reaches files inside the day folders below the 選挙コード folder.
        For Each f As String In Directory.GetFiles(dir, "*" & CON_拡張子, SearchOption.AllDirectories)
            Dim parts() As String = Path.GetFileNameWithoutExtension(f).Split(CON_区切り)
            ' Names that do not split into exactly four parts are skipped; a Nothing 選挙ID accepts
            ' every election.
            If parts.Length = 4 AndAlso (選挙ID Is Nothing OrElse parts(1) = 選挙ID.Trim) AndAlso (isAll OrElse parts(2) = place) Then
                ret.Add(f)
            End If
        Next
        ' Full paths are sorted, so files order first by day folder, then by name.
        ret.Sort(StringComparer.Ordinal)
        Return ret
    End Function

    ''' <summary>
    ''' 投票ファイルの行を項目に分ける。カンマがなければ暗号化された行として復号する。
    ''' </summary>
    Private Function Read投票ファイル(ByVal filePath As String) As String()
        Dim line As String = File.ReadAllText(filePath).Trim()
        ' A plain line always has five commas; Unprotect throws on data protected on another
        ' machine, and the exception reaches the counting caller.
        If Not line.Contains(",") Then
            line = Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(line), Nothing, DataProtectionScope.LocalMachine))
        End If
        ' Callers read indexes 2, 4 and 5, which holds only while no field contains a comma.
        Return line.Split(","c)
    End Function

    ''' <summary>
    ''' 正・副・バックアップの日のフォルダに同じ内容を書く。失敗した出力先ごとに警告ログを書く。
    ''' </summary>
    ''' <param name="errors">正・副・バックアップの失敗時のログ文言</param>
    ''' <returns>正と副の両方が失敗したときは bothError、それ以外は空文字</returns>
    Private Function Write共通(ByVal day As String, ByVal fileName As String, ByVal contents As String, ByVal bothError As String, _
                               ByVal ParamArray errors() As String) As String
        Dim written(2) As Boolean
        For i As Integer = 0 To 2
            Try
                ' When no roots are loaded, Path.Combine throws here and that target is logged
                ' like any write failure.
                Dim dir As String = Path.Combine(Me.Get選挙フォルダ(i), day)
                Directory.CreateDirectory(dir)
                File.WriteAllText(Path.Combine(dir, fileName), contents)
                ' Set only after the write returned, so a failed write leaves False.
                written(i) = True
            Catch ex As Exception
                MyLog.AddWarningLog(errors(i) & " " & ex.Message)
            End Try
        Next
        ' The バックアップ copy is not considered: one of 正 or 副 written is enough for success.
        If Not written(0) AndAlso Not written(1) Then Return bothError
        Return String.Empty
    End Function

    ''' <summary>
    ''' 集計済ファイルの名前（選挙ID_投票所コードまたは全投票所_yyyyMMddHHmmss）
    ''' </summary>
    Private Function Get集計済ファイル名(ByVal 選挙ID As String, ByVal isAll As Boolean) As String
        ' For 選挙ID 3, polling place A01 and isAll False the name is 3_A01_ followed by fourteen
        ' time digits; with isAll the middle part is 全投票所.
        Return String.Join(CON_区切り, 選挙ID.Trim, If(isAll, "全投票所", MyProperty.システムＭ.投票所コード.Trim), DateTime.Now.ToString("yyyyMMddHHmmss"))
    End Function

#End Region

End Class
