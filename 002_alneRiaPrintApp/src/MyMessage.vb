    ''' <summary>
    ''' メッセージ用クラス
    ''' </summary>
Public Class MyMessage
    ''' <summary>
    ''' Shown when no POS printer is detected, just before output goes to the default printer
    ''' instead.
    ''' </summary>
    Public Const プリンタ準備不可 As String = "POSプリンタを検知できませんでした。デフォルトプリンタに出力します。"
    Public Const 受付不可 As String = "現在受付できません。"
    Public Const 再発行番号未入力 As String = "再発行の場合は、投票券番号を入力してください。"
    Public Const 発券取消番号未入力 As String = "発券取消の場合は、投票券番号を入力してください。"
    ''' <summary>
    ''' Templates containing {0} take the ticket number as their single String.Format argument, so
    ''' String.Format(投票券番号なし, "123") puts 123 into the sentence.
    ''' </summary>
    Public Const 投票券番号なし As String = "投票券番号 {0} はデータベースに存在しません。"
    Public Const 発券取消済み As String = "投票券番号 {0} は発券取消済みです。"
    Public Const 選挙コード不正 As String = "選挙コードが違います。"
    Public Const 投票所コード不正 As String = "投票所コードが違います。"
    Public Const 投票券番号桁不正 As String = "入力された投票券番号の桁数が不正です。"
    Public Const 新規発行成功 As String = "投票券番号 {0} を新規発行しました。"
    Public Const 再発行成功 As String = "投票券番号 {0} を再発行しました。"
    Public Const 発券取消成功 As String = "投票券番号 {0} を発券取消しました。"
    Public Const 新規発行確認 As String = "新規発行を実行します。よろしいですか？"
    Public Const 再発行確認 As String = "再発行を実行します。よろしいですか？"
    Public Const 発券取消確認 As String = "発券取消を実行します。よろしいですか？"
    ''' <summary>
    ''' {0} receives the 項目名 key that was not found; MyProperty formats it this way when a システムＭ row
    ''' lookup misses.
    ''' </summary>
    Public Const システムＭ取得エラー As String = "システムＭに項目名:{0} のレコードが存在しません。"
    Public Const システムエラー発生 As String = "システムエラーが発生しました。"
End Class
