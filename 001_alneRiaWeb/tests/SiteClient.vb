Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' テスト用：配信中のサイトをブラウザのように操作する（クッキー保持、Referer 送信、リダイレクト追従、フォームのポストバック）。
''' 基底アドレスは環境変数 ALNERIA_WEB_URL（既定 http://127.0.0.1:8080/）。
''' </summary>
Public Class SiteClient

    ''' <summary>
    ''' Html, Url, Status, Bytes, ContentType and FileName always describe the last response that
    ''' was not a redirect.
    ''' </summary>
    Public Property Html As String = ""
    Public Property Url As String = ""
    Public Property Status As Integer
    Public Property Bytes As Byte() = New Byte() {}
    Public Property ContentType As String = ""
    Public Property FileName As String = ""

    ''' <summary>
    ''' Ends in "/" so relative paths add to the site path instead of replacing its last segment.
    ''' </summary>
    Private ReadOnly baseUri As Uri
    ''' <summary>
    ''' One container for all requests, so the session cookie lasts across pages and redirects.
    ''' </summary>
    Private ReadOnly cookies As New CookieContainer()

    Public Sub New()
        Dim env As String = Environment.GetEnvironmentVariable("ALNERIA_WEB_URL")
        If String.IsNullOrEmpty(env) Then env = "http://127.0.0.1:8080/"
        If Not env.EndsWith("/") Then env &= "/"
        baseUri = New Uri(env)
    End Sub

    ''' <summary>GET（サイトルートからの相対パス）。</summary>
    Public Function Open(path As String) As String
        ' No body means GET.
        Send(New Uri(baseUri, path), Nothing, Nothing)
        Return Html
    End Function

    ''' <summary>GET して生のバイト列を返す。</summary>
    Public Function Download(path As String) As Byte()
        ' Bytes holds the raw response; Html is the same bytes read as UTF-8.
        Open(path)
        Return Bytes
    End Function

    ''' <summary>現在のページのフォームを、hidden/text 等の値に指定の name/value 組を上書きしてポストする。値 Nothing はその項目を外す。</summary>
    Public Function Submit(ParamArray fields() As String) As String
        Dim body As New StringBuilder()
        For Each kv In FormFields(fields)
            If body.Length > 0 Then body.Append("&"c)
            ' Keys and values are percent-encoded and joined with "&".
            body.Append(Uri.EscapeDataString(kv.Key)).Append("="c).Append(Uri.EscapeDataString(kv.Value))
        Next
        Send(FormAction(), Encoding.UTF8.GetBytes(body.ToString()), "application/x-www-form-urlencoded")
        Return Html
    End Function

    ''' <summary>Submit と同じく、ファイル1つを添えて multipart/form-data でポストする。</summary>
    Public Function Upload(fileField As String, fileName As String, content As Byte(), ParamArray fields() As String) As String
        ' A random boundary, unlikely to occur inside the content.
        Dim boundary As String = "----alneRia" & Guid.NewGuid().ToString("N")
        Using ms As New MemoryStream()
            Dim put = Sub(s As String)
                          Dim b = Encoding.UTF8.GetBytes(s)
                          ms.Write(b, 0, b.Length)
                      End Sub
            For Each kv In FormFields(fields)
                ' One part per form field, in the order FormFields gives them.
                put("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & kv.Key & """" & vbCrLf & vbCrLf & kv.Value & vbCrLf)
            Next
            ' The file part comes after the fields, with a generic content type.
            put("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & fileField & """; filename=""" & fileName & """" & vbCrLf &
                "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
            ms.Write(content, 0, content.Length)
            ' The closing boundary ends with "--".
            put(vbCrLf & "--" & boundary & "--" & vbCrLf)
            Send(FormAction(), ms.ToArray(), "multipart/form-data; boundary=" & boundary)
        End Using
        Return Html
    End Function

    ' ---- 内部処理 ----

    Private Function FormAction() As Uri
        ' Only the first form tag is used.
        Dim m = Regex.Match(Html, "<form\b[^>]*>", RegexOptions.IgnoreCase)
        Dim action As String = If(m.Success, Attr(m.Value, "action"), Nothing)
        ' Without an action the form posts back to the current page.
        If String.IsNullOrEmpty(action) Then Return New Uri(Url)
        Return New Uri(New Uri(Url), action)
    End Function

    ' ブラウザが送る項目（hidden, text, password, チェック済みの checkbox/radio, select, textarea）に指定値を重ねる。
    Private Function FormFields(fields() As String) As List(Of KeyValuePair(Of String, String))
        Dim values As New List(Of KeyValuePair(Of String, String))
        ' Only the first form is read; with no form, the whole page is scanned.
        Dim fm = Regex.Match(Html, "<form\b.*?</form>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim form As String = If(fm.Success, fm.Value, Html)
        For Each m As Match In Regex.Matches(form, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim name = Attr(m.Value, "name"), type = If(Attr(m.Value, "type"), "text").ToLowerInvariant()
            If name Is Nothing OrElse Attr(m.Value, "disabled") IsNot Nothing Then Continue For
            ' An unchecked checkbox or radio is not sent, as in a browser.
            Dim checkedOk = (type <> "checkbox" AndAlso type <> "radio") OrElse Attr(m.Value, "checked") IsNot Nothing
            If {"hidden", "text", "password", "checkbox", "radio"}.Contains(type) AndAlso checkedOk Then
                ' A missing value is sent as "on" for a checkbox or radio, and as "" otherwise.
                values.Add(New KeyValuePair(Of String, String)(name, If(Attr(m.Value, "value"), If(type = "checkbox" OrElse type = "radio", "on", ""))))
            End If
        Next
        For Each m As Match In Regex.Matches(form, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attr("<x " & m.Groups(1).Value & ">", "name")
            If name Is Nothing Then Continue For
            Dim opts = Regex.Matches(m.Groups(2).Value, "<option\b[^>]*>([^<]*)", RegexOptions.IgnoreCase).Cast(Of Match)().ToList()
            ' The selected option, or else the first. Its value is used, or its decoded text when
            ' it has none.
            Dim sel = If(opts.FirstOrDefault(Function(o) Attr(o.Value, "selected") IsNot Nothing), opts.FirstOrDefault())
            If sel IsNot Nothing Then values.Add(New KeyValuePair(Of String, String)(name, If(Attr(sel.Value, "value"), WebUtility.HtmlDecode(sel.Groups(1).Value))))
        Next
        For Each m As Match In Regex.Matches(form, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attr("<x " & m.Groups(1).Value & ">", "name")
            If name IsNot Nothing Then values.Add(New KeyValuePair(Of String, String)(name, WebUtility.HtmlDecode(m.Groups(2).Value)))
        Next
        ' Pairs are read two at a time, and an odd last name is ignored. Each name replaces every
        ' earlier field of that name, so ("ChkAll", "on") is sent even if the page had no such
        ' input.
        For i As Integer = 0 To fields.Length - 2 Step 2
            Dim key = fields(i)
            values.RemoveAll(Function(kv) kv.Key = key)
            If fields(i + 1) IsNot Nothing Then values.Add(New KeyValuePair(Of String, String)(key, fields(i + 1)))
        Next
        Return values
    End Function

    ' タグ文字列から属性値を取り出す（無ければ Nothing、値なし属性は ""）。
    Private Shared Function Attr(tag As String, name As String) As String
        ' Needs whitespace before the name and whitespace, "/" or ">" after the attribute. Only
        ' one of the three groups (double-quoted, single-quoted, bare) can match, so concatenating
        ' them gives the value.
        Dim m = Regex.Match(tag, "\s" & name & "(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>""']+)))?(?=[\s/>])", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        Return WebUtility.HtmlDecode(m.Groups(1).Value & m.Groups(2).Value & m.Groups(3).Value)
    End Function

    ' 要求を送り、リダイレクトを GET で追う（最大10回）。
    ' ブラウザと同じく、現在のページを Referer として送る（Error.aspx などが参照する）。
    Private Sub Send(target As Uri, body As Byte(), type As String)
        ' Taken once, so every redirect hop sends the page the request started from.
        Dim referer As String = Url
        ' Hops 0 to 10 allow ten redirects before giving up.
        For hop As Integer = 0 To 10
            Dim req = CType(WebRequest.Create(target), HttpWebRequest)
            ' Redirects are followed by hand, so cookies and Url are kept for every hop.
            req.AllowAutoRedirect = False
            req.CookieContainer = cookies
            req.Timeout = 120000
            ' The POST body is sent at once without waiting for a 100 response.
            req.ServicePoint.Expect100Continue = False
            If referer <> "" Then req.Referer = referer
            If body IsNot Nothing Then
                req.Method = "POST"
                req.ContentType = type
                req.ContentLength = body.Length
                Using s = req.GetRequestStream()
                    s.Write(body, 0, body.Length)
                End Using
            End If
            Dim res As HttpWebResponse
            Try
                res = CType(req.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                res = CType(ex.Response, HttpWebResponse)
            End Try
            Using res
                Status = CInt(res.StatusCode)
                ' After the last hop, Url is the page that actually answered.
                Url = target.ToString()
                Dim location = res.Headers("Location")
                If Status >= 300 AndAlso Status < 400 AndAlso Not String.IsNullOrEmpty(location) Then
                    target = New Uri(target, location)
                    ' The next hop is a GET with no body.
                    body = Nothing
                    Continue For
                End If
                Using ms As New MemoryStream()
                    res.GetResponseStream().CopyTo(ms)
                    Bytes = ms.ToArray()
                End Using
                ContentType = If(res.ContentType, "")
                Dim cd = If(res.Headers("Content-Disposition"), "")
                ' Handles both filename="…" and filename*=utf-8''…; the value is then
                ' percent-decoded.
                Dim fm = Regex.Match(cd, "filename\*?=(?:utf-8'')?""?([^"";]*)", RegexOptions.IgnoreCase)
                FileName = If(fm.Success, WebUtility.UrlDecode(fm.Groups(1).Value), "")
                ' Always decoded as UTF-8, even for a file download.
                Html = Encoding.UTF8.GetString(Bytes)
                Return
            End Using
        Next
        Throw New InvalidOperationException("too many redirects: " & target.ToString())
    End Sub

End Class
