' Shows the confirmation page after a vote, reading the election and the chosen candidate by the
' IDs held in session. The election's list and single-view display patterns decide the container
' CSS class and whether name and party literals are filled. The helper functions supply the
' opening span for the name. Voted_Init must run before Page_Load because it sets the logger. All
' work happens on the first request only, and that response schedules a return to Default.aspx.
Imports System.Text
Imports alneRia.Web.DataSet1TableAdapters
Imports System.Data.SqlClient

Public Class Voted
    Inherits System.Web.UI.Page
#Region "Member"
    ''' <summary>一覧表示パターン</summary>
    Private _一覧表示パターン As Integer = MyEnum.一覧表示パターン.標準型

    ''' <summary>単票表示パターン</summary>
    Private _単票表示パターン As Integer = MyEnum.単票表示パターン.写真型

    ''' <summary>
    ''' Filled in Voted_Init from the shared MyProperty.MyLogger; Init runs before Load, so
    ''' Page_Load can use it.
    ''' </summary>
    Private logger As Logger = Nothing 'ログオブジェクト
    Private logProcessForm As String = "" '操作ログ出力用画面名
#End Region

#Region "初期化"
    Private Sub Voted_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        ' The logger is created once, by whichever page initializes first, and every later page
        ' reuses the same instance.
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString())
        logger.SetForm("Web.Voted", Title)
    End Sub
#End Region

