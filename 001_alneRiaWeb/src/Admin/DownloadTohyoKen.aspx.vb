' Exports every 投票券T row as an Excel download for the admin screens, in the same way as the 投票T
' download. Init attaches the shared logger to this page, and Load titles the page and logs the
' first display. The download click fills DataSet1, writes it through MyExcel into a temp file
' built from the 投票券Ｔ template, and sends that file with DownloadExcel. The back button logs the
' click and redirects to Menu.aspx.
Imports Microsoft.VisualBasic.FileIO

Public Class DownloadTohyoKen
    Inherits System.Web.UI.Page

    '雛形Excelテンプレート名
    Private Const CON_EXCEL_NAME As String = "投票券Ｔ"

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
    Private Sub DownloadTohyoKen_Init(sender As Object, e As System.EventArgs) Handles Me.Init

        ' The logger is created from My.Application.Logger only when MyProperty holds none;
        ' otherwise the held one is reused with this page's code and form ID.
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        pageLogger = MyProperty.MyLogger

        '選挙コード設定
        pageLogger.SetCode(MyProperty.SysCode.ToString)
        '画面ID、画面名設定
        pageLogger.SetForm("Web.Admin.DownloadTohyoKen", Me.Title)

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
        ' Button postbacks skip this log entry and record their own click instead.
        If Not IsPostBack Then
            '操作ログ出力
            pageLogger.Log("操作", logProcessForm & "　表示", "", "")
        End If

    End Sub
#End Region

#End Region

#Region "画面項目イベント"
#Region "投票券データダウンロード クリック"
    ''' <summary>
    ''' [投票券データダウンロード]クリック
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
            ' Fill投票券T全件 loads the rows into myDs before the Using block disposes the database
            ' manager.
            dbManager.Fill投票券T全件(myDs)
        End Using

        'エクセル関連の変数定義
        Dim excelFilePath As String = MyProperty.TEMPフォルダパス & CON_EXCEL_NAME & System.DateTime.Now.ToString("yyyyMMddHHmmss") & ".xls.bak"
        ' The template and output paths are built by plain concatenation, so both folder
        ' properties must already end in a separator.
        Dim excelFormatFilePath As String = MyProperty.EXCELテンプレートフォルダパス & "投票券Ｔ.xls"

        ' The temp file ends in ".xls.bak" and takes a 14-digit year-to-second stamp, so two
        ' clicks in the same second produce the same path.
        Using excelManager As New MyExcel
            'Excel出力
            excelManager.Output投票券T(excelFilePath, excelFormatFilePath, myDs)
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
        Dim strFileName As String = MyProperty.システムＭ.選挙コード & MyProperty.システムＭ.投票所コード & CON_EXCEL_NAME & System.DateTime.Now.ToString("yyyyMMddHHmm") & ".xls"
        ' The client's name uses only a 12-digit stamp to the minute, unlike the 14-digit temp
        ' name. It is UTF-8 percent-encoded in filename* so the full-width characters survive.
        Response.AppendHeader("Content-Disposition", "Attachment; filename*=utf-8''" & Uri.EscapeDataString(strFileName))
        Response.ContentType = "application/msexcel"
        'テンポラリEXCELファイル出力
        Response.WriteFile(filePath)
        ' Ending the response here keeps page markup from being appended after the Excel bytes.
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
