''' <summary>
''' 投票者と開票の試験が共有する、システムＭの一項目の書き換え。
''' </summary>
Public Module SystemMSetting
    Public Sub SetSys(name As String, value As String)
        Using db As New MyDataBase
            Dim ds As New DataSet1
            db.FillシステムM(ds)
            ' FindBy項目名 returns Nothing for an unknown name, so this assignment then throws.
            ds.システムM.FindBy項目名(name).値 = value
            db.DeleteInsertシステムM(ds)
        End Using
    End Sub
End Module
