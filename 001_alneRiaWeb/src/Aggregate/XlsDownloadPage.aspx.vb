''' <summary>
''' Streams a file to the browser as an Excel attachment. Init reads its server path and download
''' name from session values that another page sets, and Load writes the file and ends the response.
''' </summary>
Public Class XlsDownloadPage
    Inherits System.Web.UI.Page

    Private FilePath As String
    Private FileName As String
    Private Sub XlsDownloadPage_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Appending "" turns a missing session value into an empty string rather than Nothing.
        FilePath = CType(Session("Xls_DownLoad_FilePath"), String) & ""
        FileName = CType(Session("Xls_DownLoad_FileName"), String) & ""
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Clear()
        ' filename* with UTF-8 percent-encoding lets non-ASCII names survive the header.
        Response.AppendHeader("Content-Disposition", "Attachment; filename*=utf-8''" + Uri.EscapeDataString(FileName))
        Response.ContentType = "application/msexcel"
        Response.WriteFile(FilePath)
        Response.End()
    End Sub
End Class
