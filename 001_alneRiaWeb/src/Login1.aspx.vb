Public Partial Class Login1
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Assigned in Init before Page_Load runs. logProcessForm is set only in the non-postback
    ''' branch, and a new page object serves each request, so on a postback it still holds the empty
    ''' string when the log messages are built.
    ''' </summary>
    Dim logger As Logger = Nothing
    Dim logProcessForm As String = ""
    ''' <summary>
    ''' Init fires before Load, so the logger is ready for Page_Load. The shared MyProperty.MyLogger
    ''' is taken from My.Application.Logger once, then reused by every page.
    ''' </summary>
    Private Sub Login1_Init(sender As Object, e As EventArgs) Handles Me.Init
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web.Login1", Me.Title)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsPostBack Then

            ' The barcode is the election code, then the polling-place code, then a 7-character
            ' ticket number. If the codes are 4 and 3 characters long, the trimmed text must be 14
            ' characters long, and it splits at (0,4), (4,3) and (7,7).
            If TxtBarcode.Text <> "" Then
                logger.Log("操作", logProcessForm & "　バーコード入力", "", "")
                Dim ds As New DataSet1
                Dim selLen As Integer = MyProperty.システムＭ.選挙コード.Length
                Dim shoLen As Integer = MyProperty.システムＭ.投票所コード.Length
                Dim tosLen As Integer = 7
                Dim seiko As New List(Of String)
                ' On a length mismatch, seiko stays empty and no query runs. ds.投票券T is then
                ' empty, so control falls through to the error message.
                If TxtBarcode.Text.TrimEnd.Length = selLen + shoLen + tosLen Then
                    seiko.Add(TxtBarcode.Text.Substring(0, selLen))
                    seiko.Add(TxtBarcode.Text.Substring(selLen, shoLen))
                    seiko.Add(TxtBarcode.Text.Substring(selLen + shoLen, tosLen))

                    ' A barcode for another election never reaches the database.
                    If seiko(0) = MyProperty.システムＭ.選挙コード Then
                        'バーコード検索
                        Using db As New MyDataBase
                            db.Fill投票券TBy投票券番号(ds, seiko(2))
                        End Using
                    End If
                End If

                ' Rows exist only when the query ran, and the query runs only after all three
                ' parts were added. That is what makes seiko(1) safe to read here.
                If ds.投票券T.Rows.Count > 0 Then
                    ' The stored 予備１ must equal the polling-place part of the barcode.
                    If seiko(1) = ds.投票券T(0).予備１.TrimEnd Then
                        Session("_投票者ID") = ds.投票券T(0).投票券番号.TrimEnd
                        Session("_認証日時") = DateTime.Now.ToString
                        Session("_投票数") = ds.投票券T(0).投票数.ToString
                        Dim nextPage As String
                        Using db As New MyDataBase
                            db.Fill選挙M全件(ds)
                        End Using
                        ' With exactly one election, NextPageCheck picks the page directly. With
                        ' zero or several, the user goes to the election list.
                        If ds.選挙M.Rows.Count = 1 Then
                            nextPage = NextPageCheck(ds)

                        Else
                            nextPage = "SenkyoList.aspx"
                        End If
                        ' Response.Redirect(url) ends the response by default, so the error lines
                        ' below run only when a check failed.
                        Response.Redirect(nextPage)
                    End If
                End If

                ' Reached for a wrong length, a wrong election code, an unknown ticket or a
                ' place-code mismatch.
                LblMessage.Text = MyProperty.システムＭ.メッセージ.Login.照合エラー
                ' Concatenating with "" turns a missing session value into an empty string.
                logger.Log("処理", logProcessForm & "　照合エラー", Session("_投票者ID") & "", "")

            End If
        Else
            '初期処理
            Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称
            logProcessForm = "【" & Title & "】画面"

            ' The client address is recorded only on the first display, not on postbacks.
            logger.SetUser(Request.UserHostAddress, "")
            logger.Log("操作", logProcessForm & "　表示", "", "")
        End If

        TxtBarcode.Focus()
    End Sub

    ''' <summary>
    ''' Every election row overwrites nextPage, so the last row decides the result. It returns ""
    ''' for an empty table; the caller passes a single row.
    ''' </summary>
    Private Function NextPageCheck(ByRef ds As DataSet1) As String
        Dim nextPage As String = ""
        For Each dr As DataSet1.選挙MRow In ds.選挙M
            If MyUtility.Is投票済み(dr.選挙ID.TrimEnd, Session("_投票者ID")) Then
                nextPage = "SenkyoList.aspx"
            Else
                ' For pattern "3" and 選挙ID "S1  ", this gives "Keypad.aspx?senkyoId=S1".
                nextPage = GetNextURI(dr.一覧表示パターン) & "?senkyoId=" & dr.選挙ID.TrimEnd
            End If
        Next

        Return nextPage

    End Function

    ''' <summary>
    ''' Patterns "1", "4" and any unknown value all map to KohoList.aspx.
    ''' </summary>
    Private Function GetNextURI(ByVal pattern As String) As String
        Dim nextPage As String
        Select Case pattern
            Case "1", "4"
                nextPage = "KohoList.aspx"
            Case "2"
                nextPage = "SeitoList.aspx"
            Case "3"
                nextPage = "Keypad.aspx"
            Case "5"
                nextPage = "KohoListLoupe.aspx"
            Case Else
                nextPage = "KohoList.aspx"
        End Select

        Return nextPage

    End Function

End Class
