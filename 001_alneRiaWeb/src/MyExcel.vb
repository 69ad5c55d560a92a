' Copies a typed DataSet into Excel workbooks and reads some of its tables back, with every
' operation going through the one XlsCreator instance this class holds. Each output method opens a
' template, finds marker cells whose text starts with "**", and pastes the marker row once per
' record before writing values. It then draws inner borders over the filled block and closes the
' book. The two tally reports build one sheet per election by copying sheet 0, then delete the
' sheet named テンプレート. Each read method treats row 0 as a header and adds one DataSet row per
' filled sheet row. Each call opens and closes its own book on the shared instance, so calls on
' one object must run one after another.
Imports ExcelCreator
Imports System.Drawing
Imports alneRia.Web.DataSet1

Public Class MyExcel
    Implements IDisposable

#Region "定数定義"
    ''' <summary>
    ''' Text written in the column right of the vote count on both rows of a pair of tied, non-zero
    ''' counts in the ranked report.
    ''' </summary>
    Private Const SameCnt As String = "同数"

    ''' <summary>
    ''' The only creator every method uses; WithEvents lets XlsCreator1_Error below receive its
    ''' Error event.
    ''' </summary>
    Private WithEvents L_XlsCreator1 As XlsCreator

    'コンストラクタ
    Public Sub New()
        L_XlsCreator1 = Nothing
        L_XlsCreator1 = New XlsCreator()
        ' Creating the object also clears the temp folder of .bak files whose last write is more
        ' than two hours old.
        Dim di As IO.DirectoryInfo = New IO.DirectoryInfo(MyProperty.TEMPフォルダパス)
        Dim fis As IO.FileInfo() = di.GetFiles()

        For Each fi As IO.FileInfo In fis
            If fi.Extension = ".bak" Then
                If (DateTime.Now - fi.LastWriteTime).TotalHours > 2 Then

                    ' A failed delete is swallowed, so a locked or vanished file never stops
                    ' construction.
                    Try
                        fi.Delete()
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Releases the shared creator; the object cannot open books after this.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        L_XlsCreator1.Dispose()
    End Sub

#End Region

