' A Windows Forms screen for a voting station that issues new voting tickets, reprints existing
' ones and cancels them, and shows how many have been issued and cancelled. Each action runs in a
' fixed order: it checks that the system is accepting requests, validates the input, asks for
' confirmation, then calls the database wrapper and prints. Printing goes through a fresh
' MyPosPrinter wrapper around the shared P_PosPrinter field when the POS printer was readied at
' load, or through MyPrinter otherwise. Every failure is reported in a dialog, and unexpected
' exceptions are also appended to a monthly log file.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Microsoft.PointOfService
Imports System.IO
Imports System.Configuration

''' <summary>
''' The form holds two pieces of state: P_PosPrinter, which every short-lived MyPosPrinter wrapper
''' is built around, and isReadyPosDevice, which is set only once at load and decides which printer
''' path every later print takes.
''' </summary>
Public Class FrmMain

    'POSプリンタパブリックオブジェクト
    Public P_PosPrinter As PosPrinter = Nothing
    'POSプリンタの使用可否管理フラグ  
    Dim isReadyPosDevice As Boolean = False

    ''' <summary>
    ''' フォームロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As EventArgs) _
        Handles MyBase.Load
        ' The wrapper is declared outside the Try so that Finally can dispose it even when
        ' ReadyPrintDevice throws.
        Dim posDevice As MyPosPrinter = Nothing


        ' Counts are refreshed first, so they still appear when printer setup fails.
        Try
            '発券枚数表示
            発券枚数表示()

            'AppConfigのPOS_DEVICE_NAMEが空ならば、POSプリンタの使用準備をしない
            If Not System.Configuration.ConfigurationManager.AppSettings("POS_DEVICE_NAME") = String.Empty Then
                ' A missing key makes AppSettings return Nothing, and VB treats Nothing =
                ' String.Empty as True, so a missing key also skips POS setup.
                posDevice = New MyPosPrinter(P_PosPrinter)

                'POSプリンタの出力準備
                posDevice.ReadyPrintDevice()

                '使用可
                isReadyPosDevice = True
            End If
        Catch pe As PosControlException
            ' A PosControlException leaves isReadyPosDevice False, so every later print falls back
            ' to MyPrinter.
            ShowErrorMessage("POSプリンタを検知できませんでした。デフォルトプリンタに出力します。", pe)
        Catch ex As System.Exception
            ShowErrorMessage("システムエラーが発生しました。", ex)
        Finally
            If posDevice IsNot Nothing Then
                posDevice.Dispose()
            End If
        End Try
        TxtVoteCnt.Focus()

    End Sub

    ''' <summary>
    ''' フォームクロース時処理 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) _
        Handles MyBase.FormClosing
        ' Runs even when the POS printer was never readied, because it always wraps the same
        ' P_PosPrinter field.
        Using posDevice As New MyPosPrinter(P_PosPrinter)
            posDevice.ClosedPrintDevice()
        End Using
    End Sub

    ''' <summary>
    ''' エンターキー下で項目移動
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter moves focus to the next tab-stop control, going into nested containers and
        ' wrapping from the last control back to the first.
        Select Case e.KeyCode
            Case Keys.Enter
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End Select
    End Sub

    ''' <summary>
    ''' 出力ボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        ' mes is assigned only on the branches that continue to the confirmation dialog, so it is
        ' never shown while still unset.
        Dim mes As String = Nothing
        Try
            'システム稼働状態チェック
            If Not Check受付中() Then
                'エラーメッセージ
                ShowWarningMessage("現在受付できません。")
                Exit Sub
            End If

            '発行パラメータ妥当性チェック
            If RdoRePrint.Checked Then
                ' The mode is read from the radio buttons, and only the text box for the selected
                ' mode is checked.
                If TxtRePrintBango.Text = "" Then
                    ShowWarningMessage("再発行の場合は、投票券番号を入力してください。")
                    Exit Sub
                Else
                    mes = "再発行を実行します。よろしいですか？"
                End If
            ElseIf RdoCancel.Checked Then
                If TxtCancelBango.Text = "" Then
                    ShowWarningMessage("発券取消の場合は、投票券番号を入力してください。")
                    Exit Sub
                Else
                    mes = "発券取消を実行します。よろしいですか？"
                End If
            Else
                If TxtVoteCnt.Text = "" Then
                    ShowWarningMessage("新規発行の場合は、投票数を入力してください。")
                    TxtVoteCnt.Focus()
                    Exit Sub
                Else

                    ' KeyPress filtering allows digits only, so the text can still be too large
                    ' for UInteger, for example 99999999999, which makes TryParse fail and clears
                    ' the box.
                    Dim 数 As UInteger = 0
                    If Not UInteger.TryParse(TxtVoteCnt.Text.Trim(), 数) Then
                        ShowWarningMessage("新規発行票数を入力してください。")
                        TxtVoteCnt.Text = ""
                        TxtVoteCnt.Focus()
                        Exit Sub
                    End If
                    ' Zero parses successfully but is rejected as a ticket count, with the same
                    ' message and reset as unparsable input.
                    If 数 = 0 Then
                        ShowWarningMessage("新規発行票数を入力してください。")
                        TxtVoteCnt.Text = ""
                        TxtVoteCnt.Focus()
                        Exit Sub
                    End If
                    mes = "新規発行を実行します。よろしいですか？"
                End If
            End If

            '発行実行
            If MessageBox.Show(mes, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                ' The radio buttons are read again after the dialog, and each branch moves focus
                ' back to its mode's input box.
                If RdoRePrint.Checked Then
                    再発行()
                    TxtRePrintBango.Focus()
                ElseIf RdoCancel.Checked Then
                    キャンセル()
                    TxtCancelBango.Focus()
                Else
                    新規発行()
                    ' The vote count is cleared only after a new issue. Reprint and cancel keep
                    ' their numbers in the box.
                    TxtVoteCnt.Text = ""
                    TxtVoteCnt.Focus()
                End If
            End If

            '発券枚数表示
            発券枚数表示()

        Catch ex As System.Exception
            ' Unexpected errors from validation, the database or printing end up here. The counts
            ' refresh is skipped, so the labels may be out of date.
            ShowErrorMessage("システムエラーが発生しました。", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 投票数入力項目　入力チェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TxtVoteCnt_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtVoteCnt.KeyPress
        '0～9と、バックスペース以外が入力された場合は、イベントをキャンセルする
        If ("0"c > e.KeyChar OrElse e.KeyChar > "9"c) AndAlso e.KeyChar <> ControlChars.Back Then
            'イベントをキャンセルする
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' 投票数入力項目Enter時->API実行ボタン色を戻す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TxtVoteCnt_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtVoteCnt.Enter
        ' Entering any input box stops the blinking started in BtnPrint_Enter and sets the button
        ' text back to black.
        TxtVoteCnt.SelectAll()
        Timer1.Enabled = False
        BtnPrint.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' 再発行番号入力項目->実行ボタン色を戻す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TxtRePrintBango_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtRePrintBango.Enter
        TxtRePrintBango.SelectAll()
        Timer1.Enabled = False
        BtnPrint.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' 発券取消番号入力項目->実行ボタン色を戻す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TxtCancelBango_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtCancelBango.Enter
        TxtCancelBango.SelectAll()
        Timer1.Enabled = False
        BtnPrint.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' タイマーでAPI実行ボタンの色を変える
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Tag holds the number of ticks left. With 10 set on button entry, the colour toggles ten
        ' times, starting from black, going red and ending on black. The timer then turns off when
        ' Tag reaches 0.
        Timer1.Tag -= 1
        If BtnPrint.ForeColor = Color.Red Then
            BtnPrint.ForeColor = Color.Black
        Else
            BtnPrint.ForeColor = Color.Red
        End If
        If Timer1.Tag <= 0 Then
            Timer1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' 実行ボタンEnter時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnPrint_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrint.Enter
        ' Tag must be set here because Timer1_Tick counts it down.
        Timer1.Enabled = True
        Timer1.Tag = 10
    End Sub

    ''' <summary>
    ''' 新規発行時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub 新規発行()
        ' The ticket number comes from the database insert, so the row exists before anything is
        ' printed.
        Dim strTicketNo As String = Nothing
        Dim 発行日時 As DateTime = DateTime.Now

        Using myDB As New MyDataBase
            ' The count is passed as the raw text that BtnPrint_Click has already validated as a
            ' UInteger above zero.
            strTicketNo = myDB.投票券新規発行(TxtVoteCnt.Text)
        End Using

        ' Both printer paths take the same arguments: a new ticket uses the current station code
        ' and an issue count of 1.
        If isReadyPosDevice Then
            Using posDevice As New MyPosPrinter(P_PosPrinter)
                '印刷
                posDevice.PrintTicket( _
                    MyProperty.システムＭ.印刷レイアウト _
                    , strTicketNo _
                    , MyProperty.システムＭ.投票所コード _
                    , TxtVoteCnt.Text _
                    , 1 _
                    , 発行日時 _
                    )
            End Using
        Else
            Using ticketPrinter As New MyPrinter
                '印刷
                ticketPrinter.PrintTicket( _
                    MyProperty.システムＭ.印刷レイアウト _
                    , strTicketNo _
                    , MyProperty.システムＭ.投票所コード _
                    , TxtVoteCnt.Text _
                    , 1 _
                    , 発行日時 _
                    )

            End Using

        End If
        ' Messages are written only after the DB call and printing have returned without throwing.
        AddTextBoxMessage(String.Format("投票券番号 {0} を新規発行しました。", strTicketNo))

    End Sub

    ''' <summary>
    ''' 再発行時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub 再発行()
        ' One timestamp is used both on the printed ticket and in the database update, so the two
        ' agree.
        Dim strTicketNo As String = Nothing
        Dim 発行日時 As DateTime = DateTime.Now

        ' The DataSet is filled by Check投票券番号 and kept open here so the matched 投票券T row can be
        ' read.
        Using ds As New DataSet1
            'パラメータ妥当性チェック
            If Not Check投票券番号(ds, TxtRePrintBango.Text.Replace(" ", ""), strTicketNo) Then
                '再発行不可のため、終了
                Exit Sub
            End If

            '再発行
            Dim r = ds.投票券T.FirstOrDefault
            ' A reprint uses the stored 予備１ value and vote count rather than the current settings.
            ' The printed issue count is the stored count plus one.
            If isReadyPosDevice Then
                Using posDevice As New MyPosPrinter(P_PosPrinter)
                    '印刷
                    posDevice.PrintTicket( _
                            MyProperty.システムＭ.印刷レイアウト _
                            , strTicketNo _
                            , r.予備１ _
                            , r.投票数 _
                            , r.発行回数 + 1 _
                            , 発行日時 _
                            )
                End Using
            Else
                Using ticketPrinter As New MyPrinter

                    '印刷
                    ticketPrinter.PrintTicket( _
                            MyProperty.システムＭ.印刷レイアウト _
                            , strTicketNo _
                            , r.予備１ _
                            , r.投票数 _
                            , r.発行回数 + 1 _
                            , 発行日時 _
                            )
                End Using

            End If
            'DB更新

            Using myDB As New MyDataBase
                ' The update runs after printing. If printing throws, the issue count and date
                ' stay unchanged.
                myDB.Update投票券Tby投票券番号 _
                        (発行日時 _
                        , ds.投票券T(0).発行回数 + 1 _
                        , strTicketNo)
            End Using
        End Using

        '成功メッセージ
        AddTextBoxMessage(String.Format("投票券番号 {0} を再発行しました。", strTicketNo))
    End Sub

    ''' <summary>
    ''' 発券取消時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub キャンセル()
        ' strTicketNo is filled ByRef by the check. For example, a valid 14-character input gives
        ' its last 7 characters.
        Dim strTicketNo As String = Nothing

        ' Validation fills a DataSet only to run the checks, and the DataSet is disposed before
        ' the delete.
        Using ds As New DataSet1
            'パラメータ妥当性チェック
            If Not Check投票券番号(ds, TxtCancelBango.Text.Replace(" ", ""), strTicketNo) Then
                '発券取消不可のため、終了
                Exit Sub
            End If
        End Using

        '発券取消
        Using myDB As New MyDataBase
            ' Only strTicketNo is used here. The dataset is already disposed, and the delete is
            ' keyed by the 7-digit sequence alone.
            myDB.Delete投票券Tby投票券番号(strTicketNo)
        End Using

        '成功メッセージ
        AddTextBoxMessage(String.Format("投票券番号 {0} を発券取消しました。", strTicketNo))

    End Sub

    ''' <summary>
    ''' 投票券番号体系－桁数定義
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property CodeLength As Integer()
        Get
            ' These are the same three lengths Check投票券番号 computes on its own, so a change to the
            ' 7 must be made in both places. The sum is only used in the guide text.
            Return New Integer() {MyProperty.システムＭ.選挙コード.Length _
                                  , MyProperty.システムＭ.投票所コード.Length _
                                  , 7}
        End Get
    End Property


    ''' <summary>
    ''' 投票券番号妥当性チェック
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <param name="val">入力された投票券番号</param>
    ''' <param name="seq"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Check投票券番号(ByVal ds As DataSet1 _
                                     , ByVal val As String _
                                     , ByRef seq As String _
                                     ) As Boolean


        ' The expected input is the election code, the station code and a 7-character sequence,
        ' back to back. For example, with code lengths of 4 and 3, the input must be 14 characters
        ' long.
        Dim lenel = MyProperty.システムＭ.選挙コード.Length
        Dim lenls = MyProperty.システムＭ.投票所コード.Length
        Dim lennu = 7
        '入力された投票券番号の桁数チェック
        If val.TrimEnd().Length <> (lenel + lenls + lennu) Then
            ' Callers strip spaces before calling, so TrimEnd here only removes other trailing
            ' whitespace.
            ShowWarningMessage("入力された投票券番号の桁数が不正です。")
            Return False
        End If

        '一致用に切り出し
        Dim work As String() = New String(2) {}
        ' With lengths 4, 3 and 7, the input ABCD1230000042 splits into ABCD, 123 and 0000042.
        work(0) = val.Substring(0, lenel)
        work(1) = val.Substring(lenel, lenls)
        ' seq is set before the remaining checks. Callers use it only when the function returns
        ' True.
        work(2) = val.Substring(lenel + lenls, lennu)

        '対象投票券番号の切り出し
        seq = work(2)

        '選挙コードの突合せ
        If Not work(0).EndsWith(MyProperty.システムＭ.選挙コード) Then
            ' The segment has the same length as the configured election code, so this compares
            ' the whole segment.
            ShowWarningMessage("選挙コードが違います。")
            Return False
        End If

        ' The lookup uses only the 7-character sequence. The station segment is checked afterwards
        ' against the row's 予備１.
        Using myDB As New MyDataBase
            '第四キー(投票券番号)の存在チェック
            myDB.Fill投票券TBy投票券番号(ds, seq)
            ' The first row found is the one every later check uses.
            If ds.投票券T.Rows.Count = 0 Then
                ShowWarningMessage(String.Format("投票券番号 {0} はデータベースに存在しません。", seq))
                Return False
            End If

            ' A row whose 予備１ is null passes without any station check.
            If Not ds.投票券T(0).Is予備１Null() Then
                If ds.投票券T(0).予備１ <> work(1) Then
                    ' The message shows station and sequence joined with a hyphen, unlike the
                    ' other messages, which show only the sequence.
                    ShowWarningMessage(String.Format("投票券番号 {0} はデータベースに存在しません。", work(1) & "-" & seq))
                    Return False
                End If
            End If

            '第五キー(投票券序列)の妥当性チェック
            If ds.投票券T(0).発券取消日時 <> String.Empty Then
                ShowWarningMessage(String.Format("投票券番号 {0} は発券取消済みです。", seq))
                Return False
            End If

            '投票済み参照
            If myDB.投票TFillBy投票券番号(ds.投票T, work(2)) > 0 AndAlso ds.投票T.Any(Function(r As DataSet1.投票TRow) Not r.Is投票日時Null()) Then
                Dim 投票日時 As DateTime = ds.投票T.Where(Function(r As DataSet1.投票TRow) Not r.Is投票日時Null()).First().投票日時
                ShowWarningMessage(String.Format("投票券番号 {0}は{1}に投票済みです。", seq, 投票日時))
                Return False
            End If

        End Using

        ' True is returned only after every check passes, and by then ds holds the matched 投票券T
        ' row.
        Return True

    End Function

    ''' <summary>
    ''' 投票券発行テーブル更新可否参照 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Check受付中() As Boolean
        ' Only the flag value "2" accepts requests. Any other value, including an empty one,
        ' blocks every action.
        Select Case MyProperty.システムＭ.投票制御フラグ
            Case "2"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' 投票券発行枚数数表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub 発券枚数表示()
        ' Both counts come from the database on every call, so they include changes made from
        ' other terminals.
        Using myDB As New MyDataBase
            LblHakkoCnt.Text = myDB.Get投票券T発行枚数() & "枚"
            LblCancelCnt.Text = myDB.Get投票券T発券取消枚数 & "枚"
        End Using
    End Sub

    ''' <summary>
    ''' 追記メッセージ
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub AddTextBoxMessage(ByVal message As String)
        ' New lines go at the top, so the latest result is shown first, each prefixed with the
        ' time.
        TxtMessage.Text = DateTime.Now.ToString("HH:mm:ss") & "   " & message & Environment.NewLine & TxtMessage.Text
    End Sub

    ''' <summary>
    ''' 警告メッセージ
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub ShowWarningMessage(ByVal message As String)
        ' The dialog is modal and blocks until it is closed. Callers then exit the action.
        MessageBox.Show(message, "警告", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End Sub

    ''' <summary>
    ''' エラーメッセージ
    ''' </summary>
    ''' <param name="message"></param>
    ''' <param name="ex"></param>
    ''' <remarks></remarks>
    Private Sub ShowErrorMessage(ByVal message As String, _
                                 ByVal ex As System.Exception)

        ' The user sees the message and the exception text, and the full exception goes to the
        ' log.
        MessageBox.Show(message & Environment.NewLine & _
                        "(" & ex.Message & ")", "エラー", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)

        ' One log file per month is kept beside the executable, named error followed by the year
        ' and month, and new lines are appended.
        Dim output As String = My.Application.Info.DirectoryPath & "\" & String.Format("error{0}.log", DateTime.Now.ToString("yyyyMM"))
        Using sw As New StreamWriter(output, True)
            ' Line breaks are removed so each error takes a single tab-separated line of time,
            ' message and exception.
            sw.WriteLine(DateTime.Now.ToString() & vbTab & message.Replace(Environment.NewLine, "") & vbTab & ex.ToString().Replace(Environment.NewLine, ""))
        End Using

    End Sub

    ''' <summary>
    ''' 処理区分変更時処理（新規発行）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RdoNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdoNew.CheckedChanged
        ' CheckedChanged fires for the button being unchecked as well as the one being checked, so
        ' only the newly checked handler changes the layout.
        If RdoNew.Checked Then
            TxtVoteCnt.Visible = True
            LblGuide.Text = "投票数を指定し、実行ボタンを押下します。"
            TxtRePrintBango.Visible = False
            TxtCancelBango.Visible = False
            TxtVoteCnt.Focus()
        End If
    End Sub

    ''' <summary>
    ''' 処理区分変更時処理（再発行）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RdoRePrint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdoRePrint.CheckedChanged
        If RdoRePrint.Checked Then
            TxtVoteCnt.Visible = False
            ' The digit count comes from CodeLength, so the hint follows the configured code
            ' lengths.
            LblGuide.Text = String.Format("投票券の{0}桁の番号を指定し、実行ボタンを押下します。", CodeLength.Sum)
            TxtRePrintBango.Visible = True
            TxtCancelBango.Visible = False
            TxtRePrintBango.Focus()
        End If
    End Sub

    ''' <summary>
    ''' 処理区分変更時処理（発券取消）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RdoCancel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdoCancel.CheckedChanged
        ' The layout matches the reprint mode, but only the cancel box is shown, so BtnPrint_Click
        ' reads TxtCancelBango.
        If RdoCancel.Checked Then
            TxtVoteCnt.Visible = False
            LblGuide.Text = String.Format("投票券の{0}桁の番号を指定し、実行ボタンを押下します。", CodeLength.Sum)
            TxtRePrintBango.Visible = False
            TxtCancelBango.Visible = True
            TxtCancelBango.Focus()
        End If
    End Sub

End Class
