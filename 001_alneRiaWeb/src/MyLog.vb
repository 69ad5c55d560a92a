Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.IO
Imports System.Text

''' <summary>
''' Shared helpers that append tab-separated lines to files in the log folder. The application state
''' lock serializes writers within the application.
''' </summary>
Public Class MyLog

    ''' <summary>
    ''' ログへのアクセス情報の書き込み処理です。
    ''' </summary>
    ''' <param name="request">HTTPリクエスト</param>
    ''' <param name="application">アプリケーションステート</param>
    Public Shared Sub AddAccessLog(ByVal request As HttpRequest, ByVal application As HttpApplicationState)

        '画像等は記録しない
        If (request.Url.ToString().EndsWith(".css") Or _
            request.Url.ToString().EndsWith(".js") Or _
            request.Url.ToString().EndsWith(".jpg") Or _
            request.Url.ToString().EndsWith(".JPG") Or _
            request.Url.ToString().EndsWith(".png") Or _
            request.Url.ToString().EndsWith(".PNG") Or _
            request.Url.ToString().EndsWith(".htc") Or _
            request.Url.ToString().EndsWith(".ico") Or _
            request.Url.ToString().EndsWith(".jar")) Then
            ' EndsWith is case-sensitive, so only the listed spellings are skipped. A URL with a
            ' query string after the extension is still logged.
            Exit Sub
        End If

        ' The folder is joined to the file name with no separator. The file therefore lands inside
        ' the folder only if this value ends with one.
        Dim dir As String = MyProperty.LOGフォルダパス

        If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim path As String
        ' One file per day: the month and day are padded to two digits, so month 3 day 5 gives a
        ' name ending in 0305.log.
        path = dir & String.Format("access_{0}{1:00}{2:00}.log", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day)

        '内容の作成
        Dim sb As New StringBuilder()
        ' Fields are time, host, agent, URL and referrer. A missing referrer appends nothing and
        ' leaves the last field empty.
        sb.Append(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))
        sb.Append(ControlChars.Tab)
        sb.Append(request.UserHostName)
        sb.Append(ControlChars.Tab)
        sb.Append(request.UserAgent)
        sb.Append(ControlChars.Tab)
        sb.Append(request.Url)
        sb.Append(ControlChars.Tab)
        sb.Append(request.UrlReferrer)

        'ロックして書き込み
        application.Lock()
        ' Opening with append = True adds to the file, or creates it if absent.
        Using w As New StreamWriter(path, True)
            w.WriteLine(sb.ToString())
        End Using

        application.UnLock()

    End Sub

    ''' <summary>
    ''' ログへのエラー情報の書き込み処理です。
    ''' </summary>
    ''' <param name="ex">例外クラス</param>
    ''' <param name="application">アプリケーションステート</param>
    Public Shared Sub AddErrorLog(ByVal ex As Exception, ByVal application As HttpApplicationState)

        Dim dir As String = MyProperty.LOGフォルダパス
        If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim path As String
        ' One file per month, shared with AddWarningLog.
        path = dir & String.Format("error_{0}{1:00}.log", DateTime.Now.Year, DateTime.Now.Month)

        '内容の作成
        Dim sb As New StringBuilder()
        sb.Append(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))
        sb.Append(ControlChars.Tab)
        sb.Append("Error")
        sb.Append(ControlChars.Tab)
        ' Newlines become spaces so each entry stays on one line.
        sb.Append(ex.Message.Replace(Environment.NewLine, " "))
        sb.Append(ControlChars.Tab)
        sb.Append(ex.StackTrace.Replace(Environment.NewLine, " "))

        'ロックして書き込み
        application.Lock()
        Using w As New StreamWriter(path, True)
            w.WriteLine(sb.ToString())
        End Using
        application.UnLock()
    End Sub

    ''' <summary>
    ''' ログへの警告情報の書き込み処理です。
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Public Shared Sub AddWarningLog(ByVal message As String)

        Dim dir As String = MyProperty.LOGフォルダパス
        If Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim path As String
        ' Same monthly file as AddErrorLog, so errors and warnings interleave in time order.
        path = dir & String.Format("error_{0}{1:00}.log", DateTime.Now.Year, DateTime.Now.Month)

        '内容の作成
        Dim sb As New StringBuilder()
        sb.Append(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))
        sb.Append(ControlChars.Tab)
        sb.Append("Warning")
        sb.Append(ControlChars.Tab)
        sb.Append(message.Replace(Environment.NewLine, " "))
        ' The trailing tab leaves an empty final field, mirroring the error line's layout.
        sb.Append(ControlChars.Tab)

        'ロックして書き込み（エラーログと同じファイル）
        Dim application As HttpApplicationState = HttpContext.Current?.Application
        If application IsNot Nothing Then application.Lock()
        Using w As New StreamWriter(path, True)
            w.WriteLine(sb.ToString())
        End Using
        If application IsNot Nothing Then application.UnLock()
    End Sub

End Class
