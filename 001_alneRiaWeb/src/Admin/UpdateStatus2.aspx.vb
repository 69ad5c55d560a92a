''' <summary>
''' Lets an administrator view and change the encryption-control flag in the system table. On first
''' load, a stored value of "0" or "1" selects the matching radio button. The update button writes
''' the current selection back as "0" or "1". The two radio handlers keep the buttons exclusive
''' between postbacks, and the back button returns to Menu.aspx.
''' </summary>
Public Class UpdateStatus2
    Inherits System.Web.UI.Page

    '--- ログ出力用
    Private logger As Logger = Nothing
    Dim logProcessForm As String = ""

    Private Sub UpdateStatus2_Init(sender As Object, e As System.EventArgs) Handles Me.Init

        If MyProperty.MyLogger Is Nothing Then
            MyProperty.MyLogger = My.Application.Logger
        End If
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString)
        logger.SetForm("Web.Admin.UpdateStatus2", Me.Title)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【管理画面】"
        logProcessForm = "【" + Me.Title + "】画面"

        ' Postbacks skip the initial selection, so a radio choice the user changed is not
        ' overwritten.
        If IsPostBack = True Then
            Exit Sub
        End If

        '暗号化制御フラグの初期表示
        Select Case MyProperty.システムＭ.暗号化制御フラグ
            ' Any stored value other than "0" or "1" leaves both buttons unchecked.
            Case "0" : Rdo1.Checked = True
            Case "1" : Rdo2.Checked = True
        End Select

        logger.Log("操作", logProcessForm & "　表示", "", "")
    End Sub

    Protected Sub BtnUpdate_Click(sender As Object, e As EventArgs) Handles BtnUpdate.Click
        logger.Log("操作", logProcessForm & "　[" & BtnUpdate.Text & "]ボタンクリック", "", "")

        ' Stays 0 when neither button is checked, so an empty selection is saved as "0".
        Dim flag As Int16 = 0

        If Rdo1.Checked = True Then
            flag = 0
        ElseIf Rdo2.Checked = True Then
            flag = 1
        End If

        Using db As MyDataBase = New MyDataBase

            ' CStr turns 0 or 1 into "0" or "1", the same strings Page_Load compares against.
            db.UpdateシステムM暗号化制御フラグ(CStr(flag))

        End Using

        ' The message is set only after the update call returns, so it does not appear if that
        ' call throws.
        LblMessage.Text = "更新を反映しました。"

    End Sub

    Protected Sub Rdo1_CheckedChanged(sender As Object, e As EventArgs) Handles Rdo1.CheckedChanged
        If Rdo1.Checked = True Then
            Rdo2.Checked = False
        End If
    End Sub

    Protected Sub Rdo2_CheckedChanged(sender As Object, e As EventArgs) Handles Rdo2.CheckedChanged
        If Rdo2.Checked = True Then
            Rdo1.Checked = False
        End If
    End Sub

    Private Sub btnBack_ServerClick(sender As Object, e As System.EventArgs) Handles btnBack.ServerClick
        logger.Log("操作", logProcessForm & "　[もどる]ボタンクリック", "", "")

        Response.Redirect("Menu.aspx")
    End Sub
End Class
