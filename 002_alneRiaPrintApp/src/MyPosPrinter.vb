' Prints voting tickets on a UnifiedPOS receipt printer held in the shared field
' FrmMain.P_PosPrinter. ReadyPrintDevice must run first: it finds the device by the configured
' POS_DEVICE_NAME, then opens, claims and enables it. ClosedPrintDevice undoes these steps.
' PrintTicket picks one of two layouts by PrintType; both print a QR code whose data and spaced
' text come from QrValue.BuildQrData, and both send styling, feeds and the cut as escape sequences
' inside PrintNormal text.
Imports Microsoft.PointOfService
Imports System.Runtime.InteropServices
Imports System.Configuration

Imports System.Windows.Forms

Public Class MyPosPrinter
    Implements IDisposable

#Region " 定数宣言 "

    ''' <summary>
    ''' Prefix for the UnifiedPOS escape sequences embedded in PrintNormal text, such as the
    ''' feed-and-cut sequence |fP.
    ''' </summary>
    Private Const ESC As String = ChrW(&H1B) '&H1B' エスケープコマンド

#End Region

#Region " 変数宣言 "

    ''' <summary>
    ''' Read from BARCODE_PRINT_SIZE_POS in the constructor and passed as both height and width of
    ''' every QR code printed.
    ''' </summary>
    Dim bcSize As Integer = 0  'サイズ

    ''' <summary>
    ''' ドライバー名称
    ''' </summary>
    Dim DriverTypeName As String = ""

    ''' <summary>
    ''' QRコードのシンボル
    ''' </summary>
    Dim qrSymbol As BarCodeSymbology = BarCodeSymbology.QRCode

#End Region

#Region " コンストラクタ "

    Public Sub New(ByVal posPrinter As PosPrinter)

        Me.bcSize = CInt(ConfigurationManager.AppSettings("BARCODE_PRINT_SIZE_POS"))

    End Sub

#End Region


#Region " リソース開放 "

    Public Sub Dispose() Implements System.IDisposable.Dispose

    End Sub

#End Region

