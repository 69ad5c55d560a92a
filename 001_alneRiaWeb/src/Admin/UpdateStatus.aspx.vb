''' <summary>
''' Admin page that shows and saves the voting-control flag stored in MyProperty.システムＭ.投票制御フラグ,
''' using four option controls that act as one choice. Init attaches the shared logger, and Load
''' picks the control that matches the stored flag on the first request only, so postbacks keep what
''' the user chose. The update button turns the checked control into a value from 1 to 4 and writes
''' it through MyDataBase. The CheckedChanged handlers clear the other three controls so that at
''' most one stays checked.
''' </summary>
Public Class UpdateStatus
    Inherits System.Web.UI.Page


    ''' <summary>ログ処理用クラス </summary>
    Private logger As Logger = Nothing
    ''' <summary>ログ用処理名 </summary>
    Private logProcessForm As String = ""

    ''' <summary>
    ''' Initialize
    ''' </summary>
    Private Sub UpdateStatus_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' The logger is created once and kept in MyProperty, so later pages reuse the same
        ' instance.
        If MyProperty.MyLogger Is Nothing Then MyProperty.MyLogger = My.Application.Logger
        logger = MyProperty.MyLogger
        logger.SetCode(MyProperty.SysCode.ToString) '選挙コードをセット
        logger.SetForm("Web.Admin.UpdateStatus", Title)
    End Sub

    ''' <summary>
    ''' Page_Load
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '選挙名称を設定
        Me.Page.Header.Title = MyProperty.システムＭ.選挙コード名称 & "【管理画面】"

        ' The field does not survive between requests, so it is rebuilt on every request,
        ' postbacks included, before any click handler logs with it.
        logProcessForm = "【" & Title & "】画面"

        If IsPostBack Then
        Else
            ' The flag is compared as text, so any value other than "1" to "4" leaves all four
            ' controls unchecked.
            Select Case MyProperty.システムＭ.投票制御フラグ
                Case "1"
                    Rdo1.Checked = True
                Case "2"
                    Rdo2.Checked = True
                Case "3"
                    Rdo3.Checked = True
                Case "4"
                    Rdo4.Checked = True
            End Select
            logger.Log("操作", logProcessForm & "　表示", "", "")
        End If

    End Sub

    Protected Sub BtnUpdate_Click(sender As Object, e As EventArgs) Handles BtnUpdate.Click
        logger.Log("操作", logProcessForm & "　[" & BtnUpdate.Text & "]ボタンクリック", "", "")
        ' If no control is checked, flg stays 0 and "0" is written.
        Dim flg As Int16 = 0
        ' The first checked control wins; for example, if both Rdo2 and Rdo3 are checked, flg
        ' becomes 2.
        If Rdo1.Checked = True Then
            flg = 1
        ElseIf Rdo2.Checked = True Then
            flg = 2
        ElseIf Rdo3.Checked = True Then
            flg = 3
        ElseIf Rdo4.Checked = True Then
            flg = 4
        End If
        Using myDB As New MyDataBase
            myDB.UpdateシステムM投票制御フラグ(CStr(flg))
        End Using

        LblMessage.Text = "更新を反映しました。"
    End Sub
    ''' <summary>
    ''' If Rdo1 is checked, the other three are cleared; the three handlers below follow the same
    ''' pattern.
    ''' </summary>
    Protected Sub Rdo1_CheckedChanged(sender As Object, e As EventArgs) Handles Rdo1.CheckedChanged
        If Rdo1.Checked = True Then
            Rdo2.Checked = False
            Rdo3.Checked = False
            Rdo4.Checked = False
        End If
    End Sub
    Protected Sub Rdo2_CheckedChanged(sender As Object, e As EventArgs) Handles Rdo2.CheckedChanged
        If Rdo2.Checked = True Then
            Rdo1.Checked = False
            Rdo3.Checked = False
            Rdo4.Checked = False
        End If
    End Sub
    Protected Sub Rdo3_CheckedChanged(sender As Object, e As EventArgs) Handles Rdo3.CheckedChanged
        If Rdo3.Checked = True Then
            Rdo1.Checked = False
            Rdo2.Checked = False
            Rdo4.Checked = False
        End If
    End Sub
    Protected Sub Rdo4_CheckedChanged(sender As Object, e As EventArgs) Handles Rdo4.CheckedChanged
        If Rdo4.Checked = True Then
            Rdo1.Checked = False
            Rdo2.Checked = False
            Rdo3.Checked = False
        End If
    End Sub

    Private Sub btnBack_ServerClick(sender As Object, e As EventArgs) Handles btnBack.ServerClick
        logger.Log("操作", logProcessForm & "　[もどる]ボタンクリック", "", "")
        Response.Redirect("Menu.aspx")
    End Sub


End Class
