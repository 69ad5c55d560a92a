''' <summary>
''' Groups the enums used by the pages: system codes, list display styles, vote error kinds,
''' single-ballot display styles and output order.
''' </summary>
Public Class MyEnum
    Public Enum システムコード
        名簿 = 10
        期日前 = 20
        当日投票 = 30
        ''' <summary>
        ''' WEB投票 is the default of MyProperty.SysCode, which the menu hands to its logger as "40".
        ''' </summary>
        WEB投票 = 40
        投票券発行 = 41
        WEB開票 = 42
        WEB管理 = 43
    End Enum

    Public Enum 一覧表示パターン
        標準型 = 1
        政党検索 = 2
        名前検索 = 3
        ポスケ型 = 4
        ルーペ型 = 5
    End Enum

    Public Enum 投票エラー
        DB登録 = 1
        ファイル出力 = 2
        タイムアウト = 3
    End Enum

    Public Enum 単票表示パターン
        写真型 = 1
        投票用紙型 = 2
    End Enum
    Public Enum 出力順
        得票順 = 1
        届出順 = 2
    End Enum


End Class
