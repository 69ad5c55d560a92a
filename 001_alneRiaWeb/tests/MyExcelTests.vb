Imports NPOI.HSSF.UserModel

Public Class MyExcelTests

    ''' <summary>マスタのダウンロード→アップロード：Output会員M で書いたファイルを Read会員M で読むと同じ行が戻る。</summary>
    <Fact>
    Public Sub 会員Mを出力して読むと同じ行が戻る()
        ' A unique folder per run, deleted in Finally.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alneRiaExcel" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' MyExcel gets the folder through TEMPフォルダパス, which ends in a separator.
        MyProperty.TEMPフォルダパス = dir & Path.DirectorySeparatorChar
        Try
            ' テンプレート：0行目に列名、データ開始行に **データ行
            Dim template As String = Path.Combine(dir, "会員Ｍ.xls")
            Using book As New HSSFWorkbook()
                Dim sheet = book.CreateSheet("会員M")
                Dim header = sheet.CreateRow(0)
                For Each name In {"ユーザID", "パスワード", "投票数", "予備１", "予備２", "予備３"}
                    ' header.Cells.Count gives the next free column, so the six names land in
                    ' columns 0 to 5.
                    header.CreateCell(header.Cells.Count).SetCellValue(name)
                Next
                sheet.CreateRow(1).CreateCell(0).SetCellValue("**データ行")
                Using fs As New FileStream(template, FileMode.Create)
                    book.Write(fs, False)
                End Using
            End Using

            Dim ds As New DataSet1
            ds.会員M.Add会員MRow("user01", "pass01", 1, "a", "", "")
            ds.会員M.Add会員MRow("user02", "pass02", 3, "", "b", "c")
            ds.会員M.Add会員MRow("user03", "pass03", 12, "", "", "")
            ' Written to a separate path, so the template is not overwritten.
            Dim saved As String = Path.Combine(dir, "会員Ｍ.xls.bak")
            Using excel As New MyExcel
                excel.Output会員M(saved, template, ds)
            End Using

            Dim back As New DataSet1
            Using excel As New MyExcel
                excel.Read会員M(saved, back)
            End Using

            ' Compares whole rows joined with "|", such as "user02|pass02|3||b|c", so the order
            ' and every column must survive the round trip.
            Assert.Equal(ds.会員M.Select(Function(r) String.Join("|", r.ItemArray)).ToArray(),
                         back.会員M.Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>候補者別の集計：白票の行の名称がリテラルとは別の文字列（データから読んだ値）でも、候補者に並ばず白票として一度だけ数える。</summary>
    <Fact>
    Public Sub 集計結果報告書の白票は別の文字列でも一度だけ数える()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alneRiaExcel" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        MyProperty.TEMPフォルダパス = dir & Path.DirectorySeparatorChar
        Try
            Dim ds As New DataSet1
            ds.選挙M.Add選挙MRow("01", "テスト選挙", 1, 1, 1, 1, "", "", "")
            ds.集計結果報告書T.Add集計結果報告書TRow("01", "候補 一", 2, "001")
            ' Builds an equal string that is a separate object, so the row can match the
            ' blank-vote name only by value.
            ds.集計結果報告書T.Add集計結果報告書TRow("01", New String(MyConstant.白票名称.ToCharArray()), 1, MyConstant.白票ID)
            Dim saved As String = Path.Combine(dir, "集計結果報告書.xls.bak")
            ' The real template, four folders up from the build output.
            Dim template As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "Template", "集計結果報告書.xls")
            Using excel As New MyExcel
                excel.Output集計結果報告書(saved, template, ds, True, 1)
            End Using
            ' Skip(7) leaves the data rows. The blank vote appears once, below the candidates, and
            ' the total is 2 + 1 = 3.
            Assert.Equal({"1|候補 一|2", "|白票|1", "|合計|3"}, AggregatePagesTests.Book(File.ReadAllBytes(saved))("テスト選挙").Skip(7))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
