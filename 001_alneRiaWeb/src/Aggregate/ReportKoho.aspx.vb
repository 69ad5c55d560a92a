''' <summary>
''' Page that builds the vote-tally report workbook. Init sets the title and logger and sends the
''' user to Login.aspx when the session holds no authentication ID. Load makes sure one output-order
''' box is checked, sets the progress-bar maximum from the file count, and adds a confirm prompt
''' when tallied text files already exist. The download click loads every election and counts votes
''' for each candidate plus a blank-ballot row through MyFile. It then writes the workbook from the
''' template into the temp folder. The file path and download name go into the session, and a
''' startup script loads XlsDownloadPage.aspx in an iframe.
''' </summary>
Public Class ReportKoho
    Inherits System.Web.UI.Page
    Private Const CON_EXCEL_NAME As String = "集計結果報告書"

    ''' <summary>
    ''' プログレスバー最大値
    ''' </summary>
    Protected maxValue As String = String.Empty


    ''' <summary>ログ処理用クラス </summary>
    Private logger As Logger = Nothing
    ''' <summary>ログ用処理名 </summary>
    Private logProcessForm As String = ""


    Private Sub ReportKoho_Init(sender As Object, e As EventArgs) Handles Me.Init
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【開票画面】"

        If MyProperty.MyLogger Is Nothing Then MyProperty.MyLogger = My.Application.Logger
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString) '選挙コードをセット
        '制御情報
        logger.SetForm("Web.Aggregate.ReportKoho", Title)

        Dim id As String
        Try
            ' If reading the value fails, or it comes back empty, id ends up empty and the request
            ' is redirected.
            id = CStr(Session("_認証ID"))
        Catch ex As Exception
            id = String.Empty
        End Try
        If String.IsNullOrEmpty(id) Then
            'ログインIDが取得できない場合
            logger.Log("処理", "【" & Title & "】画面　認証NG", "", "")
            Response.Redirect("Login.aspx")
        Else
            MyProperty.mUserID = id
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        logProcessForm = "【" & Title & "】画面"
        ' This runs on postbacks too, so one order box is always checked before the download click
        ' reads them.
        If Chk_O1.Checked = False AndAlso Chk_O2.Checked = False Then Chk_O1.Checked = True
        ' Read in Load, after the posted value of ChkAll has been loaded.
        maxValue = CStr(GetFileCount())

        If Not IsPostBack Then
            logger.Log("操作", logProcessForm & "　表示", "", "")
        End If

        '集計済があればダイアログを表示
        Dim pretabulationFolderPath As String
        pretabulationFolderPath = MyProperty.システムＭ.集計済フォルダパス & MyProperty.システムＭ.選挙コード
        ' The count includes .txt files in subfolders; GetFiles throws if the folder does not
        ' exist.
        Dim fileCount As Integer = IO.Directory.GetFiles(pretabulationFolderPath, "*.txt", IO.SearchOption.AllDirectories).Length
        ' The attribute is added only when tallied files exist; if the user cancels the confirm,
        ' it returns false and stops the postback.
        If fileCount > 0 Then BtnDownload.Attributes.Add("onclick", "return confirm('一度集計していますが再集計しますか？');")

    End Sub

    Protected Sub BtnDownload_Click(sender As Object, e As EventArgs) Handles BtnDownload.Click
        logger.Log("操作", logProcessForm & "　[ダウンロード]ボタンクリック", "", "")
        Dim ds As New DataSet1

        '選挙ＭのFill
        Using db As New MyDataBase
            db.Fill選挙M(ds)
        End Using
        For Each rowSenkyo As DataSet1.選挙MRow In ds.選挙M
            Fill集計結果報告書TBy選挙ID(rowSenkyo.選挙ID.TrimEnd(), ds)
        Next

        ' The timestamp runs to the second, so separate runs in different seconds get separate
        ' temp files.
        Dim excelPath As String = MyProperty.TEMPフォルダパス & CON_EXCEL_NAME & DateTime.Now.ToString("yyyyMMddHHmmss") & ".xls.bak"
        Dim templateExcelPath As String = MyProperty.EXCELテンプレートフォルダパス & "集計結果報告書.xls"
        Dim order As Integer = 0
        ' Chk_O1 takes precedence if both boxes are checked; order stays 0 only if neither is
        ' checked.
        If Chk_O1.Checked = True Then
            order = MyEnum.出力順.得票順
        ElseIf Chk_O2.Checked = True Then
            order = MyEnum.出力順.届出順
        End If

        Using myExcel As New MyExcel
            myExcel.Output集計結果報告書(excelPath, templateExcelPath, ds, ChkAll.Checked, order)
        End Using

        Dim excelDLName As String = MyProperty.システムＭ.選挙コード
        ' When ChkAll is unchecked, the polling-place code follows the election code, giving
        ' election code + polling code + report name + yyyyMMddHHmm + ".xls".
        If ChkAll.Checked = False Then excelDLName += MyProperty.システムＭ.投票所コード
        excelDLName += CON_EXCEL_NAME & DateTime.Now.ToString("yyyyMMddHHmm") & ".xls"

        Session.Remove("Xls_DownLoad_FilePath")
        Session.Remove("Xls_DownLoad_FileName")
        ' The path and name are kept in the session for the download page that the script below
        ' requests.
        Session.Add("Xls_DownLoad_FilePath", excelPath)
        Session.Add("Xls_DownLoad_FileName", excelDLName)

        Dim script As String = "InsertIFrameDownloadPage('" + "XlsDownloadPage.aspx" + "');"
        ClientScript.RegisterStartupScript(Me.GetType(), "key", script, True)

    End Sub

    Private Sub Fill集計結果報告書TBy選挙ID(ByVal senkyoId As String, ByVal ds As DataSet1)
        Using db As New MyDataBase
            db.Fill候補者MBy選挙ID(ds, senkyoId)
        End Using
        ' The blank-ballot row is added after the fill so the loop below also counts votes under
        ' the ID "blank".
        ds.候補者M.Add候補者MRow(senkyoId, "blank", "白票", "", "", 1, 999, "", "", 0, "", "", "", "", "")
        Dim file_Num As Integer = 0
        Dim file_Name As String = ""
        For Each rowKoho As DataSet1.候補者MRow In ds.候補者M
            Dim totalNum As Integer = 0
            Using reader As New MyFile
                totalNum = reader.Count投票数By候補者ID(senkyoId, rowKoho.候補者ID.TrimEnd(), ChkAll.Checked, file_Num, file_Name)
            End Using
            ds.集計結果報告書T.Add集計結果報告書TRow(senkyoId, rowKoho.候補者名称, totalNum, rowKoho.候補者ID.TrimEnd())
        Next
        ' A tallied-file record is written only when the counting calls leave file_Num above zero.
        If file_Num > 0 Then
            Using myfile As New MyFile
                myfile.Add集計済ファイル(file_Name, file_Num)
            End Using
        End If
    End Sub

    Private Sub DownloadExcel(ByVal filePath As String)
        Response.Clear()
        Dim excelDLName As String = MyProperty.システムＭ.選挙コード
        If ChkAll.Checked = False Then excelDLName += MyProperty.システムＭ.投票所コード
        excelDLName += CON_EXCEL_NAME & DateTime.Now.ToString("yyyyMMddHHmm") & ".xls"
        ' The filename* form with UTF-8 percent-encoding carries the Japanese file name intact.
        Response.AppendHeader("Content-Disposition", "Attachment; filename*=utf-8''" & Uri.EscapeDataString(excelDLName))
        Response.ContentType = "application/msexcel"
        Response.WriteFile(filePath)
        Response.End()
    End Sub

    Private Sub btnBack_ServerClick(sender As Object, e As EventArgs) Handles btnBack.ServerClick
        logger.Log("操作", logProcessForm & "　[もどる]ボタンクリック", "", "")
        Response.Redirect("Menu.aspx")
    End Sub

    Private Function GetFileCount() As Integer
        Dim fileNames As New List(Of String)
        Dim ds As New DataSet1
        Using db As New MyDataBase
            db.Fill選挙M(ds)
        End Using

        For Each rowSenkyo As DataSet1.選挙MRow In ds.選挙M
            Using myfile As New MyFile
                ' Each election's files are appended to the same list, so the count covers all
                ' elections.
                myfile.GetAllFiles(rowSenkyo.選挙ID.TrimEnd(), ChkAll.Checked, fileNames)
            End Using
        Next

        If fileNames.Count > 0 Then
            ' Each file is given three progress steps, so 4 files give 12; with no files the
            ' maximum is still 3, never 0.
            Return fileNames.Count * 3
        Else
            Return 3
        End If
    End Function
End Class
