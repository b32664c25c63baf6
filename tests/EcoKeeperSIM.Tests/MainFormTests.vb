''' <summary>What a user does on the signed-in default frmMain, as the program joins it.</summary>
Public Class MainFormTests

    ''' <summary>
    ''' A MEWTOCOL read for unit 01 of the words from 00100 to 00109. Its answer carries those ten
    ''' words as 40 hex digits.
    ''' </summary>
    Private Const C_RD100 As String = "%01#RDD0010000109**" & vbCr
    ''' <summary>
    ''' A C-mode frame for unit 00. Its answer holds registers 800 to 841, which is 42 registers of
    ''' four digits each. That makes 168 characters after a 23-character head, then the FCS, "*" and
    ''' CR: 23 + 168 + 4 = 195.
    ''' </summary>
    Private Const C_ECOKEEPER As String = "@00FA0040000000010100*" & vbCr

    <Fact>
    Public Sub StartShowsGeneratedValuesThenAsksForSignIn()
        OnUi(Sub()
                 SignedIn()
                 ' The hour is the one read when the dialog opened, and the expected values follow
                 ' it. At 14 o'clock, eco1 is "24.1" and meter2 is "140.2".
                 Dim h As Integer = CInt(StartScreen("hour"))
                 Assert.Equal("EcoKeeper&EcoPowerMeterシミュレータ", StartScreen("title"))
                 Assert.Equal(0, StartScreen("lists"))
                 Assert.True(CBool(StartScreen("ascii")))
                 Assert.True(CBool(StartScreen("auto")))
                 Assert.Equal((10 + h + 0.1).ToString("0.0"), StartScreen("eco1"))
                 Assert.Equal((h * 10 + 0.2).ToString("0.0"), StartScreen("meter2"))
                 Assert.Matches("^\d\d:\d\d:\d\d$", CStr(StartScreen("time")))
                 ' The dialog opens no sooner than 650 ms after Show, and within 5 s.
                 Assert.InRange(CLng(StartScreen("ms")), 650L, 5000L)
             End Sub)
    End Sub

    <Fact>
    Public Sub SignInNeedsIdAndPasswordThatMatch()
        OnUi(Sub()
                 SignedIn()
                 ' This is a dialog of its own, because SignedIn waits until only frmMain is open,
                 ' so the start-up dialog is gone.
                 Dim d As New FrmIDPASS
                 d.Show()
                 ' Each try is an ID, a password and the message expected. A password of a single
                 ' space counts as none.
                 For Each sTry() As String In {({"", SignInPass, "IDを入れてください。"}),
                                               ({SignInID, " ", "パスワードを入れてください。"}),
                                               ({SignInID, "x", "IDまたはパスワードが間違っています。"})}
                     d.txtID.Text = sTry(0)
                     d.txtPass.Text = sTry(1)
                     ' BoxFrom presses the box's button, so the click returns. The dialog stays up
                     ' with the result still -1.
                     Assert.Equal(sTry(2), BoxFrom(Sub() d.btnOK.PerformClick()))
                     Assert.True(d.Visible)
                     Assert.Equal(-1, G_IDPASS_Result)
                 Next
                 d.txtID.Text = SignInID
                 d.txtPass.Text = SignInPass
                 ' Nothing means the right pair opened no message box at all.
                 Assert.Null(BoxFrom(Sub() d.btnOK.PerformClick()))
                 Assert.Equal(0, G_IDPASS_Result)
                 Assert.False(d.Visible)
             End Sub)
    End Sub

    <Fact>
    Public Sub ListensOnTcpOneClientAtATime()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 ' The first call tries "0", "" and "abc" before a free port, and each is refused
                 ' with the same message. Later calls reuse the open port.
                 ListenPort()
                 Assert.Equal(Enumerable.Repeat("正しいポート番号を指定してください。", 3), BadPortBoxes)
                 Dim first As TcpClient = Peer
                 ' A four-byte "%01" & CR is too short to answer, so nothing comes back within 300
                 ' ms. The list still shows it as received.
                 Assert.Equal("", Ask("%01" & vbCr, 300))
                 Assert.Equal("RCV[4][%01" & vbCr & "]", LastLine(f.lstListen))
                 ' A second client takes over, and Ask now uses it.
                 Peer = New TcpClient("127.0.0.1", ListenPort())
                 Assert.Equal("", Ask("%02" & vbCr, 300))
                 Assert.Equal("RCV[4][%02" & vbCr & "]", LastLine(f.lstListen))
                 first.ReceiveTimeout = 2000
                 ' A Read of 0 bytes is the end of the stream: the simulator closed the first
                 ' client once the second connected.
                 Assert.Equal(0, first.GetStream().Read(New Byte(9) {}, 0, 10))
             End Sub)
    End Sub

    <Fact>
    Public Sub EcoKeeperFrameGetsItsRegisters()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 f.optAUTOVAL.Checked = True
                 Dim r As String = Ask(C_ECOKEEPER)
                 ' The reply is the request text with "00" added (23 characters), then the 168
                 ' register characters, then the XOR of everything before as the FCS, then "*" and
                 ' CR.
                 Assert.Equal(WithXor("@00FA004000000001010000" & r.Substring(23, 168)) & "*" & vbCr, r)
                 ' Register 805 follows txtEcoKeeper01 and register 841 follows txtEcoKeeper08,
                 ' each as the value times ten in four digits. Register 839 is fixed at 0009.
                 Assert.Equal((Val(f.txtEcoKeeper01.Text) * 10).ToString("0000"), Reg(r, 805))
                 Assert.Equal((Val(f.txtEcoKeeper08.Text) * 10).ToString("0000"), Reg(r, 841))
                 Assert.Equal("0009", Reg(r, 839))
                 ' The list line gives the reply's length, 195 characters.
                 Assert.Equal("Send:[195][" & r & "]", LastLine(f.lstListen))
             End Sub)
    End Sub

    <Fact>
    Public Sub PowerMeterReadGetsDataAndBcc()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 f.optAUTOVAL.Checked = True
                 Dim r As String = Ask(C_RD100)
                 ' The reply is "%01$RD", ten words as 40 hex digits, a two-digit BCC and CR: 6 +
                 ' 40 + 2 + 1 = 49, the length in the list line.
                 Assert.Matches("^%01\$RD[0-9A-F]{40}[0-9A-F]{2}\r$", r)
                 ' The first 46 characters are everything but the BCC and CR.
                 Assert.Equal(WithXor(r.Substring(0, 46)) & vbCr, r)
                 Assert.Equal("Send:[49][" & r & "]", LastLine(f.lstListen))
             End Sub)
    End Sub

    <Fact>
    Public Sub FixedValuesGoIntoTheAnswers()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 f.optKOTEI.Checked = True
                 ' Fixed mode takes the boxes as they stand. "12.3" becomes the register value
                 ' 0123, and text that is no number becomes 0000.
                 f.txtEcoKeeper01.Text = "12.3"
                 f.txtEcoKeeper02.Text = "abc"
                 Dim r As String = Ask(C_ECOKEEPER)
                 Assert.Equal("0123", Reg(r, 805))
                 Assert.Equal("0000", Reg(r, 806))
                 f.txtPowerMeter12.Text = "250"
                 ' 250 is out of range, so 99.9 is used and written back to the box. Times 100
                 ' that is 9990, hex 2706, sent low byte first as 0627 with a high word of 0000.
                 Assert.StartsWith("%01$RD" & "06270000", Ask(C_RD100))
                 Assert.Equal("99.9", f.txtPowerMeter12.Text)
                 f.optAUTOVAL.Checked = True
                 Ask(C_RD100)
                 ' Back in auto mode, answering a read rewrites the box from the hour: at 9
                 ' o'clock it becomes "90.1".
                 Assert.Equal((Now.Hour * 10 + 0.1).ToString("0.0"), f.txtPowerMeter12.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub HexOrAsciiInBothLists()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 Dim srv As TcpListener = ClientServer()
                 ' In hex display the message box is read as hex, so "25300D" is the three bytes
                 ' "%0" & CR.
                 f.txtMessage.Text = "25300D"
                 f.optDspHex.Checked = True
                 ' No answer is expected to three bytes, so Ask waits only 300 ms and the list
                 ' line is what counts.
                 Ask("%0" & vbCr, 300)
                 Assert.Equal("RCV[3][25300D]", LastLine(f.lstListen))
                 ' The same three bytes go out to the test's server. Both lists show them as hex
                 ' here, and as text once ASCII is chosen.
                 f.btnSend.PerformClick()
                 Assert.Equal("SND[3][25300D]", LastLine(f.lstClient))
                 f.optDspASCII.Checked = True
                 Ask("%0" & vbCr, 300)
                 Assert.Equal("RCV[3][%0" & vbCr & "]", LastLine(f.lstListen))
                 f.btnSend.PerformClick()
                 Assert.Equal("SND[3][%0" & vbCr & "]", LastLine(f.lstClient))
                 ' This takes the connection off the shared listener, so a later Accept gets its
                 ' own.
                 Accept(srv).Close()
             End Sub)
    End Sub

    <Fact>
    Public Sub SendGoesOutAsBytesAndTheReplyIsShown()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 Dim srv As TcpListener = ClientServer()
                 f.txtMessage.Text = "4142430D"
                 f.btnSend.PerformClick()
                 Using s As TcpClient = Accept(srv)
                     ' The hex text goes out as its bytes: "4142430D" arrives as "ABC" & CR.
                     Assert.Equal("ABC" & vbCr, ReadFrom(s, 3000))
                     s.GetStream().Write({&H4F, &H4B, &HD}, 0, 3)
                     ' The three bytes sent back show up as the client list's received line.
                     PumpUntil(Function() LastLine(f.lstClient) = "RCV[3][OK" & vbCr & "]")
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub EnterSendsTheTextOverANewConnection()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 ' OnKeyPress is protected, so reflection raises the KeyPress of a CR, as the
                 ' Enter key does.
                 Dim enter As Action = Sub() GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                                           .Invoke(f.txtMessage, {New KeyPressEventArgs(ChrW(13))})
                 f.txtMessage.Text = "HELLO"
                 ' Nothing listens there: the failed connect shows in the list instead of ending the program.
                 f.txtRemoteHost.Text = "127.0.0.1"
                 ' FreePort has already stopped its listener, so the connect is refused.
                 f.txtPortNo.Text = FreePort().ToString
                 Dim n As Integer = f.lstClient.Items.Count
                 enter()
                 ' The failure adds exactly one line, and that line is not the SENT line.
                 Assert.Equal(n + 1, f.lstClient.Items.Count)
                 Assert.NotEqual("SENT:HELLO", f.lstClient.Items(n))
                 Dim srv As TcpListener = ClientServer()
                 enter()
                 ' Enter sends the box as text, not as hex, and notes it as SENT.
                 Assert.Equal("SENT:HELLO", f.lstClient.Items(f.lstClient.Items.Count - 1))
                 Using s As TcpClient = Accept(srv), rd As New IO.StreamReader(s.GetStream())
                     s.ReceiveTimeout = 3000
                     ' ReadToEnd returns only at the end of the stream. So the program closed the
                     ' connection after "HELLO" and added no CR.
                     Assert.Equal("HELLO", rd.ReadToEnd())
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub DisConClosesTheClient()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 Dim srv As TcpListener = ClientServer()
                 ' One byte is sent so the server has something to read before the close.
                 f.txtMessage.Text = "0D"
                 f.btnSend.PerformClick()
                 Using s As TcpClient = Accept(srv)
                     f.btnDisConnect.PerformClick()
                     ' The list notes the close, ending with CR LF.
                     Assert.Equal("<TCP Client Close>" & vbCrLf, LastLine(f.lstClient))
                     s.ReceiveTimeout = 2000
                     ' The byte sent comes first, then Read gives 0: the program closed its end.
                     Assert.Equal(1, s.GetStream().Read(New Byte(9) {}, 0, 10))
                     Assert.Equal(0, s.GetStream().Read(New Byte(9) {}, 0, 10))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub AutoSendsEveryIntervalAndLocksTheTarget()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 Dim srv As TcpListener = ClientServer()
                 f.txtMessage.Text = "410D"
                 ' "1" gives one send a second, so the two reads below come 700 to 2000 ms apart.
                 f.txtINTERVAL.Text = "1"
                 f.btnContStart.PerformClick()
                 Assert.Equal("Stop", f.btnContStart.Text)
                 ' While sending on its own, the message, host and port boxes are read-only and
                 ' DisCon is off.
                 Assert.True(f.txtMessage.ReadOnly And f.txtRemoteHost.ReadOnly And f.txtPortNo.ReadOnly)
                 Assert.False(f.btnDisConnect.Enabled)
                 Using s As TcpClient = Accept(srv)
                     Assert.Equal("A" & vbCr, ReadFrom(s, 3000))
                     Dim sw As Stopwatch = Stopwatch.StartNew()
                     Assert.Equal("A" & vbCr, ReadFrom(s, 3000))
                     Assert.InRange(sw.ElapsedMilliseconds, 700L, 2000L)
                     f.btnContStart.PerformClick()
                 End Using
                 ' A second click stops the sending and gives the button its text and the boxes
                 ' back.
                 Assert.Equal("Auto", f.btnContStart.Text)
                 Assert.False(f.txtMessage.ReadOnly Or f.txtRemoteHost.ReadOnly Or f.txtPortNo.ReadOnly)
             End Sub)
    End Sub

End Class
