''' <summary>
''' Every member is Shared, so each value exists once per application and is seen by all sessions
''' and requests; only MyLogger and mUserID are kept per request, in its HttpContext.
''' </summary>
Public Class MyProperty
    ''' <summary>
    ''' Plain Shared auto-properties: a single value for the whole application, set and read by code
    ''' outside this file.
    ''' </summary>
    Public Shared Property LOGフォルダパス As String
    Public Shared Property EXCELテンプレートフォルダパス As String
    Public Shared Property TEMPフォルダパス As String
    Public Shared ReadOnly Property DateTimeMinValue As DateTime
        Get
            ' Parsed from a fixed string on every read, giving the app its own minimum date
            ' instead of DateTime.MinValue.
            Return Convert.ToDateTime("1900/01/01")
        End Get
    End Property
    ''' <summary>
    ''' Because the value lives in HttpContext.Current.Items, reading it outside a request fails,
    ''' since HttpContext.Current is Nothing there; a new request sees Nothing until a page sets it,
    ''' as Menu1_Init does.
    ''' </summary>
    Public Shared Property MyLogger As Logger
        Get
            Return CType(HttpContext.Current.Items("MyLogger"), Logger)
        End Get
        Set(value As Logger)
            HttpContext.Current.Items("MyLogger") = value
        End Set
    End Property
    ''' <summary>
    ''' The menu passes it to the logger as text.
    ''' </summary>
    Public Shared Property SysCode As Integer = MyEnum.システムコード.WEB投票
    Public Shared Property mUserID As String
        Get
            Return CStr(HttpContext.Current.Items("mUserID"))
        End Get
        Set(value As String)
            HttpContext.Current.Items("mUserID") = value
        End Set
    End Property
    ''' <summary>
    ''' mSenkyoID and KanriFlg are ordinary Shared values, so one session's write is visible to all
    ''' the others.
    ''' </summary>
    Public Shared Property mSenkyoID As String = ""
    Public Shared Property KanriFlg As Boolean = False

    Public Class システムＭ

        ''' <summary>
        ''' Cache of the whole system master table, filled on the first lookup and kept for the life
        ''' of the application unless FillシステムMDataTable is called again.
        ''' </summary>
        Private Shared dt As DataSet1.システムMDataTable = Nothing

        ''' <summary>
        ''' This property and 暗号化制御フラグ bypass the cache and query the database on every access, so
        ''' edits to those rows take effect at once; a missing row throws with システムＭ取得エラー.
        ''' </summary>
        Public Shared ReadOnly Property 投票制御フラグ As String
            Get
                Using db As New MyDataBase
                    Dim dtM As DataSet1.システムMDataTable
                    dtM = db.FillシステムMDataTable
                    If Not IsNothing(dtM.FindBy項目名(MyConstant.投票制御フラグ項目名)) Then
                        Return dtM.FindBy項目名(MyConstant.投票制御フラグ項目名).値
                    Else
                        Throw New Exception(String.Format(MyMessage.ログ.システムＭ取得エラー, MyConstant.投票制御フラグ項目名))
                    End If
                End Using
            End Get
        End Property

        '-----2019/07/11_暗号化制御フラグ→DBで設定 Start-----
        Public Shared ReadOnly Property 暗号化制御フラグ As String
            Get
                Using db As New MyDataBase
                    Dim dtM As DataSet1.システムMDataTable
                    dtM = db.FillシステムMDataTable
                    If Not IsNothing(dtM.FindBy項目名(MyConstant.暗号化制御フラグ項目名)) Then
                        Return dtM.FindBy項目名(MyConstant.暗号化制御フラグ項目名).値
                    Else
                        Throw New Exception(String.Format(MyMessage.ログ.システムＭ取得エラー, MyConstant.暗号化制御フラグ項目名))
                    End If
                End Using
            End Get
        End Property
        '-----2019/07/11_暗号化制御フラグ→DBで設定 End-----

        Public Shared ReadOnly Property 選挙コード名称 As String
            Get
                ' Properties like this one go through the cache, so database edits made after the
                ' first load are not seen until the table is refilled.
                Return GetシステムＭ値By項目名("選挙コード名称")

            End Get
        End Property
        Public Shared ReadOnly Property 選挙コード As String
            Get
                Return GetシステムＭ値By項目名("選挙コード")
            End Get
        End Property
        Public Shared ReadOnly Property 投票所コード As String
            Get
                Return GetシステムＭ値By項目名("投票所コード")
            End Get
        End Property
        Public Shared ReadOnly Property Isインターネット投票型 As Boolean
            Get
                ' Only the exact text "1" gives True; "0", blank or any other text gives False,
                ' and a missing row throws.
                If GetシステムＭ値By項目名("インターネット投票型フラグ") = "1" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
        Public Shared ReadOnly Property 管理者ID As String
            Get
                Return GetシステムＭ値By項目名("管理者ID")
            End Get
        End Property
        Public Shared ReadOnly Property 管理者パスワード As String
            Get
                Return GetシステムＭ値By項目名("管理者パスワード")
            End Get
        End Property
        Public Shared ReadOnly Property 集計済フォルダパス As String
            Get
                Return GetシステムＭ値By項目名("集計済フォルダパス")
            End Get
        End Property

        ''' <summary>
        ''' Loads the table on first call, then returns 値 of the row keyed by the name; if no row
        ''' matches, it throws with the name in the message, e.g. a missing "管理者ID" row yields
        ''' システムＭ取得エラー with {0} replaced by 管理者ID.
        ''' </summary>
        Private Shared Function GetシステムＭ値By項目名(ByVal _項目名 As String) As String

            If IsNothing(dt) Then
                FillシステムMDataTable()
            End If

            If Not IsNothing(dt.FindBy項目名(_項目名)) Then
                Return dt.FindBy項目名(_項目名).値
            Else
                Throw New Exception(String.Format(MyMessage.ログ.システムＭ取得エラー, _項目名))
            End If

        End Function

        ''' <summary>
        ''' Public so callers can force a reload; it replaces the cached reference with a freshly
        ''' filled table.
        ''' </summary>
        Public Shared Sub FillシステムMDataTable()
            Using db As New MyDataBase
                dt = db.FillシステムMDataTable
            End Using

        End Sub

        ''' <summary>
        ''' Message texts are system master rows whose 項目名 is "メッセージ." plus a page name plus "."
        ''' plus a key, read through the same cache and the same throw-on-missing rule.
        ''' </summary>
        Public Class メッセージ

            Public Class Defaultaspx
                Public Shared ReadOnly Property インターネット型 As String
                    Get
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.Default.インターネット型")
                    End Get
                End Property

                Public Shared ReadOnly Property 開始処理中 As String
                    Get
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.Default.開始処理中")
                    End Get
                End Property
            End Class

            Public Class Login
                Public Shared ReadOnly Property 照合エラー As String
                    Get
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.Login.照合エラー")
                    End Get
                End Property
            End Class

            Public Class Login2
                Public Shared ReadOnly Property 認証エラー As String
                    Get
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.Login2.認証エラー")
                    End Get
                End Property
            End Class

            Public Class Login3
                Public Shared ReadOnly Property 認証エラー As String
                    Get
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.Login3.認証エラー")
                    End Get
                End Property
            End Class

            Public Class Complete
                Public Shared ReadOnly Property 投票終了 As String
                    Get
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.Complete.投票終了")
                    End Get
                End Property

                Public Shared ReadOnly Property 投票継続 As String
                    Get
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.Complete.投票継続")
                    End Get
                End Property
            End Class

            Public Class SenkyoList
                Public Shared ReadOnly Property 投票済み As String
                    Get
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.SenkyoList.投票済み")
                    End Get
                End Property
            End Class

            Public Class Erroraspx
                Public Shared ReadOnly Property エラー時来場型 As String
                    Get
                        ' The key prefix here is "メッセージ.Error.", not the class name Erroraspx.
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.Error.エラー時来場型")
                    End Get
                End Property

                Public Shared ReadOnly Property エラー時インターネット型 As String
                    Get
                        Return システムＭ.GetシステムＭ値By項目名("メッセージ.Error.エラー時インターネット型")
                    End Get
                End Property
            End Class
        End Class
    End Class
End Class
