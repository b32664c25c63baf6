' Simulates monitoring devices from a WinForms window. It listens for requests over TCP, or over
' UDP when the first command-line argument is "UDP", and shows received bytes as hex or
' characters. With sim mode on, it writes back the reply string built by
' DoAnalyzeEcoKeeperPowerMeterCMD. It also acts as a TCP client that turns the hex text in
' txtMessage into bytes and sends it, either on demand or from an auto timer. Timers poll the
' sockets and write a marker string into a text box, and that box's TextChanged handler then does
' the reading or sending and clears the box. The eight EcoKeeper values and two power-meter sets
' are either taken as given (auto) or read from text boxes and range-checked (fixed).
Imports System.Net
Imports System.Net.Sockets

Public Class frmMain
    Dim encUni As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-16")
    ''' <summary>
    ''' Used by TCPListen_Send1 to turn each simulated reply string into bytes before writing it to
    ''' the accepted client.
    ''' </summary>
    Dim encSjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")

    Dim Loc_FirstTime As Integer
    ''' <summary>
    ''' Copied from chkEcoKeeperSIMMode when receiving starts. When False, received commands are
    ''' still shown and analyzed, but no reply is written back.
    ''' </summary>
    Dim Loc_SimMode As Boolean = True
    ''' <summary>
    ''' The number of 100 ms tmrAuto ticks in a second of send interval.
    ''' </summary>
    Const C_AUTOTICKS_PER_SEC As Integer = 10
    ''' <summary>
    ''' Parsed from txtPortNo2 by btnRcvStart_Click, which refuses to start when the value is below
    ''' 1.
    ''' </summary>
    Dim Loc_ListenPortNo1 As Integer
    ''' <summary>
    ''' Counts tmrAuto ticks since the last auto send. It is compared with Loc_ClientInterval and
    ''' reset to 0 when a send fires.
    ''' </summary>
    Dim Loc_SystemCount As Integer
    Dim Loc_ClientInterval As Integer
    Const C_ME = "ECOKEEPERSIM"
    Const C_TITLE_TCP = "EcoKeeper&EcoPowerMeterシミュレータ"
    Const C_TITLE_UDP = "EcoKeeper&EcoPowerMeterシミュレータ"
    ''' <summary>
    ''' Substituted for any fixed-mode value outside its range. For example, "150" typed for value 1
    ''' becomes 99.9. Because 99.9 lies inside every range checked below, it is then shown like any
    ''' other value.
    ''' </summary>
    Const C_DEFAULTVAL = 99.9

    '/*--------------------------------------------------------------------------------------------------*/
    Dim Loc_TcpListenerOpenFlag1 As Integer = 0
    ''' <summary>
    ''' Both flags are 0/1. The open flag is set only after the listener has started and is cleared
    ''' by TCPListen_Close1. The connect flag is 1 while an accepted client is held, and the close
    ''' routines clear it.
    ''' </summary>
    Dim Loc_TcpListenConnectFlag1 As Integer = 0
    Dim Loc_objTcpListener1 As System.Net.Sockets.TcpListener = Nothing 'Listenするオブジェクト
    Dim Loc_objTcpListenClient1 As System.Net.Sockets.TcpClient = Nothing '接続されたサーバーのオブジェクト
    ''' <summary>
    ''' Fetched from the accepted client on the first read, and set back to Nothing whenever that
    ''' client is closed, so each new connection gets its own stream.
    ''' </summary>
    Dim Loc_objNetworkStream1 As System.Net.Sockets.NetworkStream = Nothing '接続されたサーバーのオブジェクト
    ''' <summary>
    ''' tmrListen_Tick writes this marker into txtEventListen, and the handler treats any other
    ''' non-empty text as noise and erases it. C_TCP_EVENT plays the same role for txtEventTCPClient
    ''' and txtEventAuto.
    ''' </summary>
    Const C_EVENT1 = "#EVENT1#"
    Const C_TCP_EVENT = "#TCPEVENT#"

    ''' <summary>
    ''' Set to 1 only after a successful Connect in DoTCPOpen1, and reset to 0 by DoTCPClientClose.
    ''' The send routines use it to decide whether they must reopen first.
    ''' </summary>
    Dim Loc_TCPClientOpenFlag As Integer = 0
    Dim Loc_TCPIPClientAdr As String
    Dim Loc_TCPClientPort As Integer
    Dim Loc_objTcpClient As Sockets.TcpClient = Nothing
    ''' <summary>
    ''' DoTCPOpen1 leaves this as Nothing, and the send routines fetch it from Loc_objTcpClient
    ''' before writing.
    ''' </summary>
    Dim Loc_objNetStream As Sockets.NetworkStream = Nothing

    ''' <summary>
    ''' A VB upper bound of 2048 gives 2049 bytes, and each client-side Read asks for up to the
    ''' whole length.
    ''' </summary>
    Dim Loc_bytReceiveBuffer(2048) As Byte ' 受信データ用バッファ

