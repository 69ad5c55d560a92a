' An admin page that exports the 投票所M table to Excel and imports an edited workbook back into the
' database. On download, MyDataBase fills a DataSet1, MyExcel writes it into a copy of the
' 投票所Ｍ.xls template at a timestamped temp path, and DownloadExcel streams that file. On upload,
' the posted file is saved to a temp path, parsed into a DataSet1, and passed to DeleteInsert投票所M.
Imports alneRia.Web.MyProperty
Public Class MaintenanceVotePlace
    Inherits System.Web.UI.Page

    Private Const CON_EXCEL_NAME As String = "投票所Ｍ"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then
            ' The title is set only on the first request, not on the postbacks from the buttons.
            Me.Page.Header.Title = システムＭ.選挙コード名称 & "【管理画面】"
        End If
    End Sub

    Protected Sub BtnDownload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnDownload.Click
        Dim ds As New DataSet1
        Using db As New MyDataBase
        db.Fill投票所M全件(ds)
        End Using
        ' The yyyyMMddHHmmss stamp keeps temp files from different seconds apart; the .xls.bak
        ' suffix separates them from the template name.
        Dim fileName As String = String.Format("{0}{1}{2}.xls.bak", TEMPフォルダパス, CON_EXCEL_NAME, Date.Now.ToString("yyyyMMddHHmmss"))
        Dim templateFile As String = EXCELテンプレートフォルダパス & "投票所Ｍ.xls"
        Using excel As New MyExcel()
            excel.Output投票所M(fileName, templateFile, ds)
        End Using
        ' DownloadExcel ends the response, so nothing after this call runs.
        DownloadExcel(fileName)
    End Sub

    Private Sub DownloadExcel(ByVal filePath As String)
        Response.Clear()
        Dim downloadFileName As String
        ' The name the browser sees is stamped only to the minute and ends in .xls, separate from
        ' the temp file name.
        downloadFileName = システムＭ.選挙コード & "ALL" & CON_EXCEL_NAME & Date.Now.ToString("yyyyMMddHHmm") & ".xls"
        ' The filename* form with UTF-8 percent-encoding carries the Japanese characters through
        ' the HTTP header.
        Response.AppendHeader("Content-Disposition", "Attachment; filename*=utf-8''" & Uri.EscapeDataString(downloadFileName))
        Response.ContentType = "application/msexcel"
        Response.WriteFile(filePath)
        Response.End()
    End Sub

    Protected Sub BtnUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnUpload.Click

        ' TrimEnd makes a name made only of spaces count as no file.
        If FileUpload1.FileName.TrimEnd() = String.Empty Then
            LblMessage.Text = "アップロードファイルを指定してください。"
            Exit Sub
        End If

        ' アップロードファイル情報
        Dim tempFilePath As String = String.Format("{0}UP_{1}{2}.xls.bak", TEMPフォルダパス, CON_EXCEL_NAME, Date.Now.ToString("yyyyMMddHHmmss"))
        FileUpload1.SaveAs(tempFilePath)
        Dim ds As New DataSet1
        Try
            Using excel As New MyExcel()
                excel.Read投票所M(tempFilePath, ds)
            End Using
        Catch ex As Exception
            LblMessage.Text = "アップロードしたエクセルのフォーマットが不正です。"
            Exit Sub
        End Try
        Using db As New MyDataBase
        db.DeleteInsert投票所M(ds)
        End Using
        ' The count is the number of rows that were parsed from the upload and then written.
        LblMessage.Text = String.Format("アップロードが完了しました。{0}件", ds.投票所M.Rows.Count.ToString())
    End Sub
End Class
