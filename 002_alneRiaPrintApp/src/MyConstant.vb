    ''' <summary>
    ''' 定数クラス
    ''' </summary>
Public Class MyConstant

    ''' <summary>
    ''' プロバイダ名
    ''' </summary>
    Public Const Accessプロバイダ名 As String = "System.Data.OleDb"

    ''' <summary>
    ''' 項目名
    ''' </summary>
    Public Const 投票制御フラグ項目名 As String = "投票制御フラグ"

End Class
