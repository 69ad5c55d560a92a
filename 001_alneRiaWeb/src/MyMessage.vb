''' <summary>
''' Holds fixed Japanese message texts: ログ for log lines and 管理者画面 for admin screen texts. Entries
''' containing {0} or {1} are format strings for String.Format; for example, MyProperty.システムＭ fills
''' システムＭ取得エラー with the name of the missing item.
''' </summary>
Public Class MyMessage

    Public Class ログ
        Public Const セッションタイムアウト As String = "セッションタイムアウト、もしくは認証エラーが発生しました。最初の画面からやり直してください。"
        ''' <summary>
        ''' Two placeholders, filled in order: election ID for {0}, then voter ID for {1}.
        ''' </summary>
        Public Const 重複投票エラー As String = "投票済みの選挙に２重投票しようとしました。選挙ID：{0}、投票者ID：{1}"
        Public Const システムＭ取得エラー As String = "システムＭに項目名:{0} のレコードが存在しません。"
        Public Const 投票ファイル出力失敗 As String = "投票正フォルダへのファイル出力に失敗しました。"
        Public Const 投票バックアップファイル出力失敗 As String = "投票バックアップフォルダへのファイル出力に失敗しました。"
        Public Const 投票副ファイル出力失敗 As String = "投票副フォルダへのファイル出力に失敗しました。"
        Public Const 投票ファイル両方出力失敗 As String = "投票ファイルの出力に失敗しました。"        '2015/2/19 追加
        Public Const 原本ファイル出力失敗 As String = "投票正フォルダへの原本ファイル出力に失敗しました。"
        Public Const 原本バックアップファイル出力失敗 As String = "投票バックアップフォルダへの原本ファイル出力に失敗しました。"
        Public Const 原本ファイル両方出力失敗 As String = "原本ファイルの出力に失敗しました。"                '2015/2/19 追加
        Public Const 原本副ファイル出力失敗 As String = "投票副フォルダへの原本ファイル出力に失敗しました。"
        Public Const 投票DB登録エラー As String = "投票情報の登録に失敗しました。"             '2015/02/20 追加
    End Class

    Public Class 管理者画面
        Public Const エラー時ガイド As String = "エラーログを確認してください。"
        Public Const アップロードエクセル形式エラー As String = "アップロードしたエクセルのフォーマットが不正です。"
        ''' <summary>
        ''' {0} takes the count of uploaded records.
        ''' </summary>
        Public Const アップロード完了 As String = "アップロードが完了しました。{0}件"
        Public Const アップロード指定無し As String = "アップロードファイルを指定してください。"
        Public Const 管理者認証エラー As String = "認証に失敗しました。"
        Public Const 更新終了 As String = "更新を反映しました。"
        Public Const テンプレートファイル取得エラー As String = "テンプレートEXCELファイルが取得できませんでした。"
        Public Const 初期化認証不備 As String = "パスワードが未入力です。"
        Public Const 初期化認証エラー As String = "パスワードが違います。"
        Public Const 投票データ初期化完了 As String = "投票データの初期化が正常に終了しました。"
        Public Const 全初期化完了 As String = "全データの初期化が正常に終了しました。"

        '【0012】「前回発行民数」エリアの該当選挙のレコード数が5件よりも多い場合
        '「最新の発行民数」エリアの未投票分（発行民数－総投票数）を表示する（予定追加）(20170321) start
        Public Const 投票情報未投票分無 As String = "発券済みの投票券で未投票のものはありません。"
        ''' <summary>
        ''' {0} takes the number of unvoted issued tickets; 投票情報未投票分無 is its counterpart without a
        ''' placeholder.
        ''' </summary>
        Public Const 投票情報未投票分有 As String = "発券済みの投票券で未投票のものは{0}件です。"
        '【0012】(20170321) end

        '【0019】投票データが存在する場合の警告メッセージ追加(20170321) start
        Public Const 投票データ有 As String = "投票データがあります。投票フォルダを確認してください。"
        ''' <summary>
        ''' Counterpart of 投票データ有 for when no vote data is found.
        ''' </summary>
        Public Const 投票データ無 As String = "投票データはありません。投票を開始します。"
        '【0019】(20170321) end

    End Class

End Class
