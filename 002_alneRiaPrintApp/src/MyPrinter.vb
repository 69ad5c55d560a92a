' Prints voting tickets on the Windows printing system in one of two layouts, chosen by a numeric
' type. The first layout builds a newline-separated string, stores it in printText, and has
' PrintStringAndQR split it into width-fitted lines, drawing a QR code for any line prefixed
' "qr:". The second layout fills the printData array with five PrintingLine entries, and
' PrintPage_2 stacks them down a single page. The fonts and bcSize, the barcode size read from
' configuration, are shared by both paths.
Imports System.Drawing
Imports System.Drawing.Printing

Public Class MyPrinter
    Implements IDisposable

    ''' <summary>
    ''' Describes one entry for PrintPage_2. An unset font or stringformat falls back to printFont
    ''' or the default format. A lineHeightRate of zero or less keeps the measured height.
    ''' </summary>
    Public Structure PrintingLine
        Public contents As String
        Public qr As Boolean
        Public font As Font
        Public stringformat As StringFormat
        Public lineHeightRate As Single
    End Structure

    ''' <summary>
    ''' Used as both the width and the height of every QR code. It also sets the text width in
    ''' PrintPage_2.
    ''' </summary>
    Private bcSize As Integer = 0

    Public Sub New()
        ' The AppSettings string is converted implicitly to Integer.
        bcSize = System.Configuration.ConfigurationManager.AppSettings("BARCODE_PRINT_SIZE_NORMAL")
    End Sub
    ''' <summary>
    ''' Disposes the two fonts this instance creates. printData(4) also holds a reference to
    ''' titleFont.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        printFont.Dispose()
        titleFont.Dispose()
    End Sub


    Private printFont As Font = New Drawing.Font("ＭＳ Ｐゴシック", 10)
    Private titleFont As Font = New Drawing.Font("ＭＳ Ｐゴシック", 15)
    Private printText As String = Nothing
    Private printPosition As Integer = 0

    ''' <summary>
    ''' Any type value other than the two listed prints nothing.
    ''' </summary>
    Public Sub PrintTicket(ByVal type As Integer, ByVal seq As String, ByVal 投票所コード As String, ByVal voteCnt As Integer, ByVal printCnt As Integer, ByVal timestamp As DateTime)
        Select Case type
            Case PrintType.Type兵庫県加東市
                Me.PrintTicket(seq, 投票所コード, voteCnt, printCnt, timestamp)
            Case PrintType.Type地方公共団体情報システム機構
                Me.PrintTicket_2(seq, 投票所コード, voteCnt, printCnt, timestamp)
        End Select
    End Sub

    Public Sub PrintTicket(ByVal seq As String, ByVal 投票所コード As String, ByVal voteCnt As Integer, ByVal printCnt As Integer, ByVal timestamp As DateTime)

        ' Element 0 is encoded into the QR code, and element 1 is printed beneath it as plain
        ' text.
        Dim qrValues As String() = QrValue.BuildQrData(seq, 投票所コード)
        Dim qrData As String = qrValues(0)
        Dim qrShow As String = qrValues(1)

        Dim strprint As New System.Text.StringBuilder
        strprint.Append("投票券")
        strprint.Append(Environment.NewLine)
        strprint.Append(MyProperty.システムＭ.選挙コード名称)
        strprint.Append(Environment.NewLine)
        strprint.Append("qr:" & qrData)
        strprint.Append(Environment.NewLine)
        strprint.Append(qrShow)
        strprint.Append(Environment.NewLine)
        strprint.Append(Environment.NewLine)
        strprint.Append("投票数　" & voteCnt.ToString)
        strprint.Append(Environment.NewLine)
        strprint.Append("発行回数　" & printCnt.ToString)
        strprint.Append(Environment.NewLine)
        strprint.Append("発行日時　" & timestamp.ToString("yyyy/MM/dd HH:mm:ss"))



        ' Stored in a field because the PrintPage handler reads it. pd.Print raises the PrintPage
        ' events before it returns.
        Me.printText = strprint.ToString

        'PrintDocumentオブジェクトの作成
        Dim pd As New System.Drawing.Printing.PrintDocument()
        AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf Me.PrintStringAndQR)

        '印刷
        pd.Print()

    End Sub

    ''' <summary>
    ''' printPosition carries the read position across pages, so each call resumes where the
    ''' previous page stopped.
    ''' </summary>
    Private Sub PrintStringAndQR(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Normalizes line endings once, at the start of a job. CRLF is replaced before lone CR,
        ' because the reverse order would turn each CRLF into two line feeds and add a blank line.
        If Me.printPosition = 0 Then
            Me.printText = Me.printText.Replace(Chr(13) & Chr(10), Chr(10))
            Me.printText = Me.printText.Replace(Chr(13), Chr(10))
        End If

        Dim x As Integer = 10
        Dim y As Integer = 10
        Dim lineCnt As Integer = 0

        ' Keeps emitting lines while another line of printFont height fits above the bottom margin
        ' and text remains.
        While e.MarginBounds.Bottom > y + Me.printFont.Height AndAlso Me.printPosition < Me.printText.Length
            Dim line As String = String.Empty

            While True
                ' A line feed, or the end of the text, ends the line and consumes the terminator.
                ' At the end this pushes printPosition past Length, which the outer loop condition
                ' catches.
                If Me.printPosition >= Me.printText.Length OrElse Me.printText(Me.printPosition) = vbLf Then
                    Me.printPosition += 1
                    Exit While
                End If

                line = line & Me.printText(Me.printPosition)

                ' The measurement is taken after appending a character. If the line is too wide,
                ' that character is removed and printPosition is not advanced, so the character
                ' starts the next line.
                If e.Graphics.MeasureString(line, Me.printFont).Width > e.MarginBounds.Width Then
                    line = line.Substring(0, line.Length - 1)
                    Exit While
                End If

                Me.printPosition += 1
            End While


            lineCnt += 1
            Dim usefont As System.Drawing.Font
            ' lineCnt is local, so the first line drawn on each page uses titleFont.
            If (lineCnt = 1) Then
                usefont = Me.titleFont
            Else
                usefont = (Me.printFont)
            End If
            '印刷を実行
            If (line.StartsWith("qr:")) Then
                Dim bc As New DotNetBarcode()
                bc.Type = DotNetBarcode.Types.QRCODE
                bc.PrintCheckDigitChar = True
                bc.WriteBar(line.Replace("qr:", ""), x, y, bcSize, bcSize, e.Graphics)
                y = y + bcSize - 25
            Else
                e.Graphics.DrawString(line, usefont, System.Drawing.Brushes.Black, _
                    x, y)
                y = y + usefont.GetHeight(e.Graphics)
            End If

        End While

        ' Resetting printPosition to 0 lets the next job start from the beginning and normalize
        ' its text again.
        If Me.printPosition >= Me.printText.Length Then
            e.HasMorePages = False
            Me.printPosition = 0
        Else
            e.HasMorePages = True
        End If
    End Sub

    Private Sub WriteQrCode(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal value As String)
        Dim bc As New DotNetBarcode()
        bc.Type = DotNetBarcode.Types.QRCODE
        bc.PrintCheckDigitChar = True

        bc.WriteBar(value, x, y, bcSize, bcSize, g)
    End Sub


    ''' <summary>
    ''' Filled by PrintTicket_2 and read by PrintPage_2.
    ''' </summary>
    Private printData() As PrintingLine


    Private Sub PrintTicket_2(ByVal seq As String, ByVal 投票所コード As String, ByVal voteCnt As Integer, ByVal printCnt As Integer, ByVal timestamp As DateTime)
        ' ReDim discards the previous entries and creates five, indexed 0 to 4.
        ReDim Me.printData(4)

        ' Keeps exactly the last four digits. For example, "7" becomes "0007", and "12345" becomes
        ' "2345".
        Dim seq4 As String = seq.PadLeft(4, "0"c)
        seq4 = seq4.Substring(seq4.Length - 4)
        Dim vcode As String = If(投票所コード Is Nothing, MyProperty.システムＭ.投票所コード, 投票所コード)
        ' CInt drops leading zeros, so vcode "0012" with seq4 "0007" gives "12-0007".
        Dim id As String = CInt(vcode) & "-" & seq4
        Me.printData(0).contents = "ID:" & id
        Me.printData(0).stringformat = New StringFormat
        Me.printData(0).stringformat.Alignment = StringAlignment.Far
        Me.printData(0).lineHeightRate = 1.5


        With Me.printData(1)
            .contents = timestamp.Year.ToString
            .lineHeightRate = 1.5
        End With

        With Me.printData(2)
            .contents = MyProperty.システムＭ.選挙コード名称
            .lineHeightRate = 1.5
        End With

        ' Uses vcode, so the fallback code also applies to the QR data.
        Dim val As String() = QrValue.BuildQrData(seq, vcode)

        With Me.printData(3)
            .contents = val(0)
            .qr = True
            .lineHeightRate = 1.5
        End With

        With Me.printData(4)
            .contents = voteCnt.ToString & "票"
            .font = titleFont
            .stringformat = New StringFormat() With {
                .Alignment = StringAlignment.Center,
                .LineAlignment = StringAlignment.Near
            }
            .lineHeightRate = 2.1
        End With

        Dim pd As New System.Drawing.Printing.PrintDocument()
        AddHandler pd.PrintPage, AddressOf Me.PrintPage_2
        pd.Print()

    End Sub

    ''' <summary>
    ''' Draws every entry on one page and never requests another.
    ''' </summary>
    Private Sub PrintPage_2(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim x As Integer = 10
        Dim y As Integer = 0
        ' For example, a bcSize of 150 gives 130, which is raised to the minimum of 200.
        Dim w As Single = bcSize - x * 2
        If w < 200 Then
            w = 200
        End If

        ' Entries are drawn in array order, each starting where the previous one ended.
        For Each data As PrintingLine In Me.printData
            If data.qr Then
                Me.WriteQrCode(g, x, y, data.contents)
                y += bcSize - 25
            Else
                Dim font As Font = If(data.font IsNot Nothing, data.font, Me.printFont)
                Dim tsize As SizeF = g.MeasureString(data.contents, font, CInt(w), data.stringformat)
                ' For example, a measured height of 20 with a rate of 1.5 reserves 30. With the
                ' default Near line alignment, the extra space falls below the text.
                Dim h As Single = If(data.lineHeightRate > 0, tsize.Height * data.lineHeightRate, tsize.Height)
                Dim rect As New RectangleF(x, y, w, h)
                g.DrawString(data.contents, font, Brushes.Black, rect, data.stringformat)
                y = y + rect.Height
            End If
        Next

        g.DrawLine(Pens.Yellow, 0, y, x, y)
        e.HasMorePages = False
    End Sub


End Class
