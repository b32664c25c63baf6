Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices
Imports EcoKeeperSIM.My

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms on one thread of their own and drives them as a user does: the
''' default instance frmMain signed in once, its TCP listener opened once (受信OPEN stays disabled
''' after that), and a client that talks to it over 127.0.0.1.
''' </summary>
Friend Module Ui
    ''' <summary>What DoMakeIDPass sets.</summary>
    Public Const SignInID As String = "SIMUSER"
    Public Const SignInPass As String = "YOUR_PASSWORD"

    Private ReadOnly Loc_Work As New BlockingCollection(Of Action)
    Private ReadOnly Loc_Thread As Thread = StartUiThread()
    Private Loc_Main As frmMain
    Private Loc_ListenPort As Integer
    Private Loc_Peer As TcpClient
    ''' <summary>The screen as the ID/password dialog opened over it, and when.</summary>
    Public StartScreen As New Dictionary(Of String, Object)
    ''' <summary>The message each bad port ("0", "", "abc") showed before the listener opened.</summary>
    Public BadPortBoxes As New List(Of String)

    Private Function StartUiThread() As Thread
        Dim t As New Thread(Sub()
                                For Each a As Action In Loc_Work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Return t
    End Function

    ''' <summary>Runs body on the forms' thread and rethrows what it throws.</summary>
    Public Sub OnUi(ByVal body As Action)
        Dim err As ExceptionDispatchInfo = Nothing
        Using done As New ManualResetEventSlim
            Loc_Work.Add(Sub()
                             Try
                                 body()
                             Catch ex As Exception
                                 err = ExceptionDispatchInfo.Capture(ex)
                             End Try
                             done.Set()
                         End Sub)
            If Not done.Wait(60000) Then Throw New TimeoutException("the forms' thread is still busy")
        End Using
        If err IsNot Nothing Then err.Throw()
    End Sub

    ''' <summary>Pumps the message loop until cond holds; fails after ms.</summary>
    Public Sub PumpUntil(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 5000)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until cond()
            If sw.ElapsedMilliseconds > ms Then Throw New TimeoutException("waited " & ms & " ms")
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
    End Sub

    Public Sub Pump(ByVal ms As Integer)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        PumpUntil(Function() sw.ElapsedMilliseconds >= ms)
    End Sub

    ''' <summary>
    ''' Arms a timer that hands the first open form matching isIt to act, as a user answers a
    ''' dialog that opens. Dispose it to disarm.
    ''' </summary>
    Public Function WhenOpen(ByVal isIt As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As Windows.Forms.Timer
        Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If f.Visible AndAlso isIt(f) Then
                                         tmr.Stop()
                                         act(f)
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    ''' <summary>
    ''' Runs act and returns the message of the message box it opened, pressing the box's button;
    ''' Nothing when none opened.
    ''' </summary>
    Public Function BoxFrom(ByVal act As Action) As String
        Dim shown As String = Nothing
        Using WhenOpen(Function(f) f.GetType().Name = "MessageBoxForm",
                       Sub(f)
                           shown = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                           f.Controls.OfType(Of Button)().First().PerformClick()
                       End Sub)
            act()
        End Using
        Return shown
    End Function

    ''' <summary>The default instance frmMain, started and signed in once.</summary>
    Public Function SignedIn() As frmMain
        If Loc_Main IsNot Nothing Then Return Loc_Main
        Dim f As frmMain = MyProject.Forms.frmMain
        Dim sw As Stopwatch = Stopwatch.StartNew()
        WhenOpen(Function(d) TypeOf d Is FrmIDPASS,
                 Sub(d)
                     StartScreen("ms") = sw.ElapsedMilliseconds
                     StartScreen("title") = f.Text
                     StartScreen("lists") = f.lstListen.Items.Count + f.lstClient.Items.Count
                     StartScreen("ascii") = f.optDspASCII.Checked
                     StartScreen("auto") = f.optAUTOVAL.Checked
                     StartScreen("hour") = Now.Hour
                     StartScreen("eco1") = f.txtEcoKeeper01.Text
                     StartScreen("meter2") = f.txtPowerMeter22.Text
                     StartScreen("time") = f.lblUpdateTime.Text
                     Dim p As FrmIDPASS = DirectCast(d, FrmIDPASS)
                     p.txtID.Text = SignInID
                     p.txtPass.Text = SignInPass
                     p.btnOK.PerformClick()
                 End Sub)
        f.Show()
        PumpUntil(Function() G_IDPASS_Result = 0 AndAlso Application.OpenForms.Count = 1)
        Loc_Main = f
        Return f
    End Function

    Public Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = DirectCast(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>The port the signed-in simulator listens on, after trying the bad ones first.</summary>
    Public Function ListenPort() As Integer
        If Loc_ListenPort <> 0 Then Return Loc_ListenPort
        Dim f As frmMain = SignedIn()
        For Each sPort As String In {"0", "", "abc"}
            f.txtPortNo2.Text = sPort
            BadPortBoxes.Add(BoxFrom(Sub() f.btnRcvStart.PerformClick()))
        Next
        Loc_ListenPort = FreePort()
        f.txtPortNo2.Text = Loc_ListenPort.ToString
        f.btnRcvStart.PerformClick()
        Return Loc_ListenPort
    End Function

    ''' <summary>The client connected to the simulator; Nothing makes the next Ask connect anew.</summary>
    Public Property Peer As TcpClient
        Get
            If Loc_Peer Is Nothing Then Loc_Peer = New TcpClient("127.0.0.1", ListenPort())
            Return Loc_Peer
        End Get
        Set(ByVal value As TcpClient)
            Loc_Peer = value
        End Set
    End Property

    ''' <summary>Sends the frame to the simulator and returns what came back within ms.</summary>
    Public Function Ask(ByVal sFrame As String, Optional ByVal ms As Integer = 3000) As String
        Dim c As TcpClient = Peer
        Dim bytOut() As Byte = Text.Encoding.ASCII.GetBytes(sFrame)
        c.GetStream().Write(bytOut, 0, bytOut.Length)
        Return ReadFrom(c, ms)
    End Function

    ''' <summary>What arrives on c within ms, up to and with a CR.</summary>
    Public Function ReadFrom(ByVal c As TcpClient, ByVal ms As Integer) As String
        Dim sIn As String = ""
        Dim buf(4095) As Byte
        Try
            PumpUntil(Function()
                          If c.Available > 0 Then sIn &= Text.Encoding.ASCII.GetString(buf, 0, c.GetStream().Read(buf, 0, buf.Length))
                          Return sIn.EndsWith(vbCr)
                      End Function, ms)
        Catch ex As TimeoutException
        End Try
        Return sIn
    End Function

    Private Loc_Server As TcpListener

    ''' <summary>
    ''' Points 送信 at a server of the test's own on 127.0.0.1 and closes the client (DisCon), so
    ''' the next send connects anew.
    ''' </summary>
    Public Function ClientServer() As TcpListener
        Dim f As frmMain = SignedIn()
        If Loc_Server Is Nothing Then
            Loc_Server = New TcpListener(IPAddress.Loopback, 0)
            Loc_Server.Start()
        End If
        f.txtRemoteHost.Text = "127.0.0.1"
        f.txtPortNo.Text = DirectCast(Loc_Server.LocalEndpoint, IPEndPoint).Port.ToString
        f.btnDisConnect.PerformClick()
        Return Loc_Server
    End Function

    Public Function Accept(ByVal srv As TcpListener) As TcpClient
        PumpUntil(Function() srv.Pending())
        Return srv.AcceptTcpClient()
    End Function

    ''' <summary>s and the XOR of its characters as two hex digits: the MEWTOCOL BCC and C-mode FCS.</summary>
    Public Function WithXor(ByVal s As String) As String
        Dim intX As Integer = 0
        For Each ch As Char In s
            intX = intX Xor AscW(ch)
        Next
        Return s & intX.ToString("X2")
    End Function

    ''' <summary>Register n (800 to 841) of an EcoKeeper reply.</summary>
    Public Function Reg(ByVal sReply As String, ByVal n As Integer) As String
        Return sReply.Substring(23 + (n - 800) * 4, 4)
    End Function

    ''' <summary>The text of the newest line of a list, without the time before it.</summary>
    Public Function LastLine(ByVal lst As ListBox) As String
        Dim s As String = CStr(lst.Items(lst.Items.Count - 1))
        Return s.Substring(s.IndexOf(":"c, 9) + 1)
    End Function

End Module
