' Serves the administration menu. On each request it tags the shared logger with the system code
' and this form. The first load also makes sure the system table holds an encryption-control flag
' row, inserting one with 0 when it is absent, and then sets the admin session flag. Logout ends
' the forms authentication session and reloads this page. Every menu link goes through one handler
' that logs the link text and redirects to the link's target page.
Imports System.Web.Security
Imports System.Web.UI.WebControls

Public Class Menu
    Inherits System.Web.UI.Page

    '--- ログ出力用
    Private logger As Logger = Nothing
    ''' <summary>
    ''' Screen label in the form 【Title】画面, put at the start of each log message; it is empty until
    ''' Page_Load fills it, and Page_Load runs before any click handler.
    ''' </summary>
    Dim logProcessForm As String = ""

    Private Sub Menu_Init(sender As Object, e As System.EventArgs) Handles Me.Init

        ' Reuses the logger held in MyProperty for this request, setting it from
        ' My.Application.Logger only when none is held yet.
        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        ' Tags the log entries written later in this request with the system code and with this
        ' form's identifier and title.
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web.Admin.Menu", Me.Title)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【管理画面】"
        logProcessForm = "【" + Me.Title + "】画面"

        If IsPostBack = False Then

            Using db As MyDataBase = New MyDataBase
                ' Loads the whole system table so the flag item can be looked up by its item name.
                Dim objTbl As DataSet1.システムMDataTable = db.FillシステムMDataTable

                'マイグレーション
                If IsNothing(objTbl.FindBy項目名("暗号化制御フラグ")) Then

                    ' A missing flag row is created with 0, which UpdateStatus2 shows as its first
                    ' radio option.
                    Const NEW_COL_INIT_VAL As Integer = 0

                    db.InsertシステムM(NEW_COL_INIT_VAL)
                End If
            End Using

            '--- セッション変数の初期化
            MyProperty.KanriFlg = True

            logger.Log("操作", logProcessForm & "　表示", "", "")
        End If
    End Sub

    Protected Sub BtnLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLogout.Click
        ' Removes the forms authentication ticket, so the redirect below reaches this page without
        ' it.
        FormsAuthentication.SignOut()

        logger.Log("操作", logProcessForm & "　[ログアウト]ボタンクリック", "", "")

        Response.Redirect("Menu.aspx")
    End Sub

    Private Sub lnkBtn_Click(sender As Object, e As System.EventArgs) Handles lnkMM1.Click, lnkMM2.Click, lnkMM3.Click, lnkMM4.Click, lnkMM5.Click, lnkTDL1.Click, lnkTDL2.Click, lnkTZ1.Click, lnkIN1.Click, lnkTC1.Click, lnkAS1.Click
        Dim l As LinkButton
        ' Implicit cast of the sender; it works because every handled event comes from a
        ' LinkButton.
        l = sender
        ' Matches on the control ID. Each branch logs first because Response.Redirect ends the
        ' response, and nothing after it runs.
        Select Case l.ID
            Case lnkMM1.ID
                logger.Log("操作", logProcessForm & "　[" & lnkMM1.Text & "]リンククリック", "", "")
                Response.Redirect("MaintenanceSystem.aspx")
            Case lnkMM2.ID
                logger.Log("操作", logProcessForm & "　[" & lnkMM2.Text & "]リンククリック", "", "")
                Response.Redirect("MaintenanceSenkyo.aspx")
            Case lnkMM3.ID
                logger.Log("操作", logProcessForm & "　[" & lnkMM3.Text & "]リンククリック", "", "")
                Response.Redirect("MaintenanceSeito.aspx")
            Case lnkMM4.ID
                logger.Log("操作", logProcessForm & "　[" & lnkMM4.Text & "]リンククリック", "", "")
                Response.Redirect("MaintenanceKoho.aspx")
            Case lnkMM5.ID
                logger.Log("操作", logProcessForm & "　[" & lnkMM5.Text & "]リンククリック", "", "")
                Response.Redirect("MaintenanceKaiin.aspx")
            Case lnkTDL1.ID
                logger.Log("操作", logProcessForm & "　[" & lnkTDL1.Text & "]リンククリック", "", "")
                Response.Redirect("DownloadTohyoKen.aspx")
            Case lnkTDL2.ID
                logger.Log("操作", logProcessForm & "　[" & lnkTDL2.Text & "]リンククリック", "", "")
                Response.Redirect("DownloadTohyo.aspx")
            Case lnkTZ1.ID
                logger.Log("操作", logProcessForm & "　[" & lnkTZ1.Text & "]リンククリック", "", "")
                Response.Redirect("CheckTohyoZero.aspx")
            Case lnkIN1.ID
                logger.Log("操作", logProcessForm & "　[" & lnkIN1.Text & "]リンククリック", "", "")
                Response.Redirect("Cleanup.aspx")
            Case lnkTC1.ID
                logger.Log("操作", logProcessForm & "　[" & lnkTC1.Text & "]リンククリック", "", "")
                Response.Redirect("CheckTohyoInfo.aspx")
            Case lnkAS1.ID
                logger.Log("操作", logProcessForm & "　[" & lnkAS1.Text & "]リンククリック", "", "")
                Response.Redirect("UpdateStatus2.aspx")
        End Select
    End Sub

End Class
