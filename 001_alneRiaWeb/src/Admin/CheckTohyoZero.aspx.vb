' Checks that no vote data exists yet before voting is opened, and lets the administrator start
' only when none is found. The start button is disabled and greyed on each Load. The check button
' counts .txt files other than 原本ファイル.txt under three folders built from the first election master
' row, then adds the number of 投票T rows. Only a total of zero re-enables the start button, in that
' same response, and the start button then signs in as the administrator ID through forms
' authentication.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class CheckTohyoZero : Inherits Page

#Region "変数定義"
    Private pageLogger As Logger = Nothing
    Private logProcessForm As String = ""
#End Region

    ''' <summary>
    ''' 画面初期処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckTohyoZero_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init

        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If

        pageLogger = MyProperty.MyLogger
        pageLogger.SetCode(MyProperty.SysCode.ToString)
        pageLogger.SetForm("Web.Admin.CheckTohyoZero", Title)

    End Sub

    ''' <summary>
    ''' ページの読み込み
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【管理画面】"

        logProcessForm = "【" & Me.Title & "】画面"

        If IsPostBack = False Then
            Call pageLogger.Log("操作", logProcessForm & "　表示", "", "")
        End If

        ' This runs on every request, postbacks included. The button therefore shows as enabled
        ' only in the response of a check that has just found no data.
        BtnKaisi.Enabled = False
        BtnKaisi.Style.Add("color", "#ffffff")
        BtnKaisi.Style.Add("cursor", "default")
        BtnKaisi.Style.Add("background", "#ebebeb")

    End Sub

    ''' <summary>
    ''' 照合ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub BtnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCheck.Click

        Call pageLogger.Log("操作", logProcessForm & "　[" & BtnCheck.Text & "]ボタンクリック", "", "")

        ' ----- データの取得 -----
        Dim ds As New DataSet1

        ' ----- 選挙マスタの取得 -----
        Using db As New MyDataBase
            ' All election master rows are loaded, but only the first one supplies the folder
            ' bases. An empty table makes the index 0 below throw.
            db.Fill選挙M全件(ds)
        End Using

        ' ----- パスの取得 -----
        Dim path1 As String = ds.選挙M(0).予備１ & MyProperty.システムＭ.選挙コード & "\"
        Dim path2 As String = ds.選挙M(0).予備２ & MyProperty.システムＭ.選挙コード & "\"
        Dim path3 As String = ds.選挙M(0).予備３ & MyProperty.システムＭ.選挙コード & "\"

        ' ----- 初期条件設定 -----
        Dim sum As Integer = 0

        ' ----- ファイルチェック（Web処理済みファイル(txt)） -----
        Dim dicT As New System.IO.DirectoryInfo(path1)

        ' A missing folder is skipped and adds zero to sum rather than raising an error.
        If dicT.Exists = True Then

            ' AllDirectories also searches every subfolder. For example, a.txt, 原本ファイル.txt and
            ' sub\b.txt give 2.
            For Each itemT As System.IO.FileInfo In dicT.GetFiles("*.txt", System.IO.SearchOption.AllDirectories)

                If System.IO.Path.GetFileName(itemT.FullName) = "原本ファイル.txt" Then

                    ' ----- 原本ファイル.txt -----
                    '       ⇒ 初期値のためチェック対象としない

                Else

                    ' ----- 原本ファイル.txt ではない -----
                    '       ⇒ txtファイルの数を取得
                    sum += 1
                End If
            Next

        End If

        ' ----- ファイルチェック（投票フォルダ -> Web -> *） -----
        Dim dicW As New System.IO.DirectoryInfo(path2)

        If dicW.Exists = True Then

            For Each itemW As System.IO.FileInfo In dicW.GetFiles("*.txt", System.IO.SearchOption.AllDirectories)

                If System.IO.Path.GetFileName(itemW.FullName) = "原本ファイル.txt" Then

                    ' ----- 原本ファイル.txt -----
                    '       ⇒ 初期値のためチェック対象としない

                Else

                    ' ----- 原本ファイル.txt ではない -----
                    '       ⇒ txtファイルの数を取得
                    sum += 1
                End If
            Next

        End If

        ' ----- ファイルチェック（投票フォルダ -> *） -----
        Dim dicF As New System.IO.DirectoryInfo(path3)

        If dicF.Exists = True Then

            For Each itemF As System.IO.FileInfo In dicF.GetFiles("*.txt", System.IO.SearchOption.AllDirectories)

                If System.IO.Path.GetFileName(itemF.FullName) = "原本ファイル.txt" Then

                    ' ----- 原本ファイル.txt -----
                    '       ⇒ 初期値のためチェック対象としない

                Else

                    ' ----- 原本ファイル.txt ではない -----
                    '       ⇒ txtファイルの数を取得
                    sum += 1
                End If
            Next

        End If

        ' ----- データベースチェック -----
        Dim dbCount As Integer = 0

        ' ----- 投票Tの取得 -----
        Using db As New MyDataBase
            ' Reuses ds, which already holds 選挙M, so both tables sit in one DataSet1.
            db.Fill投票T(ds)
        End Using

        ' ----- 投票Tの件数をセット -----
        dbCount = ds.投票T.Rows.Count

        ' ----- データ件数検査 -----
        If sum + dbCount = 0 Then

            ' ----- データが０件（投票データがない場合）⇒ オールOK -----
            LblMessage.Text = "投票データはありません。投票を開始します。"

            ' ----- 開始ボタンの活性 -----
            BtnKaisi.Style.Clear()
            ' Style.Clear first removes the grey inline style set in Page_Load, so the re-enabled
            ' button looks active again.
            BtnKaisi.Enabled = True
        Else
            ' ----- データが１件でもある場合 -----
            LblMessage.Text = "投票データがあります。投票フォルダを確認してください。"
        End If
    End Sub

    Protected Sub BtnKaisi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnKaisi.Click

        Call pageLogger.Log("操作", logProcessForm & "　[" & BtnKaisi.Text & "]ボタンクリック", "", "")

        ' Issues a non-persistent forms-authentication cookie for the administrator ID and
        ' redirects to the return URL or the configured default page.
        System.Web.Security.FormsAuthentication.RedirectFromLoginPage(MyProperty.システムＭ.管理者ID, False)

    End Sub

    Private Sub btnBack_ServerClick(sender As Object, e As EventArgs) Handles btnBack.ServerClick

        Call pageLogger.Log("操作", logProcessForm & "　[もどる]ボタンクリック", "", "")

        ' メニューへ
        Response.Redirect("Menu.aspx")

    End Sub


End Class