#Region "出力関連"
    ''' <summary>
    ''' Writes the tally report with one sheet per election row in ds.選挙M; order chooses submission
    ''' order (届出順) or ranking by votes, and isAll leaves the polling place code blank.
    ''' </summary>
    Public Sub Output集計結果報告書(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1, ByVal isAll As Boolean, ByVal order As Integer)
        With L_XlsCreator1
            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            ' GetVarNamePos returns the marker cell as a Size whose Width is the column and Height
            ' is the row; every later Pos call is placed relative to these cells.
            Dim pos作成日時 As Size = .GetVarNamePos("**作成日時", 0)
            Dim pos選挙名称 As Size = .GetVarNamePos("**選挙名称", 0)
            Dim pos選挙コード As Size = .GetVarNamePos("**選挙コード", 0)
            Dim pos投票所コード As Size = .GetVarNamePos("**投票所コード", 0)
            Dim pos番号 As Size = .GetVarNamePos("**番号", 0)

            Dim pos届出番号 As Size = .GetVarNamePos("**No", 0)
            Dim pos候補者名称 As Size = .GetVarNamePos("**候補者名称", 0)
            Dim pos投票数 As Size = .GetVarNamePos("**投票数", 0)
            ' Candidate rows start on the marker row itself, so the first record overwrites the
            ' template row in place.
            Dim rowIdx As Integer = pos届出番号.Height

            Dim sheetIdx As Integer = 0
            Dim SheetCnt As Integer = 0
            ' One timestamp is taken before the loop so every sheet shows the same creation time.
            Dim dtEnd As String = DateTime.Now.ToString("yyyy年MM月dd日 HH時mm分")

            .SheetNo = 0
            For Each rEN As 選挙MRow In ds.選挙M
                ' sheetIdx stays 0, so sheet 0 is always the source; the copy goes to position
                ' SheetCnt + 1, putting the first election at 1 and the second at 2, in DataSet
                ' order.
                .CopySheet(sheetIdx, sheetIdx + SheetCnt + 1, rEN.選挙名称)
                ' Switches later Pos writes onto the new copy, leaving the template untouched for
                ' the next election.
                .SheetNo = sheetIdx + SheetCnt + 1
                .Pos(pos作成日時.Width, pos作成日時.Height).Str = dtEnd
                .Pos(pos選挙コード.Width, pos選挙コード.Height).Str = MyProperty.システムＭ.選挙コード
                If isAll = False Then
                    .Pos(pos投票所コード.Width, pos投票所コード.Height).Str = MyProperty.システムＭ.投票所コード
                End If
                .Pos(pos選挙名称.Width, pos選挙名称.Height).Str = rEN.選挙名称
                Dim num As String = ""
                Select Case order
                    Case MyEnum.出力順.届出順
                        num = "届出番号"
                    Case Else
                        num = "順位"

                End Select

                .Pos(pos番号.Width, pos番号.Height).Str = num
                ' The report rows are compared against the trimmed election ID, so padded IDs in
                ' ds.選挙M still match.
                Dim loc選挙ID As String = rEN.選挙ID.TrimEnd()
                Dim rowDs As EnumerableRowCollection(Of 集計結果報告書TRow)
                ' Blank ballots (白票) are kept out of both orderings because they are appended
                ' separately after the candidates.
                If order = MyEnum.出力順.届出順 Then

                    rowDs = From r In ds.集計結果報告書T Where r.選挙ID = loc選挙ID And r.候補者名称 <> "白票" Order By r.候補者ID
                Else

                    ' Sorting by votes descending puts equal counts next to each other, which the
                    ' tie check below relies on; candidate ID breaks ties so their order is
                    ' stable.
                    rowDs = From r In ds.集計結果報告書T Where r.選挙ID = loc選挙ID And r.候補者名称 <> "白票" Order By r.投票数 Descending, r.候補者ID

                End If
                Dim soutohyosuu As Decimal = 0
                Dim rowIdx2 As Integer = rowIdx
                Dim rowCount As Integer = 0
                Dim hyosuu As Integer = 0
                For Each rHS As 集計結果報告書TRow In rowDs
                    rowIdx2 = rowIdx + rowCount

                    ' Copies the marker row from the number column to the vote column and pastes
                    ' it at the current row, so each record inherits the template's formats.
                    .Pos(pos届出番号.Width, pos届出番号.Height, pos投票数.Width, pos投票数.Height).Copy()
                    .Pos(pos届出番号.Width, rowIdx2).Paste()
                    If order = MyEnum.出力順.届出順 Then
                        .Pos(pos届出番号.Width, rowIdx2).Str = rHS.候補者ID

                    Else
                        ' Ranks are simply position + 1, so tied candidates still get consecutive
                        ' numbers; the tie is shown with SameCnt instead. Example: votes 50, 50,
                        ' 30 give ranks 1, 2, 3, with 同数 beside rows 1 and 2.
                        .Pos(pos届出番号.Width, rowIdx2).Str = rowCount + 1
                        If rowCount > 0 Then
                        ' hyosuu holds the previous row's vote count; in a three-way tie the
                        ' middle row is marked twice, which writes the same text again.
                        If rHS.投票数 = hyosuu Then
                            ' Ties at zero votes are not marked.
                            If rHS.投票数 >0 Then
                            .Pos(pos投票数.Width + 1,rowIdx2-1).Str = SameCnt
                            .Pos(pos投票数.Width + 1,rowIdx2).Str = SameCnt
                            End If
                        End If
                        End If

                    End If
                    .Pos(pos候補者名称.Width, rowIdx2).Str = rHS.候補者名称
                    .Pos(pos投票数.Width, rowIdx2).Long = rHS.投票数
                    soutohyosuu += rHS.投票数
                    rowCount += 1
                    hyosuu = rHS.投票数
                Next

                ' Count re-runs the query; the blank ballot and total rows are added only when at
                ' least one candidate row was written.
                If rowDs.Count > 0 Then
                    rowIdx2 += 1
                    ' rowDs2(0) takes the first 白票 row for this election, so such a row must exist
                    ' whenever the election has candidate rows.
                    Dim rowDs2 As EnumerableRowCollection(Of 集計結果報告書TRow) = From r In ds.集計結果報告書T Where r.選挙ID = loc選挙ID And r.候補者名称 = "白票"
                    .Pos(pos届出番号.Width, pos届出番号.Height, pos投票数.Width, pos投票数.Height).Copy()
                    .Pos(pos届出番号.Width, rowIdx2).Paste()
                    .Pos(pos届出番号.Width, rowIdx2).Str = ""
                    .Pos(pos候補者名称.Width, rowIdx2).Str = rowDs2(0).候補者名称
                    .Pos(pos投票数.Width, rowIdx2).Long = rowDs2(0).投票数
                    ' The total adds blank ballots to the candidate votes. Example: 50 + 50 + 30
                    ' candidates plus 5 blank gives 合計 135.
                    soutohyosuu += rowDs2(0).投票数

                    rowIdx2 += 1
                    .Pos(pos届出番号.Width, pos届出番号.Height, pos投票数.Width, pos投票数.Height).Copy()
                    .Pos(pos届出番号.Width, rowIdx2).Paste()
                    .Pos(pos届出番号.Width, rowIdx2).Str = ""
                    .Pos(pos候補者名称.Width, rowIdx2).Str = "合計"
                    ' The Decimal sum is converted to Int32 because the cell is written through
                    ' the Long property.
                    .Pos(pos投票数.Width, rowIdx2).Long = System.Convert.ToInt32(soutohyosuu)
                End If

                ' Borders span from the marker row to the last written row, between the number and
                ' vote columns; the SameCnt column at vote column + 1 lies outside. With no
                ' candidates only the marker row is bordered.
                With .Pos(pos届出番号.Width, pos届出番号.Height, pos投票数.Width, rowIdx2).Attr
                    .LineTop = xlLineStyle.xlLineIn
                    .LineBottom = xlLineStyle.xlLineIn
                    .LineLeft = xlLineStyle.xlLineIn
                    .LineRight = xlLineStyle.xlLineIn
                End With

                SheetCnt += 1
            Next
            ' Removes the template sheet by name once all copies exist, so the saved book holds
            ' only election sheets.
            .DelSheet(.SheetNo2("テンプレート"), 1)

            .CloseBook(True)
        End With
    End Sub


    ''' <summary>
    ''' Writes the vote count per day, or per hour when isHourly is set, with one sheet per election
    ''' built the same way as the tally report.
    ''' </summary>
    Public Sub Output集計結果報告書日計(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1, ByVal isHourly As Boolean, ByVal isAll As Boolean)
        With L_XlsCreator1
            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            Dim pos作成日時 As Size = .GetVarNamePos("**作成日時", 0)
            Dim pos選挙名称 As Size = .GetVarNamePos("**選挙名称", 0)
            Dim pos選挙コード As Size = .GetVarNamePos("**選挙コード", 0)
            Dim pos投票所コード As Size = .GetVarNamePos("**投票所コード", 0)
            Dim pos日付 As Size = .GetVarNamePos("**日付", 0)
            Dim pos投票数 As Size = .GetVarNamePos("**投票数", 0)
            Dim rowIdx As Integer = pos日付.Height

            Dim sheetIdx As Integer = 0
            Dim SheetCnt As Integer = 0
            Dim dtEnd As String = DateTime.Now.ToString("yyyy年MM月dd日 HH時mm分")

            .SheetNo = 0
            For Each rEN As 選挙MRow In ds.選挙M
                .CopySheet(sheetIdx, sheetIdx + SheetCnt + 1, rEN.選挙名称)
                .SheetNo = sheetIdx + SheetCnt + 1
                .Pos(pos作成日時.Width, pos作成日時.Height).Str = dtEnd
                .Pos(pos選挙コード.Width, pos選挙コード.Height).Str = MyProperty.システムＭ.選挙コード
                If isAll = False Then
                    .Pos(pos投票所コード.Width, pos投票所コード.Height).Str = MyProperty.システムＭ.投票所コード
                End If
                .Pos(pos選挙名称.Width, pos選挙名称.Height).Str = rEN.選挙名称

                ' Rows are ordered by the raw 日時 string; fixed-width digit strings sort in time
                ' order.
                Dim rowDs = From r In ds.集計結果日時T Where r.選挙ID = rEN.選挙ID.TrimEnd() Order By r.日時

                Dim soutohyosuu As Decimal = 0
                Dim rowIdx2 As Integer = rowIdx
                Dim rowCount As Integer = 0
                For Each rHS As 集計結果日時TRow In rowDs
                    rowIdx2 = rowIdx + rowCount

                    .Pos(pos日付.Width, pos日付.Height, pos投票数.Width, pos投票数.Height).Copy()
                    .Pos(pos日付.Width, rowIdx2).Paste()
                    Dim confDT As String

                    ' 日時 is read as year in characters 0–3, month 4–5, day 6–7 and hour 8–9, so it
                    ' needs at least 8 characters, or 10 when hourly. Example: month 03, day 15,
                    ' hour 09 gives "yyyy/03/15 09:00-09:59" with the year in front.
                    confDT = rHS.日時.Substring(0, 4) & "/" & rHS.日時.Substring(4, 2) & "/" & rHS.日時.Substring(6, 2)

                    If isHourly Then
                        confDT = confDT & " " & rHS.日時.Substring(8, 2) & ":00-" & rHS.日時.Substring(8, 2) & ":59"
                    End If

                    .Pos(pos日付.Width, rowIdx2).Str = confDT

                    .Pos(pos投票数.Width, rowIdx2).Long = rHS.投票数
                    soutohyosuu += rHS.投票数
                    rowCount += 1
                Next

                ' A 合計 row is added only when at least one day or hour row exists.
                If rowDs.Count > 0 Then
                    rowIdx2 += 1
                    .Pos(pos日付.Width, pos日付.Height, pos投票数.Width, pos投票数.Height).Copy()
                    .Pos(pos日付.Width, rowIdx2).Paste()
                    .Pos(pos日付.Width, rowIdx2).Str = "合計"
                    .Pos(pos投票数.Width, rowIdx2).Long = System.Convert.ToInt32(soutohyosuu)
                End If

                With .Pos(pos日付.Width, pos日付.Height, pos投票数.Width, rowIdx2).Attr
                    .LineTop = xlLineStyle.xlLineIn
                    .LineBottom = xlLineStyle.xlLineIn
                    .LineLeft = xlLineStyle.xlLineIn
                    .LineRight = xlLineStyle.xlLineIn
                End With

                SheetCnt += 1
            Next
            .DelSheet(.SheetNo2("テンプレート"), 1)

            .CloseBook(True)
        End With
    End Sub

    ''' <summary>
    ''' Exports the システムM table row by row under the "**データ行" marker row.
    ''' </summary>
    Public Sub OutputシステムM(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1

            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            Dim dataRow As Size = .GetVarNamePos("**データ行", 0)  'EXCEL値取得
            Dim rowIdx As Integer = dataRow.Height
            ' colCnt is the last zero-based column written (0–3 here), so it serves as the end
            ' column of the copied range.
            Dim colCnt As Integer = 3
            Dim idx As Integer = rowIdx
            Dim i As Integer = 0
            For Each r As システムMRow In ds.システムM
                idx = rowIdx + i
                .Pos(dataRow.Width, dataRow.Height, colCnt, dataRow.Height).Copy()
                .Pos(dataRow.Width, idx).Paste()

                ' Values go to fixed columns 0 onward while the copy starts at the marker's
                ' column, so the two line up only when the marker is in column A.
                .Pos(0, idx).Str = r.項目名.TrimEnd()
                .Pos(1, idx).Str = r.値
                .Pos(2, idx).Str = r.備考
                .Pos(3, idx).Long = r.表示順

                i += 1
            Next

            ' idx ends on the last written row; with an empty table it stays on the marker row,
            ' which keeps its template content and alone gets borders.
            With .Pos(dataRow.Width, dataRow.Height, colCnt, idx).Attr
                .LineTop = xlLineStyle.xlLineIn
                .LineBottom = xlLineStyle.xlLineIn
                .LineLeft = xlLineStyle.xlLineIn
                .LineRight = xlLineStyle.xlLineIn
            End With
            .CloseBook(True)
        End With
    End Sub
    ''' <summary>
    ''' Exports 選挙M the same way, to columns 0–8.
    ''' </summary>
    Public Sub Output選挙M(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1

            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            Dim dataRow As Size = .GetVarNamePos("**データ行", 0)  'EXCEL値取得
            Dim rowIdx As Integer = dataRow.Height
            Dim colCnt As Integer = 8
            Dim idx As Integer = rowIdx
            Dim i As Integer = 0
            For Each r As 選挙MRow In ds.選挙M
                idx = rowIdx + i
                .Pos(dataRow.Width, dataRow.Height, colCnt, dataRow.Height).Copy()
                .Pos(dataRow.Width, idx).Paste()

                .Pos(0, idx).Str = r.選挙ID.TrimEnd()
                .Pos(1, idx).Str = r.選挙名称
                .Pos(2, idx).Long = r.表示フラグ
                .Pos(3, idx).Long = r.表示順
                .Pos(4, idx).Long = r.一覧表示パターン
                .Pos(5, idx).Long = r.単票表示パターン
                .Pos(6, idx).Str = r.予備１
                .Pos(7, idx).Str = r.予備２
                .Pos(8, idx).Str = r.予備３
                i += 1
            Next

            With .Pos(dataRow.Width, dataRow.Height, colCnt, idx).Attr
                .LineTop = xlLineStyle.xlLineIn
                .LineBottom = xlLineStyle.xlLineIn
                .LineLeft = xlLineStyle.xlLineIn
                .LineRight = xlLineStyle.xlLineIn
            End With
            .CloseBook(True)
        End With
    End Sub
    ''' <summary>
    ''' Exports 政党M the same way, to columns 0–8.
    ''' </summary>
    Public Sub Output政党M(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1

            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            Dim dataRow As Size = .GetVarNamePos("**データ行", 0)  'EXCEL値取得
            Dim rowIdx As Integer = dataRow.Height
            Dim colCnt As Integer = 8
            Dim idx As Integer = rowIdx
            Dim i As Integer = 0
            For Each r As 政党MRow In ds.政党M
                idx = rowIdx + i
                .Pos(dataRow.Width, dataRow.Height, colCnt, dataRow.Height).Copy()
                .Pos(dataRow.Width, idx).Paste()

                .Pos(0, idx).Str = r.政党ID.TrimEnd()
                .Pos(1, idx).Str = r.政党名称
                .Pos(2, idx).Str = r.政党名略称
                .Pos(3, idx).Long = r.表示フラグ
                .Pos(4, idx).Long = r.表示順
                .Pos(5, idx).Str = r.画像ファイル名
                .Pos(6, idx).Str = r.予備１
                .Pos(7, idx).Str = r.予備２
                .Pos(8, idx).Str = r.予備３
                i += 1
            Next

            With .Pos(dataRow.Width, dataRow.Height, colCnt, idx).Attr
                .LineTop = xlLineStyle.xlLineIn
                .LineBottom = xlLineStyle.xlLineIn
                .LineLeft = xlLineStyle.xlLineIn
                .LineRight = xlLineStyle.xlLineIn
            End With
            .CloseBook(True)
        End With
    End Sub
    ''' <summary>
    ''' Exports 候補者M the same way, to columns 0–14, with trailing blanks trimmed from the three ID
    ''' columns.
    ''' </summary>
    Public Sub Output候補者M(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1

            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            Dim dataRow As Size = .GetVarNamePos("**データ行", 0)  'EXCEL値取得
            Dim rowIdx As Integer = dataRow.Height
            Dim colCnt As Integer = 14
            Dim idx As Integer = rowIdx
            Dim i As Integer = 0

            For Each r As 候補者MRow In ds.候補者M
                idx = rowIdx + i
                .Pos(dataRow.Width, dataRow.Height, colCnt, dataRow.Height).Copy()
                .Pos(dataRow.Width, idx).Paste()

                .Pos(0, idx).Str = r.選挙ID.TrimEnd()
                .Pos(1, idx).Str = r.候補者ID.TrimEnd()
                .Pos(2, idx).Str = r.候補者名称
                .Pos(3, idx).Str = r.候補者名称かな
                .Pos(4, idx).Str = r.政党ID.TrimEnd()
                .Pos(5, idx).Long = r.表示フラグ

                .Pos(6, idx).Long = r.表示順
                .Pos(7, idx).Str = r.画像ファイル名
                .Pos(8, idx).Str = r.画像ファイル名２
                .Pos(9, idx).Str = r.画像ファイル名３
                .Pos(10, idx).Str = r.候補者名称２
                .Pos(11, idx).Str = r.候補者名称３
                .Pos(12, idx).Str = r.予備１
                .Pos(13, idx).Str = r.予備２
                .Pos(14, idx).Str = r.予備３
                i += 1
            Next
            With .Pos(dataRow.Width, dataRow.Height, colCnt, idx).Attr
                .LineTop = xlLineStyle.xlLineIn
                .LineBottom = xlLineStyle.xlLineIn
                .LineLeft = xlLineStyle.xlLineIn
                .LineRight = xlLineStyle.xlLineIn
            End With
            .CloseBook(True)
        End With
    End Sub
    ''' <summary>
    ''' Exports 投票券T the same way, to columns 0–7, including the issue and cancel timestamps as
    ''' text.
    ''' </summary>
    Public Sub Output投票券T(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1

            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            Dim dataRow As Size = .GetVarNamePos("**データ行", 0)  'EXCEL値取得
            Dim rowIdx As Integer = dataRow.Height
            Dim colCnt As Integer = 7
            Dim idx As Integer = rowIdx
            Dim i As Integer = 0
            For Each r As 投票券TRow In ds.投票券T
                idx = rowIdx + i
                .Pos(dataRow.Width, dataRow.Height, colCnt, dataRow.Height).Copy()
                .Pos(dataRow.Width, idx).Paste()

                .Pos(0, idx).Str = r.投票券番号.TrimEnd()
                .Pos(1, idx).Long = r.投票数
                .Pos(2, idx).Long = r.発行回数
                .Pos(3, idx).Str = r.投票券発行日時
                .Pos(4, idx).Str = r.予備１
                .Pos(5, idx).Str = r.予備２
                .Pos(6, idx).Str = r.予備３
                .Pos(7, idx).Str = r.発券取消日時
                i += 1
            Next
            With .Pos(dataRow.Width, dataRow.Height, colCnt, idx).Attr
                .LineTop = xlLineStyle.xlLineIn
                .LineBottom = xlLineStyle.xlLineIn
                .LineLeft = xlLineStyle.xlLineIn
                .LineRight = xlLineStyle.xlLineIn
            End With
            .CloseBook(True)
        End With
    End Sub
    ''' <summary>
    ''' Exports 会員M the same way, to columns 0–5.
    ''' </summary>
    Public Sub Output会員M(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1

            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            Dim dataRow As Size = .GetVarNamePos("**データ行", 0)  'EXCEL値取得
            Dim rowIdx As Integer = dataRow.Height
            Dim colCnt As Integer = 5
            Dim idx As Integer = rowIdx
            Dim i As Integer = 0
            For Each r As 会員MRow In ds.会員M
                idx = rowIdx + i
                .Pos(dataRow.Width, dataRow.Height, colCnt, dataRow.Height).Copy()
                .Pos(dataRow.Width, idx).Paste()


                .Pos(0, idx).Str = r.ユーザID.TrimEnd()
                .Pos(1, idx).Str = r.パスワード
                .Pos(2, idx).Long = r.投票数
                .Pos(3, idx).Str = r.予備１
                .Pos(4, idx).Str = r.予備２
                .Pos(5, idx).Str = r.予備３
                i += 1
            Next
            With .Pos(dataRow.Width, dataRow.Height, colCnt, idx).Attr
                .LineTop = xlLineStyle.xlLineIn
                .LineBottom = xlLineStyle.xlLineIn
                .LineLeft = xlLineStyle.xlLineIn
                .LineRight = xlLineStyle.xlLineIn
            End With
            .CloseBook(True)
        End With
    End Sub
    ''' <summary>
    ''' Exports 投票所M the same way, to columns 0 and 1.
    ''' </summary>
    Public Sub Output投票所M(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1

            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            Dim dataRow As Size = .GetVarNamePos("**データ行", 0)  'EXCEL値取得
            Dim rowIdx As Integer = dataRow.Height
            Dim colCnt As Integer = 1
            Dim idx As Integer = rowIdx
            Dim i As Integer = 0
            For Each r As 投票所MRow In ds.投票所M
                idx = rowIdx + i
                .Pos(dataRow.Width, dataRow.Height, colCnt, dataRow.Height).Copy()
                .Pos(dataRow.Width, idx).Paste()

                .Pos(0, idx).Str = r.投票所コード.TrimEnd()
                .Pos(1, idx).Str = r.投票所名称
                i += 1
            Next
            With .Pos(dataRow.Width, dataRow.Height, colCnt, idx).Attr
                .LineTop = xlLineStyle.xlLineIn
                .LineBottom = xlLineStyle.xlLineIn
                .LineLeft = xlLineStyle.xlLineIn
                .LineRight = xlLineStyle.xlLineIn
            End With
            .CloseBook(True)
        End With
    End Sub
    ''' <summary>
    ''' Exports 投票T the same way, to columns 0–7.
    ''' </summary>
    Public Sub Output投票T(ByVal saveFilePath As String, ByVal baseFilePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1

            Dim ret As Integer = .OpenBook(saveFilePath, baseFilePath)
            If ret < 0 Then Throw New Exception("テンプレートEXCELファイルが取得できませんでした。")
            Dim dataRow As Size = .GetVarNamePos("**データ行", 0)  'EXCEL値取得
            Dim rowIdx As Integer = dataRow.Height
            Dim colCnt As Integer = 7
            Dim idx As Integer = rowIdx
            Dim i As Integer = 0
            For Each r As 投票TRow In ds.投票T
                idx = rowIdx + i
                .Pos(dataRow.Width, dataRow.Height, colCnt, dataRow.Height).Copy()
                .Pos(dataRow.Width, idx).Paste()

                .Pos(0, idx).Str = r.選挙ID.TrimEnd()
                .Pos(1, idx).Str = r.投票券番号.TrimEnd()
                .Pos(2, idx).Str = r.認証日時
                .Pos(3, idx).Str = r.投票日時
                .Pos(4, idx).Long = r.インターネット投票フラグ
                .Pos(5, idx).Str = r.予備１
                .Pos(6, idx).Str = r.予備２
                .Pos(7, idx).Str = r.予備３
                i += 1
            Next
            With .Pos(dataRow.Width, dataRow.Height, colCnt, idx).Attr
                .LineTop = xlLineStyle.xlLineIn
                .LineBottom = xlLineStyle.xlLineIn
                .LineLeft = xlLineStyle.xlLineIn
                .LineRight = xlLineStyle.xlLineIn
            End With
            .CloseBook(True)
        End With
    End Sub
#End Region

#Region "読込関連"
    ''' <summary>
    ''' Reads a sheet laid out like the OutputシステムM output and appends its rows to ds.システムM;
    ''' existing rows in the table are kept.
    ''' </summary>
    Public Sub ReadシステムM(ByVal filePath As String, ByVal ds As DataSet1)

        With L_XlsCreator1
            .ReadBook(filePath)

            'システムM
            Dim lastNum As Integer = GetMaxRowCount(L_XlsCreator1)
            For i As Integer = 1 To lastNum
                ds.システムM.AddシステムMRow(.Pos(0, i).Str, .Pos(1, i).Str, .Pos(2, i).Str, .Pos(3, i).Long)
            Next

            .CloseBook(True)
        End With
    End Sub

    ''' <summary>
    ''' Appends rows to ds.選挙M, reading columns 0–8 in the order Output選挙M writes them.
    ''' </summary>
    Public Sub Read選挙M(ByVal filePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1
            .ReadBook(filePath)

            Dim lastNum As Integer = GetMaxRowCount(L_XlsCreator1)
            For i As Integer = 1 To lastNum
                ds.選挙M.Add選挙MRow(.Pos(0, i).Str, .Pos(1, i).Str, .Pos(2, i).Long, .Pos(3, i).Long, .Pos(4, i).Long, .Pos(5, i).Long, .Pos(6, i).Str, .Pos(7, i).Str, .Pos(8, i).Str)

            Next

            .CloseBook(True)
        End With
    End Sub

    ''' <summary>
    ''' Appends rows to ds.政党M, reading columns 0–8 in the order Output政党M writes them.
    ''' </summary>
    Public Sub Read政党M(ByVal filePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1
            .ReadBook(filePath)

            Dim lastNum As Integer = GetMaxRowCount(L_XlsCreator1)
            For i As Integer = 1 To lastNum
                ds.政党M.Add政党MRow(.Pos(0, i).Str, .Pos(1, i).Str, .Pos(2, i).Str, .Pos(3, i).Long, .Pos(4, i).Long, .Pos(5, i).Str, .Pos(6, i).Str, .Pos(7, i).Str, .Pos(8, i).Str)
            Next

            .CloseBook(True)
        End With
    End Sub

    ''' <summary>
    ''' Appends rows to ds.候補者M, reading columns 0–14 in the order Output候補者M writes them.
    ''' </summary>
    Public Sub Read候補者M(ByVal filePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1
            .ReadBook(filePath)

            Dim lastNum As Integer = GetMaxRowCount(L_XlsCreator1)
            For i As Integer = 1 To lastNum
                ds.候補者M.Add候補者MRow(.Pos(0, i).Str, .Pos(1, i).Str, .Pos(2, i).Str, .Pos(3, i).Str, .Pos(4, i).Str,
                                         .Pos(5, i).Long, .Pos(6, i).Long, .Pos(7, i).Str, .Pos(8, i).Str, .Pos(9, i).Str,
                                         .Pos(10, i).Str, .Pos(11, i).Str, .Pos(12, i).Str, .Pos(13, i).Str, .Pos(14, i).Str)
            Next

            .CloseBook(True)
        End With
    End Sub

    ''' <summary>
    ''' Appends rows to ds.会員M, reading columns 0–5 in the order Output会員M writes them.
    ''' </summary>
    Public Sub Read会員M(ByVal filePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1
            .ReadBook(filePath)

            Dim lastNum As Integer = GetMaxRowCount(L_XlsCreator1)
            For i As Integer = 1 To lastNum
                ds.会員M.Add会員MRow(.Pos(0, i).Str, .Pos(1, i).Str, .Pos(2, i).Long, .Pos(3, i).Str, .Pos(4, i).Str, .Pos(5, i).Str)
            Next

            .CloseBook(True)
        End With
    End Sub

    ''' <summary>
    ''' Appends rows to ds.投票所M from columns 0 and 1.
    ''' </summary>
    Public Sub Read投票所M(ByVal filePath As String, ByVal ds As DataSet1)
        With L_XlsCreator1
            .ReadBook(filePath)

            Dim lastNum As Integer = GetMaxRowCount(L_XlsCreator1)
            For i As Integer = 1 To lastNum
                ds.投票所M.Add投票所MRow(.Pos(0, i).Str, .Pos(1, i).Str)
            Next

            .CloseBook(True)
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Turns each library error event into an Exception whose text is the error number, a colon and
    ''' the library's message.
    ''' </summary>
    Private Sub XlsCreator1_Error(ByVal sender As Object, ByVal e As ExcelCreator.XlsCreatorEventArgs) Handles L_XlsCreator1.Error
        Throw New Exception(e.ErrorNo.ToString + ":" + L_XlsCreator1.ErrorMessage)
    End Sub

#Region "補助関数"
    ''' <summary>
    ''' Counts filled cells down column A from row 0 until the first empty cell, checking at most
    ''' rows 0 to 65536, and returns that count minus the header row. Example: rows 0–3 filled and
    ''' row 4 empty give i = 4, so it returns 3, matching data rows 1–3.
    ''' </summary>
    Private Function GetMaxRowCount(ByVal objXlsCreator As XlsCreator) As Integer
        Dim i As Integer = 0
        Dim rowNum As Integer = 0
        Do
            If objXlsCreator.Pos(0, rowNum).Str = "" Then
                Exit Do
            End If
            i += 1
            rowNum += 1

        Loop While rowNum <= 65536

        Return i - 1

    End Function
    '1 (A列) ～  
    Public Function ConvertToLetter(ByVal iCol As Integer) As String
        '最後のアルファベット
        Dim iAlpha As Integer
        '最後から２番目のアルファベット
        Dim iFirst As Integer
        Dim sCol As String = ""

        ' iFirst is how many full 26-letter blocks come before the column. Example: iCol 28 gives
        ' Int(27 / 26) = 1 and iAlpha 28 − 26 = 2, so the result is "AB"; iCol 26 gives iFirst 0
        ' and iAlpha 26, so the result is "Z".
        iFirst = Int((iCol - 1) / 26)
        iAlpha = iCol - (iFirst * 26)

        If iFirst > 0 Then
            ' Adding 64 maps 1 to "A" in character codes, so iFirst 1 becomes "A".
            sCol = Chr(iFirst + 64)
        End If
        If iAlpha > 0 Then
            sCol = sCol & Chr(iAlpha + 64)
        End If

        Return sCol

    End Function


#End Region

End Class
