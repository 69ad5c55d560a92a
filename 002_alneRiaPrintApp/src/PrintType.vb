''' <summary>
''' 印刷レイアウト (システムM): the ticket layouts MyPrinter and MyPosPrinter print.
''' </summary>
Public Enum PrintType
    Type兵庫県加東市 = 0
    Type地方公共団体情報システム機構 = 1
End Enum
