''' <summary>
''' Holds the constants shared across the site: provider name, blank-ballot identity and image,
''' image folder prefixes, Excel extensions, system master item names, admin path, page titles and
''' auto-redirect timing. The nested classes fix the spelling of session keys and query string keys,
''' so every page that reads or writes one value uses the same literal.
''' </summary>
Public Class MyConstant
    Public Const Accessプロバイダ名 As String = "System.Data.OleDb"
    Public Const 白票ID As String = "blank"
    Public Const 白票名称 As String = "白票"
    Public Const 白票画像パス As String = "img/blank.png"
    Public Const 白票単票文字 As String = "（白紙投票）"
    Public Const 候補者画像フォルダ As String = "img/koho/"
    Public Const 政党画像フォルダ As String = "img/seito/"
    '2017/04/15 DL対応
    Public Const TEMPエクセル拡張子 As String = ".xls.bak"
    Public Const エクセル拡張子 As String = ".xls"
    ''' <summary>
    ''' This and 暗号化制御フラグ項目名 are the 項目名 keys that MyProperty.システムＭ looks up; the row must exist or
    ''' the lookup throws.
    ''' </summary>
    Public Const 投票制御フラグ項目名 As String = "投票制御フラグ"
    Public Const 管理者ディレクトリ As String = "/Admin/"
    Public Const MAX選挙ボタン数 As Integer = 5
    ''' <summary>
    ''' This and the next constant hold the same interval, once in seconds and once in milliseconds,
    ''' both as strings; changing one without the other makes them disagree.
    ''' </summary>
    Public Const 自動画面遷移時間秒 As String = "3"
    Public Const 自動画面遷移時間ミリ秒 As String = "3000"
    Public Const 管理画面タイトル As String = "【管理画面】"
    Public Const 開票画面タイトル As String = "【開票画面】"
    Public Const Txt原本 As String = "原本ファイル"
    '-----2019/07/11_暗号化制御フラグ→DBで設定 Start-----
    Public Const 暗号化制御フラグ項目名 As String = "暗号化制御フラグ"
    '-----2019/07/11_暗号化制御フラグ→DBで設定 End-----

    Public Class SessionKey
        Public Const 選挙ID As String = "_選挙ID"
        Public Const 投票者ID As String = "_投票者ID"
        Public Const 認証日時 As String = "_認証日時"
        Public Const 候補者ID As String = "_候補者ID"
        Public Const 投票数 As String = "_投票数"
        Public Const 名前検索キー As String = "_名前検索キー"
        Public Const 政党検索キー As String = "_政党検索キー"
        Public Const 候補者リスト As String = "_候補者リスト"
        Public Const 候補者リストズーム As String = "_候補者リストズーム"
        Public Const 候補者リスト頁数 As String = "_候補者リスト頁数"
        Public Const 一覧表示パターン As String = "_一覧表示パターン"
        Public Const 一覧表示ボタン As String = "_一覧表示ボタン"
        ''' <summary>
        ''' The menu page reads and removes the same "_認証ID" literal directly, so renaming it here
        ''' does not change that page.
        ''' </summary>
        Public Const 認証ID As String = "_認証ID"
        Public Const 投票エラー情報 As String = "_投票エラー情報"
        '【0001】選挙選択画面非表示対応(20170320) start
        Public Const 選挙名称 As String = "_選挙名称"
        '【0001】選挙選択画面非表示対応(20170320) end
        '【0004-1】投票済み画面の候補者一覧にて候補者名の表示を苗字名前のみとする対応(20170324) start
        Public Const 候補者名称 As String = "_候補者名称"
        '【0004-1】投票済み画面の候補者一覧にて候補者名の表示を苗字名前のみとする対応(20170324) end
    End Class

    Public Class QueryStringKey
        Public Const 選挙ID As String = "senkyoId"
        Public Const 候補者ID As String = "kohoId"
        Public Const 名前検索キー As String = "nameKey"
        Public Const 政党検索キー As String = "seitoKey"
    End Class

End Class
