Imports System.IO

''' <summary>What starts the program with an argument, or ends it, each in its own process.</summary>
Public Class ProcessTests

    <Fact>
    Public Sub StartWithUdpSendsOverUdp()
        ' Port 0 lets the system pick a free UDP port to listen on.
        Using u As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Dim intPort As Integer = DirectCast(u.Client.LocalEndPoint, IPEndPoint).Port
            ' A blank port fails first; the program goes on and the next send arrives.
            Using c As New Child("UDP", "txtRemoteHost=127.0.0.1", "txtMessage=4142430D", "txtPortNo=", "btnSend", "txtPortNo=" & intPort, "btnSend")
                c.WaitFor("READY")
                u.Client.ReceiveTimeout = 20000
                ' These are the four bytes of "4142430D", sent as bytes over UDP. The first send,
                ' with a blank port, brought nothing here.
                Assert.Equal(New Byte() {&H41, &H42, &H43, &HD}, u.Receive(Nothing))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CancelAtSignInClosesTheProgram()
        ' "cancel" makes the child press 終了 on the ID/password dialog. The process ending on its
        ' own within 20 s shows the program closed.
        Using c As New Child("TCP", "cancel")
            Assert.True(c.Process.WaitForExit(20000))
        End Using
    End Sub

    <Fact>
    Public Sub NoAnswerWithSimModeOff()
        Dim intPort As Integer = FreePort()
        ' With the check box off the simulator gives no answers, though the listener still lists
        ' what came in.
        Using c As New Child("TCP", "chkEcoKeeperSIMMode=0", "txtPortNo2=" & intPort, "btnRcvStart")
            c.WaitFor("READY")
            Using t As New TcpClient("127.0.0.1", intPort)
                Dim bytOut() As Byte = Text.Encoding.ASCII.GetBytes("%01#RDD0010000109**" & vbCr)
                t.GetStream().Write(bytOut, 0, bytOut.Length)
                ' The 20 bytes are the frame's 19 characters and its CR, with the CR printed as
                ' \r.
                Assert.EndsWith("RCV[20][%01#RDD0010000109**\r]", c.WaitFor("L:"))
                ' This gives half a second for any answer. Available still being 0 means none
                ' came.
                Thread.Sleep(500)
                Assert.Equal(0, t.Available)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UdpListenShowsEachDatagram()
        ' A port another program holds shows its error and the program goes on.
        Using busy As New UdpClient With {.ExclusiveAddressUse = True}
            ' ExclusiveAddressUse keeps the port from being bound a second time, so the program's
            ' open fails with an ERR line.
            busy.Client.Bind(New IPEndPoint(IPAddress.Any, 0))
            Using c As New Child("UDP", "txtPortNo2=" & DirectCast(busy.Client.LocalEndPoint, IPEndPoint).Port, "btnRcvStart")
                Assert.Contains("ERR[", c.WaitFor("L:"))
            End Using
        End Using
        Dim intPort As Integer = FreePort()
        Using c As New Child("UDP", "txtPortNo2=" & intPort, "btnRcvStart")
            c.WaitFor("READY")
            Using u As New UdpClient()
                u.Send({&H41, &H42, &HD}, 3, "127.0.0.1", intPort)
                u.Send({&H43, &HD}, 2, "127.0.0.1", intPort)
            End Using
            ' Each datagram is a list line of its own with its own length: 3 bytes, then 2.
            Assert.EndsWith("RCV[3][AB\r]", c.WaitFor("L:"))
            Assert.EndsWith("RCV[2][C\r]", c.WaitFor("L:"))
        End Using
    End Sub

    <Fact>
    Public Sub EndSavesHostAndPort()
        Dim sPort As String = FreePort().ToString
        Using c As New Child("TCP", "txtRemoteHost=127.0.0.1", "txtPortNo=" & sPort, "btnEnd")
            ' btnEnd ends the program, which stores the host and port on its way out.
            Assert.True(c.Process.WaitForExit(20000))
        End Using
        ' GetSetting reads the values stored under UDPTOOL, section UDPNET.
        Assert.Equal(sPort, GetSetting("UDPTOOL", "UDPNET", "Port"))
        Assert.Equal("127.0.0.1", GetSetting("UDPTOOL", "UDPNET", "RemoteHost"))
    End Sub

    <Fact>
    Public Sub ListLinesAndErrorsGoToTheLogs()
        ' A listener already on the port makes the program's TCP open fail.
        Dim busy As New TcpListener(IPAddress.Any, 0)
        busy.Start()
        Dim intPort As Integer = DirectCast(busy.LocalEndpoint, IPEndPoint).Port
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim sListLog As String = Path.Combine(sDir, "LOG1_" & Now.ToString("dd") & ".LOG")
        Dim sErrorLog As String = Path.Combine(sDir, "ECOKEEPERSIM.LOG")
        ' Both logs are deleted first, so what is read below comes from this run only.
        File.Delete(sListLog)
        File.Delete(sErrorLog)
        Dim sErr As String
        Using c As New Child("TCP", "txtPortNo2=" & intPort, "btnRcvStart")
            sErr = c.WaitFor("L:")
        End Using
        busy.Stop()
        ' This keeps the text from ERR[ on, as the list showed it.
        sErr = sErr.Substring(sErr.IndexOf("ERR["))
        Assert.Contains("2:" & sErr, File.ReadAllText(sListLog))
        ' The error log holds the same text without ERR[ and its closing ]. Substring(4, Length -
        ' 5) drops four characters at the front and one at the end.
        Assert.Contains("frmMain:TCPListen_Open1:例外エラー:" & sErr.Substring(4, sErr.Length - 5), File.ReadAllText(sErrorLog))
    End Sub

End Class
