' Replaces the DotNetBarcode component (a barcode drawing library) with the members the ticket
' program calls: WriteBar draws a real QR code of the value onto a Graphics, through QRCoder.
Imports QRCoder

Public Class DotNetBarcode

    Public Enum Types
        QRCODE
    End Enum

    Public Property Type As Types = Types.QRCODE

    ''' <summary>Prints the check digit under linear codes; a QR code has none.</summary>
    Public Property PrintCheckDigitChar As Boolean

    ''' <summary>Draws the code of value at (x, y), fitted into width by height.</summary>
    Public Sub WriteBar(value As String, x As Single, y As Single, width As Single, height As Single, g As Graphics)
        Using gen As New QRCodeGenerator()
            Dim data As QRCodeData = gen.CreateQrCode(value, QRCodeGenerator.ECCLevel.M)
            Dim n As Integer = data.ModuleMatrix.Count
            Dim cw As Single = width / n
            Dim ch As Single = height / n
            For r As Integer = 0 To n - 1
                For c As Integer = 0 To n - 1
                    If data.ModuleMatrix(r)(c) Then
                        g.FillRectangle(Brushes.Black, x + c * cw, y + r * ch, cw, ch)
                    End If
                Next
            Next
        End Using
    End Sub

End Class
