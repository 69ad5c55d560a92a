' Lets an admin export the 会員M table to an Excel file and replace that table from an uploaded
' Excel file. Init binds the shared request logger, Load rebuilds the log label, and each button
' handler logs its click before acting. Download fills a DataSet1 from MyDataBase and has MyExcel
' render it onto a template into a timestamped temp file, which DownloadExcel then streams. Upload
' saves the posted file to the temp folder, reads it into a DataSet1 through MyExcel, and passes
' those rows to DeleteInsert会員M.
Partial Public Class MaintenanceKaiin
    Inherits System.Web.UI.Page

#Region " 定数 "
    ''' <summary>
    ''' Used both as the prefix of the temp export file and inside the downloaded file name.
    ''' </summary>
    Private Const CON_EXCEL_NAME = "会員Ｍ"
#End Region


#Region " コントロール変数 "
    Private pageLogger As Logger = Nothing

    ''' <summary>
    ''' Label of the form "【title】画面" used in every log message; Page_Load rebuilds it on each
    ''' request because page fields do not survive between requests.
    ''' </summary>
    Private logProcessForm As String = ""
#End Region


#Region " 標準イベント "

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MaintenanceKaiin_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        ' When the current request has no logger in MyProperty, the application logger is
        ' assigned to it.
        If MyProperty.MyLogger Is Nothing Then
            ' Init runs before Load and the click handlers, so pageLogger is set before any of
            ' them logs.
            MyProperty.MyLogger = My.Application.Logger
        End If

        Me.pageLogger = MyProperty.MyLogger

        pageLogger.SetCode(MyProperty.SysCode.ToString)
        pageLogger.SetForm("Web.Admin.MaintenanceKaiin", Me.Title)


    End Sub
    ''' <summary>
    ''' 画面初期表示処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Set before the postback check so the header title is applied on postbacks too.
        Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【管理画面】"

        logProcessForm = "【" & Me.Title & "】画面"

        ' Only the first display is logged; each postback is logged by the handler it triggers.
        If IsPostBack = True Then
            Return
        End If

        'ログ
        pageLogger.Log("操作", logProcessForm + "　表示", "", "")


    End Sub
#End Region


#Region " ポストバック処理 "

    ''' <summary>
    ''' データダウンロードボタン押下
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub BtnDownload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnDownload.Click

        pageLogger.Log("操作", logProcessForm + "　[" + BtnDownload.Text + "]ボタンクリック", "", "")

        Dim ds As New DataSet1

        '該当データ取得
        Using db As New MyDataBase
            ' The Using block closes the database before the Excel work starts.
            db.Fill会員M(ds)
        End Using

        '帳票作成
        Dim strTempFilePath As String = MyProperty.TEMPフォルダパス + CON_EXCEL_NAME + DateTime.Now.ToString("yyyyMMddHHmmss") + ".xls.bak"
        Dim strFormatFilePath As String = MyProperty.EXCELテンプレートフォルダパス + "会員Ｍ.xls"
        Using myExcel As New MyExcel
            myExcel.Output会員M(strTempFilePath, strFormatFilePath, ds)
        End Using

        'Excelダウンロード実行
        DownloadExcel(strTempFilePath)

    End Sub

    ''' <summary>
    ''' データアップロードボタン押下
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub BtnUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnUpload.Click

        pageLogger.Log("操作", logProcessForm + "　[" + BtnUpload.Text + "]ボタンクリック", "", "")

        ' TrimEnd makes a name made only of trailing spaces count as no file chosen.
        If FileUpload1.FileName.TrimEnd = String.Empty Then
            LblMessage.Text = "アップロードファイルを指定してください。"
            Return
        End If


        'アップロードファイルを一時保存
        Dim strTempFilePath As String = MyProperty.TEMPフォルダパス + "UP_会員Ｍ" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".xls.bak"
        FileUpload1.SaveAs(strTempFilePath)

        'データ読み込み
        Dim ds As New DataSet1
        ' Only read failures are caught here, so an unreadable file returns before the database is
        ' touched; exceptions from SaveAs or DeleteInsert会員M propagate out of this handler.
        Try
            Using myExcel As New MyExcel
                myExcel.Read会員M(strTempFilePath, ds)
            End Using

        Catch ex As Exception
            '読み込み処理で例外が発生した場合
            LblMessage.Text = "アップロードしたエクセルのフォーマットが不正です。"
            Return
        End Try

        'データ書き込み
        Using db As New MyDataBase
            ' Reached only after the whole file was read into ds without an exception.
            db.DeleteInsert会員M(ds)
        End Using

        ' The count is the rows the read put into ds; for example, 3 rows read shows
        ' "アップロードが完了しました。3件".
        LblMessage.Text = String.Format("アップロードが完了しました。{0}件", ds.会員M.Rows.Count.ToString)

    End Sub

#End Region

    ''' <summary>
    ''' Excelダウンロードを実行する
    ''' </summary>
    ''' <param name="filePath">一時作成エクセルファイルパス</param>
    ''' <remarks></remarks>
    Private Sub DownloadExcel(ByVal filePath As String)

        ' Clear drops any buffered page output so the response carries only the Excel file.
        Response.Clear()

        Dim strDownloadFileName As String = MyProperty.システムＭ.選挙コード + MyProperty.システムＭ.投票所コード + CON_EXCEL_NAME + DateTime.Now.ToString("yyyyMMddHHmm") + ".xls"
        ' The name is percent-encoded as UTF-8 so its full-width characters survive in the header;
        ' it is stamped to the minute, unlike the temp file.
        Response.AppendHeader("Content-Disposition", "Attachment; filename*=utf-8''" & Uri.EscapeDataString(strDownloadFileName))

        Response.ContentType = "application/msexcel"
        Response.WriteFile(filePath)
        ' End stops page processing here, so no page markup is appended after the file.
        Response.End()

    End Sub

#Region " その他ボタンイベント "
    ''' <summary>
    ''' 戻るボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnBack_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.ServerClick

        pageLogger.Log("操作", logProcessForm + "　[もどる]ボタンクリック", "", "")

        ' Redirect ends this request and sends the browser to the menu.
        Response.Redirect("Menu.aspx")

    End Sub

#End Region
End Class
