    ''' <summary>
    ''' プロパティ用クラス
    ''' </summary>
Public Class MyProperty

    ''' <summary>
    ''' Returns 1900-01-01 as a floor date, parsed anew on each read by Convert.ToDateTime under the
    ''' current culture.
    ''' </summary>
    Public Shared ReadOnly Property DateTimeMinValue() As DateTime
        Get
            Return Convert.ToDateTime("1900/01/01")
        End Get
    End Property

    Public Class システムＭ
        ''' <summary>
        ''' Table shared by every lookup that goes through GetシステムＭ値By項目名; it is filled on first use
        ''' and never reloaded afterwards.
        ''' </summary>
        Shared dt As alneRia.PrintApp.DataSet1.システムMDataTable = Nothing

        ''' <summary>
        ''' 投票制御フラグ
        ''' </summary>
        Public Shared ReadOnly Property 投票制御フラグ() As String
            Get
                ' Unlike the other properties, this opens its own MyDataBase and fills the table
                ' again on every read, bypassing the shared dt, so each access queries anew.
                Using db As New MyDataBase

                    Dim _dt = db.FillシステムMDataTable

                    ' A missing 投票制御フラグ row raises an exception rather than yielding a default
                    ' value.
                    If Not IsNothing(_dt.FindBy項目名(MyConstant.投票制御フラグ項目名)) Then
                        Return _dt.FindBy項目名(MyConstant.投票制御フラグ項目名).値
                    Else
                        Throw New Exception(String.Format(MyMessage.システムＭ取得エラー, MyConstant.投票制御フラグ項目名))
                    End If

                End Using

            End Get
        End Property


        ''' <summary>
        ''' 選挙コード名称
        ''' </summary>
        Public Shared ReadOnly Property 選挙コード名称() As String
            Get
                Return GetシステムＭ値By項目名("選挙コード名称")
            End Get
        End Property

        ''' <summary>
        ''' 選挙コード
        ''' </summary>
        Public Shared ReadOnly Property 選挙コード() As String
            Get
                Return GetシステムＭ値By項目名("選挙コード")
            End Get
        End Property

        ''' <summary>
        ''' 投票所コード
        ''' </summary>
        Public Shared ReadOnly Property 投票所コード() As String
            Get

                ' A non-empty AppSettings entry wins; only a missing or empty one falls back to
                ' the システムＭ row, which itself throws if that row is absent.
                Dim コンフィグ投票所コード As String = System.Configuration.ConfigurationManager.AppSettings("投票所コード")

                If System.String.IsNullOrEmpty(コンフィグ投票所コード) Then
                    Return GetシステムＭ値By項目名("投票所コード")
                Else
                    Return コンフィグ投票所コード
                End If
            End Get
        End Property

        ''' <summary>
        ''' 印刷レイアウト
        ''' </summary>
        Public Shared ReadOnly Property 印刷レイアウト() As Byte
            Get
                ' Any failure, whether a missing row or text that does not convert to a Byte,
                ' yields 0: "3" gives 3, while "300", "A" or an empty value gives 0.
                Try
                    Dim 値 As String = GetシステムＭ値By項目名("印刷レイアウト")

                    Return If(Not String.IsNullOrEmpty(値), CType(値, Byte), 0)
                Catch ex As Exception
                    'エラーの場合は、0に設定
                    Return 0
                End Try
                
            End Get
        End Property


        Private Shared Sub FillシステムMDataTable()
            Using db As New MyDataBase
                dt = db.FillシステムMDataTable
            End Using
        End Sub

        Private Shared Function GetシステムＭ値By項目名(ByVal _項目名 As String) As String
            ' The first lookup fills the shared table; later calls reuse it without touching the
            ' database.
            If IsNothing(dt) Then
                FillシステムMDataTable()
            End If

            ' A key with no row raises an exception naming that key instead of returning Nothing.
            If Not IsNothing(dt.FindBy項目名(_項目名)) Then
                Return dt.FindBy項目名(_項目名).値
            Else
                Throw New Exception(String.Format(MyMessage.システムＭ取得エラー, _項目名))
            End If

        End Function

    End Class
End Class
