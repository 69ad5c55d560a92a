''' <summary>
''' Lets an administrator download the システムM table as an Excel workbook and replace it from an
''' uploaded one. For a download, the button handler fills DataSet1 from MyDataBase, has MyExcel
''' write it into a copy of the システムM template in the temporary folder, and then calls DownloadExcel
''' to send that file. For an upload, the handler stores the posted file in the temporary folder,
''' parses it into DataSet1, and passes the rows to DeleteInsertシステムM only if parsing raised no
''' exception. Init must run first because every handler writes through the logger it assigns, and
''' Load supplies the log prefix.
''' </summary>
Public Class MaintenanceSystem
    Inherits System.Web.UI.Page

    ''' <summary>共通：定数【エクセルシート名】</summary>
    Private Const CON_EXCEL_NAME As String = "システムＭ"

    Private logger As Logger = Nothing
    ''' <summary>
    ''' Assigned in Page_Load on each request, including postbacks, because the button handlers that
    ''' use it fire after Load.
    ''' </summary>
    Private logProcessForm As String = ""

    ''' <summary>初期処理</summary>
    ''' <remarks></remarks>
    Private Sub MaintenanceSystem_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        ' The logger is kept in MyProperty for the current request and is taken from the
        ' application logger only when the request has none yet.
        If (MyProperty.MyLogger Is Nothing) Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        Me.logger = MyProperty.MyLogger
        Me.logger.SetCode(MyProperty.SysCode.ToString())

        Me.logger.SetForm("Web.Admin.MaintenanceSystem", Me.Title)
    End Sub

    ''' <summary>画面読み込み</summary>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'タイトル再セット
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称 + "【管理画面】"

        Me.logProcessForm = "【" & Me.Title & "】画面"
        ' Postbacks are not logged here, since each button logs its own click.
        If (Page.IsPostBack = False) Then
            Me.logger.Log("操作", Me.logProcessForm + "　表示", "", "")
        End If
    End Sub

    ''' <summary>「ダウンロード」ボタンクリック</summary>
    ''' <remarks></remarks>
    Protected Sub BtnDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDownload.Click
        Me.logger.Log("操作", Me.logProcessForm + "　[" & BtnDownload.Text & "]ボタンクリック", "", "")

        'DataSet取得
        Dim ds As New DataSet1
        Using db As New MyDataBase()
            db.FillシステムM(ds)
        End Using

        '一時ファイルを出力する（ダウンロードをすることはできなかったため、いったんサーバ内にifileを出力）
        'EXCELファイル作成
        Dim filePath As String = MyProperty.TEMPフォルダパス & CON_EXCEL_NAME & DateTime.Now.ToString("yyyyMMddHHmmss") & ".xls.bak"
        Dim templatePath As String = MyProperty.EXCELテンプレートフォルダパス & "システムＭ.xls"

        Using myExcel As New MyExcel()
            myExcel.OutputシステムM(filePath, templatePath, ds)
        End Using

        ' Control does not come back from this call, because DownloadExcel ends the response.
        Me.DownloadExcel(filePath)
    End Sub

    ''' <summary>「アップロード」ボタンクリック</summary>
    ''' <remarks></remarks>
    Protected Sub BtnUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnUpload.Click
        Me.logger.Log("操作", Me.logProcessForm + "　[" & BtnUpload.Text & "]ボタンクリック", "", "")

        ' An empty FileName means no file was posted, so the handler stops before anything is
        ' written to disk or to the table.
        If FileUpload1.FileName.TrimEnd = String.Empty Then
            LblMessage.Text = "アップロードファイルを指定してください。"
            Return
        End If

        Dim filePath As String = MyProperty.TEMPフォルダパス & "UP_" & CON_EXCEL_NAME & DateTime.Now.ToString("yyyyMMddHHmmss") & ".xls.bak"
        ' MyExcel reads from a path, so the posted file is first written into the temporary
        ' folder, where it remains afterwards.
        FileUpload1.SaveAs(filePath)

        'ファイルからデータセットに取り込み
        Dim ds As New DataSet1
        Try
            Using myExcel As New MyExcel()
                myExcel.ReadシステムM(filePath, ds)
            End Using
        Catch ex As Exception
            LblMessage.Text = "アップロードしたエクセルのフォーマットが不正です。"
            Return
        End Try

        'テーブル更新
        Using db As New MyDataBase()
            ' Runs only after a complete read, and any exception here propagates to the page.
            db.DeleteInsertシステムM(ds)
        End Using

        'ファイルが正しいときのメッセージ
        LblMessage.Text = String.Format("アップロードが完了しました。{0}件", ds.システムM.Rows.Count.ToString)
    End Sub

    ''' <summary>ダウンロード（データシート）実行</summary>
    ''' <param name="filePath">ダウンロードファイルフルパス</param>
    ''' <remarks></remarks>
    Private Sub DownloadExcel(ByVal filePath As String)
        '共通処理

        Response.Clear()

        ' The download name combines election code, polling place code, sheet name and a
        ' minute-precision timestamp, independent of the server file name.
        Dim fileName As String = MyProperty.システムＭ.選挙コード & MyProperty.システムＭ.投票所コード & CON_EXCEL_NAME & DateTime.Now.ToString("yyyyMMddHHmm") & ".xls"
        ' Uri.EscapeDataString percent-encodes the UTF-8 bytes of the name, which the filename*
        ' parameter requires so that full-width characters survive.
        Response.AppendHeader("Content-Disposition", "Attachment; filename*=utf-8''" & Uri.EscapeDataString(fileName))
        Response.ContentType = "application/msexcel"

        Response.WriteFile(filePath)
        ' Ending the response keeps page markup from being appended after the workbook bytes.
        Response.End()
    End Sub

    ''' <summary>「もどる」ボタンクリック</summary>
    ''' <remarks></remarks>
    Private Sub btnBack_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.ServerClick
        ' Response.Redirect also ends the current response, so nothing after the redirect runs.
        Me.logger.Log("操作", Me.logProcessForm + "　[もどる]ボタンクリック", "", "")

        '遷移
        Response.Redirect("Menu.aspx")
    End Sub
End Class
