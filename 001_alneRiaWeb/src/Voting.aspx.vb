' Records one vote. It checks the session, rejects a voter who has already voted in this election,
' inserts the vote row, then writes the vote file. If the file fails, it deletes the inserted row.
' blnOK gates each step, so the first failure skips the rest and intError/strError describe it. On
' success the page moves to Voted.aspx after a delay. On failure the error pair goes into session
' and the user is sent to ErrorVote.aspx. It also stores the election and candidate names in
' session for later pages.
Imports alneRia.Web.DataSet1TableAdapters

Public Class Voting
    Inherits System.Web.UI.Page

#Region "Member"
    Private logger As Logger = Nothing 'ログオブジェクト
    Private logProcessForm As String = "" '操作ログ出力用画面名
#End Region

#Region "初期化"
    Private Sub Voting_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString())
        logger.SetForm("Web.Voting", Title)
    End Sub
#End Region

#Region "コントロールイベント"
    ''' <summary>
    ''' ページロード
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Postbacks do nothing; the vote is recorded only on the initial request.
        If IsPostBack Then
        Else

            logger.SetUser(Request.UserHostAddress, "")

            Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称

            logProcessForm = "【" & Title & "】画面"
            logger.Log("操作", logProcessForm & "　表示", "", "")

            '処理成否フラグ
            Dim blnOK As Boolean = True
            ' エラーフラグ  0:処理キャンセル   1:投票済み   2:ファイル作成失敗
            Dim intError As Integer = 0
            Dim strError As String = ""

            ' Here a missing voter ID goes to the error page instead of throwing.
            If IsNothing(Session("_投票者ID")) Then
                blnOK = False
                intError = MyEnum.投票エラー.タイムアウト
                strError = "セッションタイムアウト、もしくは認証エラーが発生しました。最初の画面からやり直してください。"
            End If

            If blnOK Then
                '選挙
                Using data As New MyDataBase
                    LtlSenkyoMei.Text = data.Get選挙名称By選挙ID(CStr(Session("_選挙ID")))
                End Using

                '投票した選挙に他でも投票したとしたら重複投票のため処理を中止する。

                If MyUtility.Is投票済み(CStr(Session("_選挙ID")), CStr(Session("_投票者ID"))) Then
                    ' A duplicate vote reuses the DB登録 code, and the message names both IDs.
                    blnOK = False
                    intError = MyEnum.投票エラー.DB登録
                    strError = String.Format("投票済みの選挙に２重投票しようとしました。選挙ID：{0}、投票者ID：{1}", Session("_選挙ID"), Session("_投票者ID"))
                End If

            End If

            ' One timestamp is taken and used as the vote time of the inserted row.
            Dim dtmNow As Date = DateTime.Now
            Dim intVotedMethod As Integer = 0

            '候補者投票処理
            Dim intRecCnt As Integer = 0

            If blnOK Then

                ' The vote method is 1 for internet voting and 0 otherwise.
                If MyProperty.システムＭ.Isインターネット投票型 Then intVotedMethod = 1

                Using data As New MyDataBase
                    intRecCnt = data.Insert投票T(CStr(Session("_選挙ID")), CStr(Session("_投票者ID")), CStr(Session("_認証日時")), dtmNow, intVotedMethod)
                End Using

                ' Zero affected rows counts as a failed insert, with an empty message.
                If intRecCnt <= 0 Then
                    blnOK = False
                    intError = MyEnum.投票エラー.DB登録
                    strError = ""
                End If
            End If

            ' The file is written only after the row is inserted, so a file failure can be undone
            ' by deleting that row.
            If blnOK Then '投票ファイル作成
                Using file As New MyFile
                    Dim strFileName As String = file.Get投票ファイル名(MyProperty.システムＭ.選挙コード, Session("_選挙ID"), MyProperty.システムＭ.投票所コード, CStr(Session("_投票者ID")))

                    ' Kept in session with the candidate name below for later pages.
                    Session("_選挙名称") = LtlSenkyoMei.Text
                    Dim ds As New DataSet1
                    Using data As New MyDataBase
                        data.Fill候補者MBy選挙ID候補者ID(ds, CStr(Session("_選挙ID")), CStr(Session("_候補者ID")))
                    End Using
                    If Session("_候補者ID") = "blank" Then
                        Session("_候補者名称") = "白票"
                    Else
                        Session("_候補者名称") = ds.候補者M(0).候補者名称
                    End If
                    ' Save投票ファイル returns error text, and an empty string means success.
                    strError = file.Save投票ファイル(strFileName, CStr(Session("_選挙ID")) _
                                                    , CStr(Session("_選挙名称")) _
                                                    , CStr(Session("_候補者ID")) _
                                                    , CStr(Session("_候補者名称")) _
                                                    , CStr(Session("_投票数")))
                End Using

                If strError.Length > 0 Then
                    Using data As New MyDataBase
                        ' Removes the row inserted above, so the voter is not marked as voted
                        ' without a file.
                        intRecCnt = data.Delete投票T(CStr(Session("_選挙ID")), CStr(Session("_投票者ID")))
                    End Using

                    blnOK = False
                    intError = MyEnum.投票エラー.ファイル出力
                End If
            End If

            If blnOK Then
                body1.Attributes("onload") = "setTimeout('location.replace(""Voted.aspx"");', " & MyConstant.自動画面遷移時間ミリ秒 & ");"

            Else
                'エラーページに遷移
                Dim ErrInfo = New KeyValuePair(Of Integer, String)(intError, strError)
                ' ErrorVote.aspx receives the error code and message through this session entry.
                Session("_投票エラー情報") = ErrInfo

                ' Response.Redirect ends the response by default, so the applet line below runs
                ' only on success.
                Response.Redirect("ErrorVote.aspx")
            End If

            ' Outside internet voting, a zero-size TimerOff applet is written into the page.
            If Not MyProperty.システムＭ.Isインターネット投票型 Then
                LtlTimerOff.Text = "<APPLET CODE=""TimerOff.class"" ARCHIVE=""TimerOff.jar"" WIDTH=""0"" HEIGHT=""0"" MAYSCRIPT></APPLET>"
            End If
        End If
    End Sub
#End Region

End Class
