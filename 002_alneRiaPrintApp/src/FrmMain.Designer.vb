<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TxtRePrintBango = New System.Windows.Forms.TextBox
        Me.BtnPrint = New System.Windows.Forms.Button
        Me.TxtMessage = New System.Windows.Forms.TextBox
        Me.RdoNew = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.LblCancelCnt = New System.Windows.Forms.Label
        Me.LblHakkoCnt = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtVoteCnt = New System.Windows.Forms.TextBox
        Me.TxtCancelBango = New System.Windows.Forms.TextBox
        Me.RdoCancel = New System.Windows.Forms.RadioButton
        Me.RdoRePrint = New System.Windows.Forms.RadioButton
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.LblGuide = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtRePrintBango
        '
        Me.TxtRePrintBango.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtRePrintBango.Location = New System.Drawing.Point(145, 71)
        Me.TxtRePrintBango.Margin = New System.Windows.Forms.Padding(5)
        Me.TxtRePrintBango.MaxLength = 20
        Me.TxtRePrintBango.Name = "TxtRePrintBango"
        Me.TxtRePrintBango.Size = New System.Drawing.Size(286, 31)
        Me.TxtRePrintBango.TabIndex = 2
        '
        'BtnPrint
        '
        Me.BtnPrint.Font = New System.Drawing.Font("メイリオ", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPrint.Location = New System.Drawing.Point(2, 145)
        Me.BtnPrint.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.Size = New System.Drawing.Size(759, 55)
        Me.BtnPrint.TabIndex = 5
        Me.BtnPrint.Text = "実行する"
        Me.BtnPrint.UseVisualStyleBackColor = True
        '
        'TxtMessage
        '
        Me.TxtMessage.BackColor = System.Drawing.SystemColors.Window
        Me.TxtMessage.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtMessage.Location = New System.Drawing.Point(10, 204)
        Me.TxtMessage.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.TxtMessage.Multiline = True
        Me.TxtMessage.Name = "TxtMessage"
        Me.TxtMessage.ReadOnly = True
        Me.TxtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtMessage.Size = New System.Drawing.Size(762, 306)
        Me.TxtMessage.TabIndex = 9
        Me.TxtMessage.TabStop = False
        '
        'RdoNew
        '
        Me.RdoNew.AutoSize = True
        Me.RdoNew.Checked = True
        Me.RdoNew.Font = New System.Drawing.Font("メイリオ", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RdoNew.Location = New System.Drawing.Point(10, 33)
        Me.RdoNew.Margin = New System.Windows.Forms.Padding(2)
        Me.RdoNew.Name = "RdoNew"
        Me.RdoNew.Size = New System.Drawing.Size(129, 40)
        Me.RdoNew.TabIndex = 90
        Me.RdoNew.TabStop = True
        Me.RdoNew.Text = "新規発行"
        Me.RdoNew.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LblGuide)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.TxtVoteCnt)
        Me.Panel1.Controls.Add(Me.TxtCancelBango)
        Me.Panel1.Controls.Add(Me.BtnPrint)
        Me.Panel1.Controls.Add(Me.RdoCancel)
        Me.Panel1.Controls.Add(Me.TxtRePrintBango)
        Me.Panel1.Controls.Add(Me.RdoRePrint)
        Me.Panel1.Controls.Add(Me.RdoNew)
        Me.Panel1.Location = New System.Drawing.Point(9, 2)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(763, 200)
        Me.Panel1.TabIndex = 7
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.LblCancelCnt)
        Me.Panel2.Controls.Add(Me.LblHakkoCnt)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Panel2.Location = New System.Drawing.Point(500, 33)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(260, 55)
        Me.Panel2.TabIndex = 10
        '
        'LblCancelCnt
        '
        Me.LblCancelCnt.AutoSize = True
        Me.LblCancelCnt.Location = New System.Drawing.Point(169, 31)
        Me.LblCancelCnt.Name = "LblCancelCnt"
        Me.LblCancelCnt.Size = New System.Drawing.Size(32, 16)
        Me.LblCancelCnt.TabIndex = 3
        Me.LblCancelCnt.Text = "0枚"
        '
        'LblHakkoCnt
        '
        Me.LblHakkoCnt.AutoSize = True
        Me.LblHakkoCnt.Location = New System.Drawing.Point(169, 6)
        Me.LblHakkoCnt.Name = "LblHakkoCnt"
        Me.LblHakkoCnt.Size = New System.Drawing.Size(32, 16)
        Me.LblHakkoCnt.TabIndex = 2
        Me.LblHakkoCnt.Text = "0枚"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "（取消枚数）："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(49, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "発券枚数："
        '
        'TxtVoteCnt
        '
        Me.TxtVoteCnt.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtVoteCnt.Location = New System.Drawing.Point(145, 36)
        Me.TxtVoteCnt.MaxLength = 5
        Me.TxtVoteCnt.Name = "TxtVoteCnt"
        Me.TxtVoteCnt.Size = New System.Drawing.Size(70, 31)
        Me.TxtVoteCnt.TabIndex = 1
        Me.TxtVoteCnt.Text = "1"
        Me.TxtVoteCnt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtCancelBango
        '
        Me.TxtCancelBango.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtCancelBango.Location = New System.Drawing.Point(146, 105)
        Me.TxtCancelBango.Margin = New System.Windows.Forms.Padding(5)
        Me.TxtCancelBango.MaxLength = 20
        Me.TxtCancelBango.Name = "TxtCancelBango"
        Me.TxtCancelBango.Size = New System.Drawing.Size(285, 31)
        Me.TxtCancelBango.TabIndex = 3
        '
        'RdoCancel
        '
        Me.RdoCancel.AutoSize = True
        Me.RdoCancel.Font = New System.Drawing.Font("メイリオ", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RdoCancel.Location = New System.Drawing.Point(10, 103)
        Me.RdoCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.RdoCancel.Name = "RdoCancel"
        Me.RdoCancel.Size = New System.Drawing.Size(129, 40)
        Me.RdoCancel.TabIndex = 92
        Me.RdoCancel.Text = "発券取消"
        Me.RdoCancel.UseVisualStyleBackColor = True
        '
        'RdoRePrint
        '
        Me.RdoRePrint.AutoSize = True
        Me.RdoRePrint.Font = New System.Drawing.Font("メイリオ", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RdoRePrint.Location = New System.Drawing.Point(10, 68)
        Me.RdoRePrint.Margin = New System.Windows.Forms.Padding(2)
        Me.RdoRePrint.Name = "RdoRePrint"
        Me.RdoRePrint.Size = New System.Drawing.Size(121, 40)
        Me.RdoRePrint.TabIndex = 91
        Me.RdoRePrint.Text = "再 発 行"
        Me.RdoRePrint.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        Me.Timer1.Tag = "10"
        '
        'LblGuide
        '
        Me.LblGuide.AutoSize = True
        Me.LblGuide.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblGuide.Location = New System.Drawing.Point(9, 9)
        Me.LblGuide.Name = "LblGuide"
        Me.LblGuide.Size = New System.Drawing.Size(325, 23)
        Me.LblGuide.TabIndex = 93
        Me.LblGuide.Text = "※投票数を指定し、実行ボタンを押下します。"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 521)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TxtMessage)
        Me.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "投票券発行アプリケーション"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TxtRePrintBango As System.Windows.Forms.TextBox
    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents TxtMessage As System.Windows.Forms.TextBox
    Friend WithEvents RdoNew As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RdoRePrint As System.Windows.Forms.RadioButton
    Friend WithEvents TxtCancelBango As System.Windows.Forms.TextBox
    Friend WithEvents RdoCancel As System.Windows.Forms.RadioButton
    Friend WithEvents TxtVoteCnt As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblCancelCnt As System.Windows.Forms.Label
    Friend WithEvents LblHakkoCnt As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents LblGuide As System.Windows.Forms.Label

End Class
