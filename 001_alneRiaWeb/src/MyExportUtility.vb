' Streams a DataTable to the client as a Shift_JIS CSV download and ends the response. The header
' row comes from the given column names. Each row then becomes one line, and every field is
' double-quoted with embedded quotes doubled.
Imports System.Web
Imports System.Text
Imports System.Data
Public Class MyExportUtility
    Public Shared Sub ExportCsv(dt As DataTable, columns As String(), fileName As String, response As HttpResponse)
        response.Clear()
        response.ContentType = "text/csv"
        response.ContentEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        response.AddHeader("Content-Disposition", "attachment;filename=" & fileName)
        Dim sb = New StringBuilder()
        For i As Integer = 0 To columns.Length - 1
            sb.Append("""" & columns(i).Replace("""", """""") & """")
            If i < columns.Length - 1 Then
                sb.Append(",")
            End If
        Next
        sb.AppendLine()

        For Each row As DataRow In dt.Rows
            For i As Integer = 0 To columns.Length - 1
                Dim column As String = columns(i)
                Dim value As String = ""
                ' Missing columns and null cells become "" fields, so each line keeps the same
                ' field count. For example, columns {"A","Z"} with no Z column give "x","".
                If dt.Columns.Contains(column) AndAlso Not row.IsNull(column) Then
                    ' Values are trimmed, so padding from fixed-width database columns is dropped.
                    value = row.Item(column).ToString().Trim()
                End If
                value = value.Replace("""", """""")
                sb.Append("""" & value & """")
                If i < columns.Length - 1 Then
                    sb.Append(",")
                End If
            Next
            sb.AppendLine()
        Next

        response.Write(sb.ToString())
        ' Response.End stops the page here, so callers cannot write anything further.
        response.End()
    End Sub
End Class