#Region "セットアップデイコード"
    ''' <summary>
    ''' In auto mode, the ByRef arguments keep the caller's values and are only displayed. In fixed
    ''' mode, they are overwritten from the eight text boxes with Val, which parses a leading number
    ''' ("12.5abc" gives 12.5, "" gives 0). Values 1–3 and 5–7 must lie in [0, 100), and values 4
    ''' and 8 in [0, 1000); for example, "1000" in box 4 becomes 99.9. The return value reports the
    ''' mode, not success.
    ''' </summary>
    Public Function DoRetEcoKeeperVal(ByRef dblVAL1 As Double, ByRef dblVAL2 As Double, ByRef dblVAL3 As Double, ByRef dblVAL4 As Double, _
            ByRef dblVAL5 As Double, ByRef dblVAL6 As Double, ByRef dblVAL7 As Double, ByRef dblVAL8 As Double) As Boolean

        Dim bolAUTOVAL As Boolean = optAUTOVAL.Checked()

        If bolAUTOVAL = False Then
            '//固定値の場合は、セットする
            dblVAL1 = Val(txtEcoKeeper01.Text.Trim)
            dblVAL2 = Val(txtEcoKeeper02.Text.Trim)
            dblVAL3 = Val(txtEcoKeeper03.Text.Trim)
            dblVAL4 = Val(txtEcoKeeper04.Text.Trim)
            dblVAL5 = Val(txtEcoKeeper05.Text.Trim)
            dblVAL6 = Val(txtEcoKeeper06.Text.Trim)
            dblVAL7 = Val(txtEcoKeeper07.Text.Trim)
            dblVAL8 = Val(txtEcoKeeper08.Text.Trim)

            If dblVAL1 < 0 Or dblVAL1 >= 100 Then
                dblVAL1 = C_DEFAULTVAL
            End If
            If dblVAL2 < 0 Or dblVAL2 >= 100 Then
                dblVAL2 = C_DEFAULTVAL
            End If
            If dblVAL3 < 0 Or dblVAL3 >= 100 Then
                dblVAL3 = C_DEFAULTVAL
            End If
            If dblVAL4 < 0 Or dblVAL4 >= 1000 Then
                dblVAL4 = C_DEFAULTVAL
            End If
            If dblVAL5 < 0 Or dblVAL5 >= 100 Then
                dblVAL5 = C_DEFAULTVAL
            End If
            If dblVAL6 < 0 Or dblVAL6 >= 100 Then
                dblVAL6 = C_DEFAULTVAL
            End If
            If dblVAL7 < 0 Or dblVAL7 >= 100 Then
                dblVAL7 = C_DEFAULTVAL
            End If
            If dblVAL8 < 0 Or dblVAL8 >= 1000 Then
                dblVAL8 = C_DEFAULTVAL
            End If

        End If

        'セットする
        DoDspEcoKeeperVal(dblVAL1, dblVAL2, dblVAL3, dblVAL4, dblVAL5, dblVAL6, dblVAL7, dblVAL8)

        Return bolAUTOVAL
    End Function

    ''' <summary>
    ''' Same pattern for meter 1. Note the box-to-argument mapping: box 11 feeds SHUNJI, box 12
    ''' feeds SEKISAN and box 13 feeds LOADON, and all three must lie in [0, 100).
    ''' </summary>
    Public Function DoRetEcoPowerMeter1Val(ByRef dblSEKISAN As Double, ByRef dblSHUNJI As Double, ByRef dblLOADON As Double, ByRef dblLOADOF As Double) As Boolean
        Dim bolAUTOVAL As Boolean = optAUTOVAL.Checked

        If bolAUTOVAL = False Then
            dblSHUNJI = Val(txtPowerMeter11.Text.Trim)
            dblSEKISAN = Val(txtPowerMeter12.Text.Trim)
            dblLOADON = Val(txtPowerMeter13.Text.Trim)

            If dblSEKISAN < 0 Or dblSEKISAN >= 100 Then
                dblSEKISAN = C_DEFAULTVAL
            End If
            If dblSHUNJI < 0 Or dblSHUNJI >= 100 Then
                dblSHUNJI = C_DEFAULTVAL
            End If
            If dblLOADON < 0 Or dblLOADON >= 100 Then
                dblLOADON = C_DEFAULTVAL
            End If
        End If

        ' Derived in both modes from LOADON. For example, LOADON 4 gives (4+1)/10 = 0.5. The value
        ' goes back to the caller but is not shown on screen.
        dblLOADOF = (dblLOADON + 1) / 10

        DoDspEcoPowerMeter1Val(dblSEKISAN, dblSHUNJI, dblLOADON, dblLOADOF)
        Return bolAUTOVAL
    End Function

    ''' <summary>
    ''' Meter 2 counterpart, reading boxes 21–23 with the same ranges and default.
    ''' </summary>
    Public Function DoRetEcoPowerMeter2Val(ByRef dblSEKISAN As Double, ByRef dblSHUNJI As Double, ByRef dblLOADON As Double, ByRef dblLOADOF As Double) As Boolean

        Dim bolAUTOVAL As Boolean = optAUTOVAL.Checked

        If bolAUTOVAL = False Then
            dblSHUNJI = Val(txtPowerMeter21.Text.Trim)
            dblSEKISAN = Val(txtPowerMeter22.Text.Trim)
            dblLOADON = Val(txtPowerMeter23.Text.Trim)

            If dblSEKISAN < 0 Or dblSEKISAN >= 100 Then
                dblSEKISAN = C_DEFAULTVAL
            End If
            If dblSHUNJI < 0 Or dblSHUNJI >= 100 Then
                dblSHUNJI = C_DEFAULTVAL
            End If
            If dblLOADON < 0 Or dblLOADON >= 100 Then
                dblLOADON = C_DEFAULTVAL
            End If

        End If

        ' Meter 2 adds 2 instead of 1. For example, LOADON 4 gives 0.6, and the default 99.9 gives
        ' 10.19.
        dblLOADOF = (dblLOADON + 2) / 10

        DoDspEcoPowerMeter2Val(dblSEKISAN, dblSHUNJI, dblLOADON, dblLOADOF)
        Return bolAUTOVAL
    End Function
#End Region

