' Produces the daily aggregate report as an Excel download. Init first checks the session ID set
' by the login page; without one, the request ends in a redirect before Load or the click handler
' can run. On download, 選挙M rows are loaded and MyFile fills vote-count data into the same DataSet
' for each election ID. MyExcel then writes that DataSet through a template into a timestamped
' .bak file in the temp folder. That file is streamed to the browser under a friendlier name.
Imports System.IO

Public Class ReportDaily
    Inherits System.Web.UI.Page

    Private Const CON_EXCEL_NAME As String = "集計結果報告書(日計)"

    Private logger As Logger = Nothing
    Private logProcessForm As String = ""

    Private Sub ReportDaily_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        Page.Header.Title = MyProperty.システムＭ.選挙コード名称 + "【開票画面】"

        If MyProperty.MyLogger Is Nothing Then MyProperty.MyLogger = My.Application.Logger
        logger = MyProperty.MyLogger
        ' SysCode is not assigned on this page, so the logged code is whatever MyProperty.SysCode
        ' already holds, such as the WEB開票 value set by the login page.
        logger.SetCode(MyProperty.SysCode.ToString())
        logger.SetForm("Web.Aggregate.ReportDaily", Title)

        Dim mUserID As String

        ' A missing key yields Nothing, which IsNullOrEmpty catches. A non-String value makes
        ' DirectCast throw, and the Catch turns that into an empty ID, so both cases count as not
        ' logged in.
        Try
            mUserID = DirectCast(Session("_認証ID"), String)
        Catch ex As Exception
            mUserID = String.Empty
        End Try

        If String.IsNullOrEmpty(mUserID) Then
            logger.Log("処理", "【" + Title + "】画面" + "　認証NG", "", "")
            ' Redirect ends the response, so Load and the button handlers never run for a request
            ' without a session ID.
            Response.Redirect("Login.aspx")
        Else
            MyProperty.mUserID = mUserID
        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        logProcessForm = "【" + Title + "】画面"

        If IsPostBack = False Then
            logger.Log("操作", logProcessForm + "　表示", "", "")
        End If

        Dim mFolderPath As String
        mFolderPath = MyProperty.システムＭ.集計済フォルダパス + MyProperty.システムＭ.選挙コード
        Dim fileCount As Integer
        ' Every .txt file at any depth under the election's aggregated folder counts. With even
        ' one present, the download button asks for confirmation in the browser, and cancelling
        ' stops the postback.
        fileCount = Directory.GetFiles(mFolderPath, "*.txt", System.IO.SearchOption.AllDirectories).Length
        If fileCount > 0 Then
            BtnDownload.Attributes.Add("onclick", "return confirm('一度集計していますが再集計しますか？');")
        End If

    End Sub

    Protected Sub BtnDownload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnDownload.Click

        logger.Log("操作", logProcessForm + "　[ダウンロード]ボタンクリック", "", "")

        Dim ds As New DataSet1
        Using db As New MyDataBase
            db.Fill選挙M(ds)
        End Using

        Dim fileCount As Integer = 0
        Dim CsvFileName As String = ""

        For Each tbl選挙MRow As DataSet1.選挙MRow In ds.選挙M

            ' Reset for each election row, so a count left over from the previous row cannot
            ' register a stale CsvFileName.
            fileCount = 0

            Using file As New MyFile
                '一旦集計は行っている前提
                file.Fill日時投票数(tbl選挙MRow.選挙ID.TrimEnd, ds, False, ChkAll.Checked, fileCount, CsvFileName)
            End Using

            ' Only rows whose fileCount comes back above zero register CsvFileName with that
            ' count.
            If fileCount > 0 Then
                Using file As New MyFile
                    'リスト格納
                    file.Add集計済ファイル(CsvFileName, fileCount)
                End Using
            End If

        Next

        ' The seconds-precision timestamp separates temp files from downloads made within the same
        ' minute. False is passed to both MyFile and MyExcel here, where the hourly page passes
        ' True.
        Dim mBackupFilePath As String = MyProperty.TEMPフォルダパス + CON_EXCEL_NAME + DateTime.Now.ToString("yyyyMMddHHmmss") + ".xls.bak"
        Dim mExcelTemplateFilePath As String = MyProperty.EXCELテンプレートフォルダパス + "集計結果報告書(日計).xls"

        Using excel As New MyExcel
            excel.Output集計結果報告書日計(mBackupFilePath, mExcelTemplateFilePath, ds, False, ChkAll.Checked)
        End Using

        DownloadExcel(mBackupFilePath)

    End Sub

    Private Sub DownloadExcel(ByVal filePath As String)

        ' Discards any buffered page output so only the Excel bytes reach the client.
        Response.Clear()

        Dim mFileName As String = MyProperty.システムＭ.選挙コード
        ' With ChkAll unchecked, the name is built as election code + polling-station code +
        ' report name + yyyyMMddHHmm + ".xls". With ChkAll checked, the polling-station code is
        ' left out.
        If ChkAll.Checked = False Then
            mFileName = mFileName + MyProperty.システムＭ.投票所コード
        End If

        mFileName = mFileName + CON_EXCEL_NAME + DateTime.Now.ToString("yyyyMMddHHmm") + ".xls"

        ' filename* carries the name percent-encoded as UTF-8, so the Japanese characters survive
        ' into the browser's save dialog.
        Response.AppendHeader("Content-Disposition", "Attachment; filename*=utf-8''" & Uri.EscapeDataString(mFileName))
        Response.ContentType = "application/msexcel"

        Response.WriteFile(filePath)
        ' End stops page processing so no page markup follows the file bytes.
        Response.End()

    End Sub


    Private Sub btnBack_ServerClick(sender As Object, e As EventArgs) Handles btnBack.ServerClick

        logger.Log("操作", logProcessForm + "　[もどる]ボタンクリック", "", "")

        Response.Redirect("Menu.aspx")

    End Sub

End Class
