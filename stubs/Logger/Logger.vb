' Replaces the maker's shared logging library (class Logger and enum enumSysCode) with the members
' the web pages call. Each Log call appends one tab-separated line (time, code, address, form, kind,
' text, user, detail) to logs\log_yyyyMMdd.log under the application's base directory, which for a
' hosted web application is the site root (the folder MyProperty.LOGフォルダパス names).
Imports System.IO
Imports System.Text

''' <summary>System codes the library knows; the pages use only the counting server's.</summary>
Public Enum enumSysCode
    ''' <summary>The counting server (same number as MyEnum.システムコード.WEB開票).</summary>
    e開票用処理サーバＤＢ = 42
End Enum

Public Class Logger

    Private Shared ReadOnly WriteLock As New Object

    Private _code As String
    Private _formId As String = ""
    Private _formName As String = ""
    Private _address As String = ""
    Private _user As String = ""

    Public Sub New(ByVal code As String)
        _code = code
    End Sub

    Public Sub SetCode(ByVal code As String)
        _code = code
    End Sub

    Public Sub SetForm(ByVal id As String, ByVal name As String)
        _formId = id
        _formName = name
    End Sub

    Public Sub SetUser(ByVal address As String, ByVal user As String)
        _address = address
        _user = user
    End Sub

    ''' <summary>Folder the dated log files go to: the base directory's logs folder.</summary>
    Private Shared ReadOnly Property LogFolder As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "logs")
        End Get
    End Property

    ''' <summary>Appends one line; an empty user falls back to the one SetUser gave.</summary>
    Public Sub Log(ByVal kind As String, ByVal text As String, ByVal user As String, ByVal detail As String)
        Dim form As String = _formId
        If Not String.IsNullOrEmpty(_formName) Then form &= "(" & _formName & ")"
        If String.IsNullOrEmpty(user) Then user = _user

        Dim fields As String() = {DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"), _code, _address, form, kind, text, user, detail}
        For i As Integer = 0 To fields.Length - 1
            fields(i) = If(fields(i), "").Replace(ControlChars.Tab, " ").Replace(vbCr, " ").Replace(vbLf, " ")
        Next

        SyncLock WriteLock
            Directory.CreateDirectory(LogFolder)
            File.AppendAllText(Path.Combine(LogFolder, "log_" & DateTime.Now.ToString("yyyyMMdd") & ".log"), String.Join(ControlChars.Tab, fields) & Environment.NewLine, Encoding.UTF8)
        End SyncLock
    End Sub

End Class
