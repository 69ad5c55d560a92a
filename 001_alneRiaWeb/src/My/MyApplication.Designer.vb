Option Strict On
Option Explicit On


Namespace My

    Partial Friend Class MyApplication
        Private _Logger As Logger
        Public ReadOnly Property Logger() As Logger
            Get
                If _Logger Is Nothing Then
                    _Logger = New Logger(MyProperty.SysCode.ToString)

                    _Logger.SetUser(Request.UserHostAddress, "")

                    Dim host As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName)

                    For Each ip As System.Net.IPAddress In host.AddressList
                        If ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                            _Logger.SetUser(ip.ToString, "")
                        End If
                    Next

                    _Logger.SetForm("Web", "")

                End If
                Return _Logger
            End Get
        End Property
    End Class

End Namespace