#Region " setup/dispose Print Device API "

    ''' <summary>
    ''' 印刷デバイスをセットアップします。
    ''' </summary>
    ''' <exception cref="PosControlException">デバイスをセットアップできない時</exception>
    Public Sub ReadyPrintDevice()

        'POSプリンタの設定取得
        Dim deviceName As String = ConfigurationManager.AppSettings("POS_DEVICE_NAME")

        Dim devInfo As DeviceInfo
        Dim pex As New PosExplorer
        'デバイス検出
        FrmMain.P_PosPrinter = Nothing

        ' GetDevice returns Nothing when no device has that name. The shared field was cleared
        ' just before, so it stays Nothing when the exception below is thrown.
        devInfo = pex.GetDevice(DeviceType.PosPrinter, deviceName)
        If IsNothing(devInfo) Then
            Throw New PosControlException("POSプリンタを検知できませんでした。デフォルトプリンタに出力します。", ErrorCode.Disabled)
        End If

        'プリンタのインスタンス作成
        FrmMain.P_PosPrinter = CType(pex.CreateInstance(devInfo), PosPrinter)

        'デバイスのセットアップ
        FrmMain.P_PosPrinter.Open()
        ' Open, Claim, then DeviceEnabled is the required order. Claim waits up to 1000 ms for
        ' exclusive access and throws if it is not granted; the opened device is then closed.
        Try
            FrmMain.P_PosPrinter.Claim(1000)
            FrmMain.P_PosPrinter.DeviceEnabled = True
        Catch
            FrmMain.P_PosPrinter.Close()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' デバイスを解放します。
    ''' </summary>
    Public Sub ClosedPrintDevice()
        ' Acts only on an enabled device, undoing setup in reverse order: disable, release the
        ' claim, close.
        If Not IsNothing(FrmMain.P_PosPrinter) AndAlso FrmMain.P_PosPrinter.DeviceEnabled Then
            FrmMain.P_PosPrinter.DeviceEnabled = False
            FrmMain.P_PosPrinter.Release()
            FrmMain.P_PosPrinter.Close()
        End If
    End Sub

#End Region

#Region " PrintTicket "
    Public Sub PrintTicket(type As Integer, seq As String, 投票所コード As String, voteCnt As Integer, printCnt As Integer, timestamp As Date)

        ' The driver is recognised by its assembly name; a name containing SII switches the
        ' symbology to the value 506. qrSymbol is a field that is not reset, so once switched it
        ' stays switched for this instance.
        DriverTypeName = FrmMain.P_PosPrinter.GetType.Assembly.FullName
        If DriverTypeName.Contains("SII") Then
            '改造時にSCPX3を使用する事前提
            qrSymbol = CType(506, BarCodeSymbology)
        End If

        ' A type matching neither case prints nothing.
        Select Case type
            Case PrintType.Type兵庫県加東市
                PrintTicket(seq, 投票所コード, voteCnt, printCnt, timestamp)
            Case PrintType.Type地方公共団体情報システム機構
                PrintTicket_2(seq, 投票所コード, voteCnt, printCnt, timestamp)
        End Select

    End Sub

    Public Sub PrintTicket(seq As String, 投票所コード As String, voteCnt As Integer, printCnt As Integer, timestamp As Date)

        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, ESC & "|2C" & "投票券" & vbCrLf)
        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, MyProperty.システムＭ.選挙コード名称 & vbCrLf)

        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, ESC & "|30uF")

        'QRコード
        Dim qr() As String = QrValue.BuildQrData(seq, 投票所コード)
        Dim qrData As String = qr(0)
        Dim qrText As String = qr(1)

        ' The code itself prints only when the printer reports receipt barcode support, but the
        ' spaced text line below prints either way. The value -2 centers the code.
        If FrmMain.P_PosPrinter.CapRecBarCode Then
            FrmMain.P_PosPrinter.PrintBarCode(PrinterStation.Receipt, qrData, qrSymbol, bcSize, bcSize, -2, BarCodeTextPosition.Below)
        End If
        ' TrimEnd drops the space BuildQrData appends when the data length is a multiple of three.
        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, qrText.TrimEnd() & vbCrLf)

        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, ESC & "|30uF")
        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, "投票数　" & voteCnt.ToString() & vbCrLf)
        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, "発行回数　" & printCnt.ToString() & vbCrLf)
        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, "発行日時　" & timestamp.ToString("yyyy/MM/dd HH:mm:ss") & vbCrLf)

        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, ESC & "|30uF")

        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, ESC & "|fP")  '紙送り・カット

    End Sub

    Private Sub PrintTicket_2(seq As String, 投票所コード As String, voteCnt As Integer, printCnt As Integer, timestamp As Date)

        ' Doubles line spacing on the shared printer; the setting stays in effect for later
        ' prints.
        FrmMain.P_PosPrinter.RecLineSpacing = FrmMain.P_PosPrinter.RecLineHeight * 2

        '地方公共団体情報システム機構
        '-------------------------------------------------------------
        'SEQ番号
        '--------------------------
        'SEQ番号：右寄せ、下4桁を表示、数値であり4桁に満たない場合、「0」で補充
        Dim pad_seq As String = seq.PadLeft(4, "0"c)
        ' After left-padding with zeros, only the last four characters are kept: "7" gives "0007"
        ' and "123456" gives "3456".
        pad_seq = pad_seq.Substring(pad_seq.Length - 4)

        Dim 投票所コード2 As String
        If 投票所コード Is Nothing Then
            '投票所コードはシステムMから
            投票所コード2 = MyProperty.システムＭ.投票所コード
        Else
            投票所コード2 = 投票所コード
        End If

        ' CInt drops leading zeros, so station code "0012" with seq "7" gives "12-0007". A
        ' non-numeric code throws.
        Dim gyousei_code As String = CInt(投票所コード2) & "-" & pad_seq

        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, ESC & "|r" & "AID:" & gyousei_code & vbCrLf)

        '選挙執行年度
        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, CStr(timestamp.Year) & vbCrLf)


        '選挙名称
        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, MyProperty.システムＭ.選挙コード名称 & vbCrLf)


        'QRコード
        Dim qr() As String = QrValue.BuildQrData(seq, 投票所コード2)
        Dim qrData As String = qr(0)
        Dim qrText As String = qr(1)

        If FrmMain.P_PosPrinter.CapRecBarCode Then
            FrmMain.P_PosPrinter.PrintBarCode(PrinterStation.Receipt, qrData, qrSymbol, bcSize, bcSize, -2, BarCodeTextPosition.Below)
        End If

        ' Prints the vote count centered and enlarged, followed by 票.
        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, ESC & "|cA" & ESC & "|4C" & voteCnt & "票" & vbCrLf)

        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, ESC & "|60uF")

        FrmMain.P_PosPrinter.PrintNormal(PrinterStation.Receipt, ESC & "|fP")  '紙送り・カット

    End Sub

#End Region

End Class

Public Module QrValue
    ''' <summary>
    ''' Concatenates the election code, the station code (taken from the system settings when
    ''' omitted) and seq into qrData. qrText is qrData with a space after every third character,
    ''' e.g. "ABCDEFG" gives "ABC DEF G"; an empty qrData leaves qrText Nothing. Element 0 of the
    ''' result is the data and element 1 the text.
    ''' </summary>
    Public Function BuildQrData(seq As String, Optional 投票所コード As String = Nothing) As String()
        Dim 選挙コード As String = MyProperty.システムＭ.選挙コード

        '投票所コードはシステムMから
        Dim 投票所コード2 As String
        If 投票所コード Is Nothing Then
            投票所コード2 = MyProperty.システムＭ.投票所コード
        Else
            投票所コード2 = 投票所コード
        End If

        'QRコードの値
        Dim qrData As String = 選挙コード & 投票所コード2 & seq
        Dim qrText As String = Nothing
        For i As Integer = 1 To qrData.Length
            qrText = qrText & qrData.Substring(i - 1, 1)
            If i Mod 3 = 0 Then
                qrText = qrText & " "
            End If
        Next
        Return {qrData, qrText}
    End Function
End Module
