''' <summary>
''' Handles application events for the web part. Each session start loads the system master. Each
''' request first sets the log, Excel template and temp folder paths under the application's
''' physical path, only while they are still Nothing, and then writes an access log entry.
''' Application_Error logs an unhandled exception's inner exception when there is one, and otherwise
''' the exception itself.
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' アプリケーションがスタート時に発生します。
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' セッションがスタート時に発生します。
        Web.MyProperty.システムＭ.FillシステムMDataTable()
    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' 各リクエストの開始時に発生します
        If IsNothing(Web.MyProperty.LOGフォルダパス) Then
            ' Each path is set only while it is still Nothing, so the first request's physical
            ' path fixes all three, and each path ends with a backslash separator.
            Web.MyProperty.LOGフォルダパス = Request.PhysicalApplicationPath & "logs\"
        End If
        If IsNothing(Web.MyProperty.EXCELテンプレートフォルダパス) Then
            Web.MyProperty.EXCELテンプレートフォルダパス = Request.PhysicalApplicationPath & "Template\"
        End If
        If IsNothing(Web.MyProperty.TEMPフォルダパス) Then
            Web.MyProperty.TEMPフォルダパス = Request.PhysicalApplicationPath & "temp\"
        End If
        ' The access log entry is written on every request, after the folder paths exist,
        ' including the log folder it may need.
        Web.MyLog.AddAccessLog(Request, Application)
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' 要求以降のセキュリティ使用時に発生します
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' エラーが発生した場合に発生します
        Dim ex As Exception = Nothing
        ' Unhandled page exceptions arrive wrapped, so the inner exception carries the real cause.
        ex = Server.GetLastError().InnerException
        If IsNothing(ex) = False Then
            Web.MyLog.AddErrorLog(ex, Application)
        Else
            ' With no inner exception the outer exception is checked, and one whose message is
            ' exactly the text below is not logged at all.
            ex = Server.GetLastError
            If IsNothing(ex) = False Then
                'ignor error message
                If ex.Message = "ファイルが存在しません。" Then
                Else
                    Web.MyLog.AddErrorLog(ex, Application)
                End If
            End If
        End If
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' セッションの終了時に発生します
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' アプリケーションの終了時に発生します
    End Sub

End Class