#Region "コントロール イベント"
    ''' <summary>
    ''' ページロード
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim kohoMei As String = ""
        Dim imgWritten As Boolean = False

        ' Postbacks do nothing, so all markup below is built only on the initial request.
        If IsPostBack Then
        Else

            logger.SetUser(Request.UserHostAddress, "")

            Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称

            logProcessForm = "【" & Title & "】画面"
            ' Logging comes before the session check, so an expired session is still logged, with
            ' an empty voter ID from the If fallback.
            logger.Log("操作", logProcessForm & "　表示", CStr(If(Session("_投票者ID"), "")), "")

            ' A missing voter ID stops rendering with an exception that carries the user-facing
            ' message.
            If IsNothing(Session("_投票者ID")) Then
                Throw New Exception("セッションタイムアウト、もしくは認証エラーが発生しました。最初の画面からやり直してください。")
            End If

            '選挙
            Dim ds As New DataSet1
            Using data As New MyDataBase
                data.Fill選挙MBy選挙ID(ds, CStr(Session("_選挙ID")))
                ' If no election row is found, the name stays empty and both patterns keep their
                ' field defaults (標準型, 写真型).
                If ds.選挙M.Rows.Count > 0 Then
                    LtlSenkyoMei.Text = ds.選挙M(0).選挙名称
                    _一覧表示パターン = ds.選挙M(0).一覧表示パターン
                    _単票表示パターン = ds.選挙M(0).単票表示パターン
                End If
            End Using

            ' Photo pattern with the poster list uses person-poster for a real candidate and
            ' person-large for a blank vote. The ballot-paper pattern also copies the election
            ' name into the vertical literal.
            If _単票表示パターン = MyEnum.単票表示パターン.写真型 Then
                If _一覧表示パターン = MyEnum.一覧表示パターン.ポスケ型 Then
                    '単票パターン１／一覧パターン４
                    If Session("_候補者ID") = "blank" Then
                        person.Attributes("class") = "person-large"
                    Else
                        person.Attributes("class") = "person-poster"
                    End If
                Else
                    '単票パターン１／一覧パターン４以外
                    person.Attributes("class") = "person-large"
                End If
            Else
                '単票パターン２
                person.Attributes("class") = "touhyouyoushi large"
                LtlSenkyoMeiTate.Text = LtlSenkyoMei.Text
            End If

            '候補者
            Using data As New MyDataBase
                ' Reuses the same dataset and fills its 候補者M table.
                data.Fill候補者MBy選挙ID候補者ID(ds, CStr(Session("_選挙ID")), CStr(Session("_候補者ID")))
            End Using
            ' A blank vote shows a fixed label and image and never reads the candidate row.
            If Session("_候補者ID") = "blank" Then
                LtlKohoMei.Text = "<span>（白紙投票）</span>"
                LtlKohoImg.Text = "<img src=""img/blank.png"" alt=""白票"">"
            Else
                ' With no candidate row, the name, image and party literals stay empty.
                If ds.候補者M.Rows.Count > 0 Then
                    With ds.候補者M(0)
                        If _単票表示パターン = MyEnum.単票表示パターン.写真型 Then

                            ' imgWritten becomes true only when an image tag is written. It then decides
                            ' which span helper opens the name.
                            If Not String.IsNullOrEmpty(.画像ファイル名.TrimEnd()) Then
                                LtlKohoImg.Text = "<img src=""img/koho/" & .画像ファイル名.TrimEnd() & """ alt=""" & .候補者名称 & """>"
                                imgWritten = True
                            End If
                        End If

                        ' With the photo pattern and the poster list, only the image is shown, and
                        ' the name and party literals stay empty.
                        If (_一覧表示パターン <> MyEnum.一覧表示パターン.ポスケ型) Or (_単票表示パターン = MyEnum.単票表示パターン.投票用紙型) Then

                            Dim strSen As New StringBuilder
                            If imgWritten Then
                                strSen.Append(GetSpanTag(.候補者名称.TrimEnd(), .政党ID.TrimEnd()))
                            Else
                                strSen.Append(GetSpanTag2(.候補者名称.TrimEnd(), .政党ID.TrimEnd(), imgWritten, .表示順.ToString))
                            End If
                            ' Full-width spaces become half-width before the length test below.
                            kohoMei = .候補者名称.Replace("　", " ")

                            ' "↓" marks a manual line break. Without it, a 15-character name
                            ' becomes its first 12 characters, "<br/>", then the last 3.
                            If kohoMei.IndexOf("↓") >= 0 Then
                                kohoMei = kohoMei.Replace("↓", "<br/>")
                            ElseIf kohoMei.Length > 12 Then
                                kohoMei = kohoMei.Substring(0, 12) + "<br/>" + kohoMei.Substring(12)
                            End If
                            ' Closes the span opened by GetSpanTag or GetSpanTag2.
                            strSen.Append(kohoMei & "</span>")

                            LtlKohoMei.Text = strSen.ToString

                            '政党
                            Using data As New MyDataBase
                                LtlSeitoMei.Text = data.Get政党名称By政党ID(.政党ID.TrimEnd())
                            End Using
                        End If
                    End With
                End If
            End If

            ' The browser replaces the page with Default.aspx after MyConstant.自動画面遷移時間ミリ秒
            ' milliseconds, and location.replace adds no history entry.
            body1.Attributes("onload") = "setTimeout('location.replace(""Default.aspx"");', " & MyConstant.自動画面遷移時間ミリ秒 & ");"

        End If
    End Sub
#End Region

    '一覧表示パターン
    Private Function GetSpanTag(ByVal name As String, ByVal seito As String) As String
        'type 1(4)
        Return "<span style=""font-size:26px;"">"

    End Function
    '単票表示パターン
    Private Function GetSpanTag2(ByVal name As String, ByVal seito As String, ByVal imgFlg As Boolean, ByRef No As String) As String
        'type 1
        '   イメージあり
        '       x-small に 位置固定

        Dim entryNo As String = "<span class=""entryNo"">" + No + ".</span>"

        ' With the photo pattern, an image gives a span shifted 25px left; without one, the
        ' display order is prefixed, for example "3.". Other patterns choose the class by whether
        ' the party ID is empty. A name over 12 characters, where Page_Load breaks the line, adds
        ' a left offset: a 14-character name with no party gets seitou-nasi at 45px.
        Select Case _単票表示パターン
            Case MyEnum.単票表示パターン.写真型
                If imgFlg Then
                    Return "<span class=""x-small"" style=""left: 25px;"">"
                Else

                    Return entryNo + "<span class=""x-small"">"

                End If
            Case Else

                If seito.TrimEnd.Length = 0 Then
                    If name.Length > 12 Then
                        Return "<span class=""seitou-nasi"" style=""left: 45px;"">"
                    Else
                        Return "<span class=""seitou-nasi"">"
                    End If
                Else
                    If name.Length > 12 Then
                        Return "<span class=""x-small"" style=""left: 25px;"">"
                    Else
                        Return "<span class=""x-small"">"
                    End If
                End If
        End Select
    End Function
End Class
