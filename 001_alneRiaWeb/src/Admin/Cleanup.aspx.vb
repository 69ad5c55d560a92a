''' <summary>
''' Admin page that wipes either the vote data or all data. Each wipe runs only when the admin
''' password is re-entered here; the input is trimmed before it is compared.
''' </summary>
Public Class Cleanup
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
    Private Sub Cleanup_Init(sender As Object, e As System.EventArgs) Handles Me.Init

        ' The logger is held in MyProperty for the current request, which creates it on first use;
        ' only the code and the form name are reset here.
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        pageLogger = MyProperty.MyLogger

        '選挙コード設定
        pageLogger.SetCode(MyProperty.SysCode.ToString)
        '画面ID、画面名設定
        pageLogger.SetForm("Web.Admin.Cleanup", Me.Title)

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
        ' The display is logged only on the first request. Postbacks are logged by the button
        ' handlers instead.
        If Not IsPostBack Then
            '操作ログ出力
            pageLogger.Log("操作", logProcessForm & "　表示", "", "")
        End If

    End Sub
#End Region

#End Region

#Region "画面項目イベント"
#Region "投票データ初期化 クリック"
    ''' <summary>
    ''' [投票データ初期化]クリック
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Protected Sub BtnClear1_Click(sender As Object, e As System.EventArgs) Handles BtnClear1.Click

        '操作ログ出力
        pageLogger.Log("操作", logProcessForm & "　[" & Me.BtnClear1.Text & "]ボタンクリック", "", "")

        'パスワードのチェック
        If Me.TxtPass1.Text.Trim = String.Empty Then
            'エラーメッセージ表示
            LblMessage1.Text = "パスワードが未入力です。"
        ElseIf Me.TxtPass1.Text.Trim = MyProperty.システムＭ.管理者パスワード Then

            '初期化処理
            Using dbManager As New MyDataBase
                ' Rows are deleted before files. If this call throws, the file step is skipped and
                ' no completion message is set.
                dbManager.Delete投票券T投票T()
            End Using

            '全ファイル削除
            Try
                Using fileManager As New MyFile
                    fileManager.Delete投票ファイル()
                End Using
            Catch ex As Exception
                ' A failed file delete is retried once after 3 seconds. If the retry also throws,
                ' the exception leaves the handler and no completion message is shown.
                Threading.Thread.Sleep(3000)
                Using fileManager As New MyFile
                    fileManager.Delete投票ファイル()
                End Using
            End Try

            '完了メッセージ表示
            LblMessage1.Text = "投票データの初期化が正常に終了しました。"
        Else
            'エラーメッセージ表示
            LblMessage1.Text = "パスワードが違います。"
        End If

    End Sub
#End Region

#Region "全データ初期化 クリック"
    ''' <summary>
    ''' [全データ初期化]クリック
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Protected Sub BtnClear2_Click(sender As Object, e As System.EventArgs) Handles BtnClear2.Click

        '操作ログ出力
        pageLogger.Log("操作", logProcessForm & "　[" & Me.BtnClear2.Text & "]ボタンクリック", "", "")

        'パスワードのチェック
        If Me.TxtPass2.Text.Trim = String.Empty Then
            'エラーメッセージ表示
            LblMessage2.Text = "パスワードが未入力です。"
        ElseIf Me.TxtPass2.Text.Trim = MyProperty.システムＭ.管理者パスワード Then

            '初期化処理
            ' MyFile reads the vote folders from 選挙M, which DeleteAll empties, so it reads them first.
            Using fileManager As New MyFile : End Using
            Using dbManager As New MyDataBase
                ' Same steps as the vote-data wipe, except that DeleteAll is called. The file
                ' deletion that follows is identical.
                dbManager.DeleteAll()
            End Using

            '全ファイル削除
            Try
                Using fileManager As New MyFile
                    fileManager.Delete投票ファイル()
                End Using
            Catch ex As Exception
                Threading.Thread.Sleep(3000)
                Using fileManager As New MyFile
                    fileManager.Delete投票ファイル()
                End Using
            End Try

            '完了メッセージ表示
            LblMessage2.Text = "全データの初期化が正常に終了しました。"
        Else
            'エラーメッセージ表示
            LblMessage2.Text = "パスワードが違います。"
        End If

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