#Region "値表示関連"
    Public Function DoIsAutoVal() As Boolean
        Return optAUTOVAL.Checked
    End Function

    ''' <summary>
    ''' Pushes the shared G_ values onto the screen. DoInitScreen calls it right after
    ''' DoGenerateSIMData so the boxes start filled. Each of the three display calls refreshes the
    ''' update-time label.
    ''' </summary>
    Public Sub DoDispVal()
        DoDspEcoKeeperVal(G_dbl1_1_OUT, G_dbl1_2_INN, G_dbl1_3_EXT, G_dbl1_4_HZT, G_dbl2_1_OUT, G_dbl2_2_INN, G_dbl2_3_EXT, G_dbl2_4_HZT)
        DoDspEcoPowerMeter1Val(G_dblSEKISAN1, G_dblSHUNJI1, G_dblLOADON1, G_dblLOADOF1)
        DoDspEcoPowerMeter2Val(G_dblSEKISAN2, G_dblSHUNJI2, G_dblLOADON2, G_dblLOADOF2)
    End Sub

    ''' <summary>
    ''' Each value is shown with one decimal through DoRetDspVal1, and the update time is refreshed
    ''' afterwards.
    ''' </summary>
    Private Sub DoDspEcoKeeperVal(ByRef dblVAL1 As Double, ByVal dblVAL2 As Double, ByVal dblVAL3 As Double, ByVal dblVAL4 As Double, _
        ByVal dblVAL5 As Double, ByVal dblVAL6 As Double, ByVal dblVAL7 As Double, ByVal dblVAL8 As Double)

        txtEcoKeeper01.Text = DoRetDspVal1(dblVAL1)
        txtEcoKeeper02.Text = DoRetDspVal1(dblVAL2)
        txtEcoKeeper03.Text = DoRetDspVal1(dblVAL3)
        txtEcoKeeper04.Text = DoRetDspVal1(dblVAL4)
        txtEcoKeeper05.Text = DoRetDspVal1(dblVAL5)
        txtEcoKeeper06.Text = DoRetDspVal1(dblVAL6)
        txtEcoKeeper07.Text = DoRetDspVal1(dblVAL7)
        txtEcoKeeper08.Text = DoRetDspVal1(dblVAL8)
        DoDispUpdateTime()
    End Sub

    ''' <summary>
    ''' SHUNJI is shown with two decimals and the others with one. dblLOADOF is accepted but not
    ''' displayed.
    ''' </summary>
    Private Sub DoDspEcoPowerMeter1Val(ByVal dblSEKISAN As Double, ByVal dblSHUNJI As Double, ByVal dblLOADON As Double, ByVal dblLOADOF As Double)
        txtPowerMeter11.Text = DoRetDspVal2(dblSHUNJI)
        txtPowerMeter12.Text = DoRetDspVal1(dblSEKISAN)
        txtPowerMeter13.Text = DoRetDspVal1(dblLOADON)
        DoDispUpdateTime()
    End Sub

    Private Sub DoDspEcoPowerMeter2Val(ByVal dblSEKISAN As Double, ByVal dblSHUNJI As Double, ByVal dblLOADON As Double, ByVal dblLOADOF As Double)
        txtPowerMeter21.Text = DoRetDspVal2(dblSHUNJI)
        txtPowerMeter22.Text = DoRetDspVal1(dblSEKISAN)
        txtPowerMeter23.Text = DoRetDspVal1(dblLOADON)
        DoDispUpdateTime()
    End Sub

    Private Sub DoDispUpdateTime()
        lblUpdateTime.Text = KSPTime2()
    End Sub

    ''' <summary>
    ''' Rounds to one decimal. For example, 12.34 shows "12.3" and 7 shows "7.0".
    ''' </summary>
    Private Function DoRetDspVal1(ByVal dblVAL As Double) As String
        Return dblVAL.ToString("0.0")
    End Function

    ''' <summary>
    ''' Two decimals. For example, 1.5 shows "1.50".
    ''' </summary>
    Private Function DoRetDspVal2(ByVal dblVAL As Double) As String
        Return dblVAL.ToString("0.00")
    End Function

#End Region

    ''' <summary>
    ''' Enter in txtMessage triggers this. Each call opens a new TcpClient to the host and port in
    ''' the text boxes and sends the trimmed message as UTF-8 text, without hex decoding. It then
    ''' logs either "SENT:" or the exception message to lstClient. A port box holding non-numeric
    ''' text gives 0 through Val, so Connect fails and the error is listed.
    ''' </summary>
    Private Sub SendMessage()
        Dim ClientNtwStream As NetworkStream
        Dim sSndMsg As String
        Dim sSndHostAdr As String = Trim(txtRemoteHost.Text)
        Dim iSndPortNo As Integer = Val(Trim$(txtPortNo.Text))

        Dim Client2 As New TcpClient

        sSndMsg = Trim(txtMessage.Text)
        Try
            Client2.Connect(sSndHostAdr, iSndPortNo)
            ClientNtwStream = Client2.GetStream()
            ' 文字列をUTF8形式のバイト配列へ変換
            Dim buffer2 As Byte() = System.Text.Encoding.UTF8.GetBytes(sSndMsg)

            ClientNtwStream.Write(buffer2, 0, buffer2.Length)

            lstClient.Items.Add("SENT:" & sSndMsg)
        Catch ex As Exception
            lstClient.Items.Add(ex.Message)
        End Try
        ' Outside the Try, so the client is closed whether Connect or Write succeeded or threw.
        Client2.Close()
    End Sub
    Private Sub DoInitScreen()
        lstListen.Items.Clear()
        lstClient.Items.Clear()
        optDspHex.Checked = True
        optDspASCII.Checked = False
        optAUTOVAL.Checked = True
        optKOTEI.Checked = False

        ' The message box starts with the hex form of a fixed command, with a trailing 0D byte
        ' appended.
        txtMessage.Text = DoRetHex_ByStr("%EE#RDD0010000104**") & "0D"

        optDspASCII.Checked = True

        ' Simulated data is generated before DoDispVal so the first display shows it.
        DoGenerateSIMData()
        DoDispVal()
        DoDispTitle()
    End Sub
    Private Sub DoDispTitle()
        ' Both title constants hold the same text, so the title looks the same in TCP and UDP
        ' mode.
        If G_TCP_UDP = 0 Then
            Me.Text = C_TITLE_TCP
        Else
            Me.Text = C_TITLE_UDP
        End If
    End Sub

    Private Sub DoSetFocusFirstTime()
        ' A focus failure is ignored, since focus is only a convenience after startup or after
        ' starting the receiver.
        Try
            txtEcoKeeper01.Focus()
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
#Region "イベント処理"
    '#################################################################################################
    Private Sub txtMessage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMessage.KeyPress
        ' Enter sends immediately. Marking the key handled keeps the carriage return out of the
        ' text box.
        If e.KeyChar = ChrW(13) Then
            SendMessage()
            e.Handled = True
        End If
    End Sub
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Persists the client target under "UDPTOOL"/"UDPNET" with the VB settings store as the
        ' window closes. btnEnd_Click's Me.Close also passes through here.
        SaveSetting("UDPTOOL", "UDPNET", "Port", txtPortNo.Text)
        SaveSetting("UDPTOOL", "UDPNET", "RemoteHost", txtRemoteHost.Text)
    End Sub

    ''' <summary>
    ''' Initializes the simulation and protocol helpers and logging, then picks the transport: TCP
    ''' by default, UDP when the first command-line token equals "UDP". It builds the screen and
    ''' arms a one-shot 700 ms timer for positioning and the login dialog.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '//初期化
        DoInitSimulation()
        DoInitOmron()
        DoMEWTOCOL_Init()

        '//ログ初期化
        Call KSPLoggingInit_WithMainName(C_ME)

        '//受信方法の決定
        G_TCP_UDP = 0

        Dim iSts As Integer

        iSts = KSPGetCommandLine()
        If iSts > 0 Then
            If KSD_Cmd(1) = "UDP" Then
                G_TCP_UDP = 1
            End If
        End If
        '//スクリーン再表示
        DoInitScreen()

        tmrOneTime.Interval = 700
        tmrOneTime.Enabled = True
    End Sub

    '#################################################################################################
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        ' Close runs FormClosing, so the settings are saved, and End then terminates the whole
        ' process.
        Me.Close()
        End
    End Sub

    ''' <summary>
    ''' Starts receiving in the chosen transport. The sim-mode checkbox is captured here, so later
    ''' changes to it have no effect while receiving. Empty or non-numeric port text becomes 0
    ''' through Val and is rejected with a message, which leaves the button enabled.
    ''' </summary>
    Private Sub btnRcvStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRcvStart.Click
        txtPortNo2.Text = txtPortNo2.Text.Trim
        Loc_ListenPortNo1 = Val(txtPortNo2.Text)

        Loc_SimMode = chkEcoKeeperSIMMode.Checked

        If Loc_ListenPortNo1 < 1 Then
            MsgBox("正しいポート番号を指定してください。", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' Disabled before opening so a second click cannot start a second listener.
        btnRcvStart.Enabled = False

        If G_TCP_UDP = 0 Then
            TCPListen_Open1()
        Else
            Try
                ' In UDP mode, KSPUDP_RecvAsync receives on the port, and tmrListen then drains
                ' one queued entry every 100 ms.
                KSPUDP_RecvAsync(Loc_ListenPortNo1)

                tmrListen.Interval = 100
                tmrListen.Start()
            Catch ex As Exception
                Call KSPWrite_Logging(G_MyLOGLevelAlways, 2, "frmMain:KSPUDP_RecvAsync:例外エラー:" & ex.Message)
                DoDispListen("ERR[" & ex.Message & "]")
            End Try
        End If
        DoSetFocusFirstTime()
    End Sub

    ''' <summary>
    ''' In TCP mode, the text is sent as hex-digit pairs through DoSendTCP1_Bin; in UDP mode,
    ''' KSPUDP_Send_BINHEX sends it to the host and port in the boxes. The button stays disabled
    ''' during the send, which also makes txtEventAuto skip auto sends that arrive meanwhile.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim sSndData As String, iPORT As Integer

        btnSend.Enabled = False
        sSndData = txtMessage.Text

        If G_TCP_UDP = 0 Then
            DoSendTCP1_Bin(sSndData)
        Else
            iPORT = Val(txtPortNo.Text.Trim)
            Try
                KSPUDP_Send_BINHEX(sSndData, txtRemoteHost.Text, iPORT)
            Catch ex As Exception
                DoDispTextClient(ex.Message)
            End Try
        End If
        btnSend.Enabled = True
    End Sub

    Private Sub btnDisConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisConnect.Click
        DoTCPClientClose()
    End Sub

    ''' <summary>
    ''' Toggles auto sending based on the button caption. While "Stop" is shown, the message, host
    ''' and port fields are read-only, so every auto send goes to a fixed target, and disconnect is
    ''' disabled.
    ''' </summary>
    Private Sub btnContStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContStart.Click

        btnContStart.Enabled = False

        If btnContStart.Text = "Auto" Then
            btnContStart.Text = "Stop"

            ' 100 ms matches C_AUTOTICKS_PER_SEC, which converts the seconds in txtINTERVAL into
            ' ticks.
            tmrAuto.Interval = 100
            tmrAuto.Enabled = True

            btnSend.Enabled = True
            btnDisConnect.Enabled = False

            txtMessage.ReadOnly = True
            txtRemoteHost.ReadOnly = True
            txtPortNo.ReadOnly = True
        Else
            btnContStart.Text = "Auto"
            tmrAuto.Enabled = False

            btnSend.Enabled = True
            btnDisConnect.Enabled = True

            txtMessage.ReadOnly = False
            txtRemoteHost.ReadOnly = False
            txtPortNo.ReadOnly = False
        End If
        btnContStart.Enabled = True
    End Sub

    '#################################################################################################
    Private Sub tmrOneTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrOneTime.Tick
        Dim planHeight As Integer

        ' Disabled first so this handler runs only once.
        tmrOneTime.Enabled = False

        ' Places the form at the bottom-left of the working area. For example, a working height of
        ' 1040 and a form height of 600 give Top = 440.
        planHeight = System.Windows.Forms.SystemInformation.WorkingArea.Height

        Me.Left = 0
        Me.Top = planHeight - Me.Height

        ' The ID/password dialog sets G_IDPASS_Result. Only 0 lets the window stay open; any other
        ' value closes it.
        Call subInpIDPass()
        If G_IDPASS_Result = 0 Then
            Call DoSetFocusFirstTime()
        Else
            Me.Close()
        End If
    End Sub

    '--------------------------------------------
    Private Sub subInpIDPass()
        Dim objFrmIDPass As FrmIDPASS = New FrmIDPASS
        objFrmIDPass.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' explicitly.
        objFrmIDPass.Dispose()
    End Sub
    '################################################################################################
    Private Sub tmrListen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrListen.Tick
        ' Polls every 100 ms once receiving has started. In UDP mode it removes at most one queued
        ' entry per tick, so a backlog drains one entry per tick. In TCP mode it accepts new
        ' connections and then raises the read handler through txtEventListen.
        Dim Cnt As Integer
        Dim sRcv As String

        If G_TCP_UDP <> 0 Then
            '//UDP
            Cnt = DoRetQueueDAT1Cnt()
            If Cnt < 1 Then
                Exit Sub
            End If

            sRcv = DoGetQueueDAT1() '//常に１個だけとる
            DoDispListen_RcvData(sRcv)
        Else
            '//TCP
            '#TCP#
            Try
                If Loc_TcpListenerOpenFlag1 = 0 Then
                    Exit Sub
                End If

                ' Pending is checked first so that AcceptTcpClient returns without waiting and the
                ' UI thread is never blocked. With nothing pending and no client, the tick ends.
                If Not (Loc_objTcpListener1.Pending) Then
                    '//EVENTがない->Exit
                    If Loc_TcpListenConnectFlag1 = 0 Then
                        Exit Sub
                    End If
                Else
                    '存在した場合
                    If Loc_TcpListenConnectFlag1 = 1 Then
                        ' Only one client is served at a time: a new connection replaces the
                        ' current one.
                        Call TCPListenClient_Close1()
                    End If
                    '発生しているイベントを受け取る
                    Loc_objTcpListenClient1 = Loc_objTcpListener1.AcceptTcpClient()
                    Loc_TcpListenConnectFlag1 = 1
                End If

                '# Event -> Event
                If Loc_TcpListenConnectFlag1 = 1 Then
                    ' The marker is written only when the box is empty, and the handler clears the
                    ' box when done. So each tick with a connected client triggers one read pass.
                    If txtEventListen.Text = "" Then
                        txtEventListen.Text = C_EVENT1
                    End If
                End If
            Catch ex As Exception
                ' Err.Description carries the message of the exception just caught.
                Call KSPWrite_Logging(G_MyLOGLevelAlways, 2, "frmMain:tmrTCP_Tick:例外エラー:" & Err.Description)
                DoDispListen("ERR[" & Err.Description & "]")
                Exit Sub
            End Try
        End If '//TCPIP_UDPIP판정
    End Sub
    '###############################################################################################
    Private Sub txtEventListen_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventListen.TextChanged
        ' Runs the server-side read pass when tmrListen_Tick writes C_EVENT1. The final clear
        ' re-enters this handler with "" and exits at the first check. If the client has
        ' disconnected, it is closed and the pass ends.
        Dim iSts As Integer, bytBUFF(2048) As Byte, sRcv As String

        If txtEventListen.Text = "" Then
            Exit Sub
        End If
        If txtEventListen.Text <> C_EVENT1 Then
            txtEventListen.Text = ""
            Exit Sub
        End If
        If Loc_objTcpListenClient1.Connected = False Then
            Call TCPListenClient_Close1()
            'クライアントが存在しない場合
            txtEventListen.Text = ""
            Exit Sub
        End If
        'クライアントから送られたデータを受信し、クライアントに送り返す
        Try
            If Loc_objNetworkStream1 Is Nothing Then
                Loc_objNetworkStream1 = Loc_objTcpListenClient1.GetStream()
            End If

            ' Reads as long as data are available. Each chunk of up to 2049 bytes is shown,
            ' analyzed and answered separately, so a command split across two reads is analyzed as
            ' two pieces.
            Do
                If Loc_objNetworkStream1.DataAvailable = True Then
                    iSts = Loc_objNetworkStream1.Read(bytBUFF, 0, bytBUFF.Length)
                    If iSts > 0 Then
                        '//デバッグモードごとに表示
                        sRcv = DoRetHex_ByByte(bytBUFF, iSts)
                        DoDispListen_RcvData(sRcv)

                        '//データのシミュレーション
                        Dim sSndData As String = DoAnalyzeEcoKeeperPowerMeterCMD(sRcv)

                        If Loc_SimMode = True Then
                            If sSndData <> "" Then
                                TCPListen_Send1(sSndData)
                            End If
                        End If
                    End If
                Else
                    ' NetworkStream.ReadTimeout defaults to infinite (-1), which is non-zero, so
                    ' the loop ends as soon as no data remain. A timeout of 0 would keep it
                    ' spinning.
                    If Loc_objNetworkStream1.ReadTimeout <> 0 Then
                        Exit Do
                    End If
                End If
            Loop
        Catch ex As Exception
            Call KSPWrite_Logging(G_MyLOGLevelAlways, 2, "frmMain:txtEvent1_TextChanged:例外エラー:" & ex.Message)
            DoDispListen("ERR[" & ex.Message & "]")
        End Try

        ' Cleared so the next tick's write of the same marker changes the text again and raises
        ' TextChanged.
        txtEventListen.Text = ""
    End Sub
    '################################################################################################
    '
    Private Sub tmrTCPClient_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTCPClient.Tick
        ' Polls the client connection every 100 ms by writing the marker. The matching TextChanged
        ' handler reads and then clears it.
        If txtEventTCPClient.Text <> C_TCP_EVENT Then
            txtEventTCPClient.Text = C_TCP_EVENT
        End If
    End Sub

    Private Sub txtEventTCPClient_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventTCPClient.TextChanged
        If txtEventTCPClient.Text = "" Then
            Exit Sub
        End If
        If txtEventTCPClient.Text <> C_TCP_EVENT Then
            txtEventTCPClient.Text = ""
            Exit Sub
        End If
        ' The receive pass runs inside the event, and the box is cleared afterwards so the next
        ' tick can raise the event again.
        Call DoTCPClient_DataReceive()
        txtEventTCPClient.Text = ""
    End Sub

    Private Sub tmrAuto_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAuto.Tick
        Loc_SystemCount = Loc_SystemCount + 1
        ' tmrAuto ticks every 100 ms, and Loc_ClientInterval counts ticks: interval seconds ×
        ' C_AUTOTICKS_PER_SEC (10). With the default "3", a send fires every 30 ticks, about 3 s.
        ' Loc_ClientInterval starts at 0, so the first tick sends at once. A changed interval
        ' takes effect only after the next send.
        If Loc_SystemCount < Loc_ClientInterval Then
            Exit Sub
        End If
        Loc_SystemCount = 0
        ' Val then CInt, which rounds half to even. For example, "2.5" gives 2 and then 20 ticks,
        ' and an empty box gives 0, which fires on every tick.
        Loc_ClientInterval = CInt(Val(txtINTERVAL.Text)) * C_AUTOTICKS_PER_SEC
        If txtEventAuto.Text <> C_TCP_EVENT Then
            txtEventAuto.Text = C_TCP_EVENT
        End If
    End Sub

    Private Sub txtEventAuto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventAuto.TextChanged
        If txtEventAuto.Text = "" Then
            Exit Sub
        End If
        If txtEventAuto.Text <> C_TCP_EVENT Then
            txtEventAuto.Text = ""
            Exit Sub
        End If

        ' PerformClick runs btnSend_Click synchronously. A click is skipped while a previous send
        ' still has the button disabled.
        If btnSend.Enabled = True Then
            btnSend.PerformClick()
        End If

        txtEventAuto.Text = ""
    End Sub
#End Region

#Region "TCPListen関連"
    '//TCPListen関連
    Private Sub TCPListen_Send1(ByVal sMsg As String)
        Try
            Dim buffer2() As Byte
            ' Shift-JIS bytes are written, while the log shows the character count. For example, a
            ' two-character Japanese reply logs [2] but sends 4 bytes.
            buffer2 = encSjis.GetBytes(sMsg)

            Loc_objNetworkStream1.Write(buffer2, 0, buffer2.Length)

            DoDispListen("Send:[" & sMsg.Length.ToString & "][" & sMsg & "]")
        Catch ex As Exception
            Call KSPWrite_Logging(G_MyLOGLevelAlways, 2, "TCPListen_Send1:例外エラー:" & Err.Description)
            DoDispListen("ERR[" & Err.Description & "]")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Turns hex-digit pairs into bytes. For example, "410D" writes 0x41 and 0x0D, two bytes. j
    ''' counts the bytes produced, and only those are written. Input longer than the 257-byte buffer
    ''' raises an index error, which is caught and listed.
    ''' </summary>
    Private Sub TCPListen_Send1_ByteByHex(ByVal sHexMsg As String)
        Dim bufferByte(256) As Byte
        Dim i As Integer
        Dim j As Integer
        Dim h As String

        Try
            j = 0

            For i = 1 To sHexMsg.Length Step 2
                h = "&H" & Mid(sHexMsg, i, 2)
                bufferByte(j) = Val(h)
                j = j + 1
            Next

            Loc_objNetworkStream1.Write(bufferByte, 0, j)
        Catch ex As Exception
            Call KSPWrite_Logging(G_MyLOGLevelAlways, 2, "frmMain:TCPListen_Send1_ByteByHex):例外エラー:" & Err.Description)
            DoDispListen("ERR[" & Err.Description & "]")
            Exit Sub
        End Try
    End Sub

    '-------------------------------------------------------------------------------------
    Private Sub TCPListen_Open1()
        '//サーバー起動
        Try
            ' IPAddress.Any listens on every local interface. The open flag is set only after
            ' Start succeeds, and only then is the poll timer started.
            Loc_objTcpListener1 = New System.Net.Sockets.TcpListener(System.Net.IPAddress.Any, Loc_ListenPortNo1)
            Loc_objTcpListener1.Start()
            Loc_objTcpListenClient1 = Nothing
            Loc_TcpListenerOpenFlag1 = 1

            '//intervalを設定する
            tmrListen.Interval = 100
            tmrListen.Start()
        Catch ex As Exception
            ' On failure, the flag stays 0, so tmrListen_Tick does nothing in TCP mode.
            Loc_TcpListenerOpenFlag1 = 0
            Call KSPWrite_Logging(G_MyLOGLevelAlways, 2, "frmMain:TCPListen_Open1:例外エラー:" & Err.Description)
            DoDispListen("ERR[" & Err.Description & "]")
            Exit Sub
        End Try
    End Sub
    '------------------------------------------------------------------------
    Private Sub TCPListen_Close1()
        '//クライアントが接続している場合、切断
        If Loc_TcpListenConnectFlag1 = 1 Then
            Try
                Loc_objTcpListenClient1.Close()
                Loc_objTcpListenClient1 = Nothing
                Loc_objNetworkStream1 = Nothing
            Catch ex As Exception

            End Try
            Loc_TcpListenConnectFlag1 = 0
        End If

        If Loc_TcpListenerOpenFlag1 <> 0 Then
            Try
                Loc_objTcpListener1.Stop()
                Loc_objTcpListener1 = Nothing
            Catch ex As Exception

            End Try
            tmrListen.Stop()
            Loc_TcpListenerOpenFlag1 = 0
        End If
    End Sub
    '-----------------------------------------------------------------------
    Private Sub TCPListenClient_Close1()
        ' Close errors are ignored, and the flag and stream are still reset. This lets the next
        ' pending connection be accepted and get a fresh stream.
        Try
            Loc_objTcpListenClient1.Close()
            Loc_objTcpListenClient1 = Nothing
            Loc_objNetworkStream1 = Nothing
        Catch ex As Exception

        End Try
        Loc_TcpListenConnectFlag1 = 0
    End Sub
#End Region

#Region "TCPClient関連"
    ''' <summary>
    ''' The target is read anew from the boxes on each open, and any open connection is closed
    ''' first. Connect blocks the UI thread until it succeeds or fails.
    ''' </summary>
    Private Sub DoTCPOpen1()
        Loc_TCPIPClientAdr = txtRemoteHost.Text
        Loc_TCPClientPort = Val(txtPortNo.Text)

        If Loc_TCPClientOpenFlag = 1 Then
            DoTCPClientClose()
        End If

        DoDispTextClient("<TCP Client Open>")

        Try
            Loc_objTcpClient = New Sockets.TcpClient ' クライアント・オブジェクト生成
            Loc_objTcpClient.Connect(Loc_TCPIPClientAdr, Loc_TCPClientPort) ' TCPオープン
            Loc_objNetStream = Nothing
            Loc_TCPClientOpenFlag = 1
            ' データの送受信
            tmrTCPClient.Interval = 100
            tmrTCPClient.Enabled = True ' イベント有効化
        Catch ex As Exception
            ' A failed connect closes the new client, leaves Loc_TCPClientOpenFlag at 0 and shows
            ' no message.
            Loc_objTcpClient?.Close()
            Exit Sub
        End Try
    End Sub
    '------------------------------------------------------------------------
    Private Sub DoTCPClientClose()
        ' The poll timer is turned off first so that no receive pass runs against a closing
        ' client. An already-closed state is just logged.
        tmrTCPClient.Enabled = False
        If Loc_TCPClientOpenFlag = 0 Then
            DoDispTextClient("<TCP Client Close>----HasBeenClosed")
            Exit Sub
        End If

        DoDispTextClient("<TCP Client Close>")

        Try
            Loc_objTcpClient.Close()
            Loc_objTcpClient = Nothing
            Loc_objNetStream = Nothing
        Catch ex As Exception
            '何もしない
        End Try
        Loc_TCPClientOpenFlag = 0
    End Sub
    '------------------------------------------------------------------------
    Private Sub DoTCPClient_DataReceive()

        Dim i As Integer, RcvData As String = ""

        If Loc_TCPClientOpenFlag = 0 Then
            Exit Sub
        End If

        RcvData = Nothing

        Try
            ' データの読み込みループ
            Do

                ' ストリームが読み込み可能な場合
                If Loc_objNetStream.DataAvailable = True Then
                    i = Loc_objNetStream.Read(Loc_bytReceiveBuffer, 0, _
                        Loc_bytReceiveBuffer.Length)
                    '//デバッグモードごとに表示
                    Dim sRcvData As String = DoRetHex_ByByte(Loc_bytReceiveBuffer, i)
                    DoDispClient_RcvData(sRcvData)
                Else  '// .DataAvailable = false
                    ' データなし
                    If Loc_objNetStream.ReadTimeout <> 0 Then
                        Exit Do
                    End If
                    If RcvData IsNot Nothing Then
                        Exit Do
                    End If
                End If
                My.Application.DoEvents()
            Loop

        Catch ex As Exception
            DoTCPClientClose()
            Exit Sub
        End Try
    End Sub
    '-----------------------------------------------------------------------------------
    Private Function DoSendTCP1_Bin(ByVal buff As String) As Integer
        Dim iSts As Integer

        iSts = DoSendTCPClient_Bin_Sub(buff)
        If iSts <> 0 Then
            iSts = DoSendTCPClient_Bin_Sub(buff)
        End If
        Return iSts
    End Function

    '-----------------------------------------------------------------------------------
    Private Function DoSendTCPClient_Bin_Sub(ByVal buff As String) As Integer
        Dim iSts As Integer = 0
        If Loc_TCPClientOpenFlag <> 0 Then
            If Loc_objTcpClient.Connected = False Then
                DoTCPClientClose()
            End If
        End If

        If Loc_TCPClientOpenFlag = 0 Then
            DoTCPOpen1()
            For i As Integer = 1 To 10000
                My.Application.DoEvents()
                If Loc_TCPClientOpenFlag = 1 Then Exit For
            Next
            My.Application.DoEvents()
        End If
        Try
            If Loc_objNetStream Is Nothing Then
                Loc_objNetStream = Loc_objTcpClient.GetStream()
            End If

            DoDispClient_SndData(buff)

            ' Two hex digits make one byte, and an odd trailing digit is dropped. For example,
            ' "41420D" gives iCnt 3 and the bytes 0x41, 0x42, 0x0D. The array has iCnt+1 elements,
            ' but only iCnt bytes are written.
            Dim iCnt As Integer = buff.Length \ 2
            Dim bytSndData(iCnt) As Byte
            For i As Integer = 1 To iCnt
                ' A pair that does not parse to 0–255 makes Convert.ToByte throw, which closes the
                ' connection and returns -1.
                bytSndData(i - 1) = Convert.ToByte(DoRetValHex(buff.Substring((i - 1) * 2, 2)))
            Next

            Loc_objNetStream.Write(bytSndData, 0, iCnt)
            Loc_objNetStream.Flush()
        Catch ex As Exception
            DoDispTextClient("<DoSendTCP1_Bin_Sub Err>")
            DoTCPClientClose()
            iSts = -1
        End Try
        Return iSts
    End Function

    ''' <summary>
    ''' Text counterpart of DoSendTCP1_Bin, with the same single retry.
    ''' </summary>
    Private Function DoSendTCPClient(ByVal buff As String) As Integer
        Dim iSts As Integer

        iSts = DoSendTCPClient_Sub(buff)
        If iSts <> 0 Then
            iSts = DoSendTCPClient_Sub(buff)
        End If
        Return iSts
    End Function
    '-----------------------------------------------------------------------------------
    Private Function DoSendTCPClient_Sub(ByVal buff As String) As Integer
        Dim SndData() As Byte, iSts As Integer = 0
        If Loc_TCPClientOpenFlag <> 0 Then
            If Loc_objTcpClient.Connected = False Then
                DoTCPClientClose()
            End If
        End If

        If Loc_TCPClientOpenFlag = 0 Then
            DoTCPOpen1()
            For i As Integer = 1 To 10000
                My.Application.DoEvents()
                If Loc_TCPClientOpenFlag = 1 Then Exit For
            Next
            My.Application.DoEvents()
        End If
        Try
            ' The stream is fetched anew on every call. The string is sent in the system default
            ' ANSI encoding.
            Loc_objNetStream = Loc_objTcpClient.GetStream()
            SndData = System.Text.Encoding.Default.GetBytes(buff)
            DoDispTextClient("Send:[" & buff & "]")
            Loc_objNetStream.Write(SndData, 0, SndData.Length)
        Catch ex As Exception
            DoDispTextClient("<DoSendTCP1_Sub Err>")
            DoTCPClientClose()
            iSts = -1
        End Try
        Return iSts
    End Function
#End Region

#Region "表示関連処理"
    ''' <summary>
    ''' When the list holds more than 5000 lines it is emptied entirely before the new one is added,
    ''' so after 5001 lines the next call leaves just one. Each line is timestamped, logged with a
    ''' "2:" prefix, and selected so the list scrolls to it.
    ''' </summary>
    Sub DoDispListen(ByVal sMsg As String)
        If lstListen.Items.Count > 5000 Then
            lstListen.Items.Clear()
        End If

        lstListen.Items.Add(DoRetNowTime4LogEtc() & ":" & sMsg)
        DoLog1_DayOfMonth("2:" & sMsg)
        lstListen.SetSelected(lstListen.Items.Count - 1, True)
    End Sub

    Sub DoDispListen_RcvData(ByVal sSndRcv As String)
        Dim sTitle As String = "RCV"
        DoDispListen_SndRcvData(sTitle, sSndRcv)
    End Sub

    ''' <summary>
    ''' In hex mode, the shown length is half the hex text; for example, "410D" shows [2]. Otherwise
    ''' the hex is converted to characters and their count is shown. A conversion error leaves
    ''' sDispWork empty, and an empty entry is still listed.
    ''' </summary>
    Sub DoDispListen_SndRcvData(ByVal sTitle As String, ByVal sSndRcv As String)
        Dim iLen As Integer = 0
        Dim sDispWork As String = ""
        Dim s4 As String

        Try
            If optDspHex.Checked = True Then
                iLen = sSndRcv.Length \ 2
                sDispWork = sTitle & "[" & iLen.ToString & "]" & "[" & sSndRcv & "]"
            Else
                s4 = DoRetChrFromHex(sSndRcv)
                iLen = s4.Length
                sDispWork = sTitle & "[" & iLen.ToString & "]" & "[" & s4 & "]"
            End If
        Catch ex As Exception
        End Try

        DoDispListen(sDispWork)
    End Sub
    '#####################################################
    Public Sub DoDispClient(ByVal str As String)
        ' The client list has the same clear-all rule at 1000 lines. The timestamped line is also
        ' written to the log.
        If lstClient.Items.Count > 1000 Then
            lstClient.Items.Clear()
        End If
        Dim sDispMsg As String = DoRetNowTime4LogEtc() & ":" & str
        lstClient.Items.Add(sDispMsg)
        lstClient.SetSelected(lstClient.Items.Count - 1, True)
        DoLog1_DayOfMonth(sDispMsg)
    End Sub
    '----------------------------------------------------
    Public Sub DoDispTextClient(ByVal sMsg As String)
        ' vbCrLf is appended before the text is listed and logged.
        DoDispClient(sMsg & vbCrLf)
    End Sub
    '----------------------------------------------------
    Sub DoDispClient_SndData(ByVal sSndRcv As String)
        Dim sTitle As String = "SND"
        DoDispClient_SndRcvData(sTitle, sSndRcv)
    End Sub
    Sub DoDispClient_RcvData(ByVal sSndRcv As String)
        Dim sTitle As String = "RCV"
        DoDispClient_SndRcvData(sTitle, sSndRcv)
    End Sub
    '----------------------------------------------------
    Sub DoDispClient_SndRcvData(ByVal sTitle As String, ByVal sSndRcv As String)
        Dim iLen As Integer = 0
        Dim sDispWork As String = ""
        Dim s4 As String

        Try
            If optDspHex.Checked = True Then
                iLen = sSndRcv.Length \ 2
                sDispWork = sTitle & "[" & iLen.ToString & "]" & "[" & sSndRcv & "]"
            Else
                s4 = DoRetChrFromHex(sSndRcv)
                iLen = s4.Length
                sDispWork = sTitle & "[" & iLen.ToString & "]" & "[" & s4 & "]"
            End If
        Catch ex As Exception
        End Try

        DoDispClient(sDispWork)
    End Sub
#End Region

End Class
