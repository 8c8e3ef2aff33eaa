Imports System.Net.Sockets

' The licence session check against the licence server stand-in.
Public Class SessionTests

    <Fact>
    Public Sub SessionCheckIsRefusedWithTheServersReason()
        Dim server = Process.Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenceServer.exe") & """")
        Try
            Dim address As New Uri(telegram_autopost.My.MySettings.Default.ApiBaseUrl)
            Assert.True(Ui.Until(Function() Listening(address)))
            Ui.Reset()
            Dim form = Ui.Open()
            ' Reflection's Invoke writes a ByRef argument back into this array, so args(0)
            ' receives the reason that CheckSession gives.
            Dim args As Object() = {""}
            Assert.False(CBool(Ui.CallPrivate(form, "CheckSession", args)))
            Assert.Equal("licence server stand-in: no session is valid here", args(0))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    Private Shared Function Listening(address As Uri) As Boolean
        Try
            Using client As New TcpClient(address.Host, address.Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function
End Class
