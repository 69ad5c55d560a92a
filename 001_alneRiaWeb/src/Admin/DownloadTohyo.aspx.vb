' Exports the 投票T data as an Excel download for the admin screens. Init points the shared logger
' at this page's code and form ID, and Load sets the browser title and logs the first display. The
' download click fills a DataSet1 through MyDataBase, has MyExcel write it into a timestamped temp
' file from a template, and then streams that file back through DownloadExcel.
Imports Microsoft.VisualBasic.FileIO

Public Class DownloadTohyo
    Inherits System.Web.UI.Page

    '雛形Excelテンプレート名
    Private Const CON_EXCEL_NAME As String = "投票Ｔ"

#Region "変数定義"
    ''' <summary>ロガー</summary>
    Private pageLogger As Logger = Nothing
    ''' <summary>操作・処理ログ用画面名</summary>
    Private logProcessForm As String = ""
#End Region

#Region "画面イベント"

#Region "page_Init"
    ''' <summary>
    ''' page_Init
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub DownloadTohyo_Init(sender As Object, e As System.EventArgs) Handles Me.Init

        ' An existing logger in MyProperty is reused; only when none is set is
        ' My.Application.Logger stored there, and in both cases the code and form are then set for
        ' this page.
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        pageLogger = MyProperty.MyLogger

        '選挙コード設定
        pageLogger.SetCode(MyProperty.SysCode.ToString)
        '画面ID、画面名設定
        pageLogger.SetForm("Web.Admin.DownloadTohyo", Me.Title)

    End Sub
#End Region

#Region "page_Load"
    ''' <summary>
    ''' page_Load
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'ブラウザのタイトルに選挙名称を設定
        Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【管理画面】"
        '操作・処理ログ用画面名設定
        logProcessForm = "【" & Me.Title & "】画面"
        ' Only the first display is logged, because postbacks from the buttons log their own
        ' click.
        If Not IsPostBack Then
            '操作ログ出力
            pageLogger.Log("操作", logProcessForm & "　表示", "", "")
        End If

    End Sub
#End Region

#End Region

#Region "画面項目イベント"
#Region "投票データダウンロード クリック"
    ''' <summary>
    ''' [投票データダウンロード]クリック
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Protected Sub BtnDownload_Click(sender As Object, e As System.EventArgs) Handles BtnDownload.Click

        '操作ログ出力
        pageLogger.Log("操作", logProcessForm & "　[" & Me.BtnDownload.Text & "]ボタンクリック", "", "")

        'データセットクラス宣言
        Dim myDs As New DataSet1

        'DBから取得したデータ をデータセットに格納
        Using dbManager As New MyDataBase
            ' The DataSet is filled inside the Using block, so the database manager is disposed
            ' before the Excel work starts.
            dbManager.Fill投票T(myDs)
        End Using

        'エクセル関連の変数定義
        Dim excelFilePath As String = MyProperty.TEMPフォルダパス & CON_EXCEL_NAME & System.DateTime.Now.ToString("yyyyMMddHHmmss") & ".xls.bak"
        Dim excelFormatFilePath As String = MyProperty.EXCELテンプレートフォルダパス & "投票Ｔ.xls"

        ' Output投票T receives the new temp path, the template path and the filled DataSet, and
        ' DownloadExcel then sends whatever was written at that temp path.
        Using excelManager As New MyExcel
            'Excel出力
            excelManager.Output投票T(excelFilePath, excelFormatFilePath, myDs)
        End Using

        'テンポラリのEXCELファイルダウンロード
        DownloadExcel(excelFilePath)

    End Sub
#End Region

#Region "EXCELダウンロードメソッド"
    ''' <summary>
    ''' EXCELダウンロードメソッド
    ''' </summary>
    ''' <param name="filePath">ダウンロードファイルパス</param>
    ''' <remarks></remarks>
    Private Sub DownloadExcel(ByVal filePath As String)

        'クライアント応答クリア
        Response.Clear()
        'ダウンロードEXCELファイル名を設定
        Dim strFileName As String = MyProperty.システムＭ.選挙コード & MyProperty.システムＭ.投票所コード & CON_EXCEL_NAME & System.DateTime.Now.ToString("yyyyMMddHHmmss") & ".xls"
        ' The name is percent-encoded as UTF-8 in filename* so the full-width characters survive.
        ' It takes its own 14-digit timestamp, so it can differ from the temp file's name by the
        ' seconds between the two calls.
        Response.AppendHeader("Content-Disposition", "Attachment; filename*=utf-8''" & Uri.EscapeDataString(strFileName))
        Response.ContentType = "application/msexcel"
        'テンポラリEXCELファイル出力
        Response.WriteFile(filePath)
        ' Response.End stops the rest of the page from rendering, so only the file bytes reach the
        ' client.
        Response.End()

    End Sub
#End Region

#Region "戻る ServerClick"
    ''' <summary>
    ''' 戻る ServerClick
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnBack_ServerClick(sender As Object, e As System.EventArgs) Handles btnBack.ServerClick

        '操作ログ出力
        pageLogger.Log("操作", logProcessForm & "　[もどる]ボタンクリック", "", "")

        'メニューへ遷移する
        Response.Redirect("Menu.aspx")

    End Sub
#End Region
#End Region

End Class
