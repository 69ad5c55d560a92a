Imports System.Web
Imports System.Web.Configuration
Imports System.Data.SqlClient
Imports System.Transactions

Public Class MyUtility

    ''' <summary>
    ''' Returns the first character. If that character becomes two characters after converting to
    ''' katakana and then to half-width (a voiced kana splits off its mark), the base is widened and
    ''' returned as hiragana: "ガ" → "ｶﾞ" → "ｶ" → "カ" → "か". Otherwise the original first character
    ''' is returned unchanged, so "A" stays "A". An empty string gives String.Empty.
    ''' </summary>
    Public Shared Function Get頭文字(ByVal val As String) As String
        If val.Length > 0 Then
            Dim work As String = val.Substring(0, 1)
            Dim work2 As String = StrConv(val.Substring(0, 1), VbStrConv.Katakana)
            Dim work3 As String = StrConv(work2, VbStrConv.Narrow)
            If work3.Length > 1 Then
                '濁点・半濁点を除いた文字にする
                Dim work3_2 As String = StrConv(work3.Substring(0, 1), VbStrConv.Wide)
                work = StrConv(work3_2, VbStrConv.Hiragana)
            End If
            Return work
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' True when at least one 投票T row exists for this election and ticket number.
    ''' </summary>
    Public Shared Function Is投票済み(ByVal senkyoId As String, ByVal userId As String) As Boolean
        Dim ds As New DataSet1
        Using db As New MyDataBase
            db.Fill投票TBy選挙ID投票券番号(ds, senkyoId, userId)
        End Using

        If ds.投票T.Rows.Count > 0 Then Return True
        Return False

    End Function

End Class
