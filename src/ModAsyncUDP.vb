Option Explicit On
Option Strict On

''' <summary>
''' è€ó” : UDPfÉ[É^sÅÈÇ«éÊè
''' ÅÜP165,169
''' </summary>
Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module ModAsyncUDP

    Public Const KSDC_UDP_SNDCNT As Integer = 5                 'UDP 
    Public GC_UDPSENDINI As String = "UDP.INI"                  'UDP
    Dim Loc_UDPSeqNo As Integer = 0
    Dim Loc_UDPSeqNoFormer As Integer = -1
    Dim Loc_UDPSeqNoFormer2 As Integer = -1
    Public KSD_UDPSendIP As String = "127.0.0.1"                ' M_TextBox_IP
    Private KSD_UDPBroadcastSendIP As String = "255.255.255.255"
    Public KSD_UDPSendPort As Integer = 50001                   ' M_TextBox_Port
    Private udpClient As UdpClient = Nothing                    'UdpClientVh
    Private udpClientRecv As UdpClient = Nothing
    Private Loc_UDPSent As String = ""                          'UDP

    ''' <summary>
    ''' UDP(ÒìMj
    ''' </summary>
    Public Sub KSPUDP_RecvAsync(ByVal intUDPRecvPort As Integer)
        ' Reception starts only once until KSPUDP_Close. Later calls are ignored, even when they
        ' pass a different port.
        If Not (udpClientRecv Is Nothing) Then Exit Sub
        ' UdpClientð LocalEndpoint {AnyIP:Port} ÆÁð±ÔB
        Dim localpoint As New System.Net.IPEndPoint(System.Net.IPAddress.Any, intUDPRecvPort)
        udpClientRecv = New UdpClient(localpoint)
        ' UdpClient Ì[hðJnB
        udpClientRecv.BeginReceive(New AsyncCallback(AddressOf KSPUDP_RecvCallback), udpClientRecv)
    End Sub

    ''' <summary>
    ''' UDPR[obN
    ''' </summary>
    Private Sub KSPUDP_RecvCallback(ByVal ar As IAsyncResult)
        Dim udpClientObj As UdpClient = DirectCast(ar.AsyncState, UdpClient)
        Dim remoteEndPoint As IPEndPoint = Nothing
        Dim receivedBytes As Byte()
        ' After KSPUDP_Close the pending receive ends with one of these exceptions. Returning
        ' without re-arming then stops the loop.
        Try
            ' [thæÉ Û.
            receivedBytes = udpClientObj.EndReceive(ar, remoteEndPoint)
        Catch ex As SocketException
            'ClientÌJû: ü·
            Return
        Catch ex As ObjectDisposedException
            ' ü·
            Return
        End Try
        ' Conversion or queueing errors are swallowed, so one bad datagram does not end reception.
        Try
            Dim strMsg As String = DoRetHex_ByByte(receivedBytes, receivedBytes.Length)
            DoSetQueueDAT1(strMsg)
        Catch ex As Exception
        End Try

        ' Re-arming here keeps the receive loop alive. Without it only the first datagram would
        ' ever be read. A client closed by KSPUDP_Close meanwhile ends the loop here.
        Try
            udpClientObj.BeginReceive(New AsyncCallback(AddressOf KSPUDP_RecvCallback), udpClientObj)
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ''' <summary>
    ''' UDPM_el(ÒìMj
    ''' </summary>
    Public Sub KSPUDP_SendAsync(ByVal sSendData As String)
        'UDPO[oð`Ü·
        Dim ipAddress As String = KSD_UDPSendIP
        ' IP and port are read once per call, so changing them affects only later sends.
        Dim Port As Integer = KSD_UDPSendPort 

        'MbZ[WğbhRXÉÏ·
        Dim sendBytes As Byte() = Encoding.UTF8.GetBytes(sSendData)

        ' UdpClient ð¶¬B
        If (udpClient Is Nothing) Then udpClient = New UdpClient()
        'MbZ[Wğ
        udpClient.BeginSend(sendBytes, sendBytes.Length, ipAddress, Port, New AsyncCallback(AddressOf KSPUDP_SendCallback), udpClient)
    End Sub

    ''' <summary>
    ''' UDPM_R[obN
    ''' </summary>
    Private Sub KSPUDP_SendCallback(ByVal ar As IAsyncResult)
        Dim udpClientObj As UdpClient = DirectCast(ar.AsyncState, UdpClient)
        Try
            'M
            udpClientObj.EndSend(ar)
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ''' <summary>
    ''' UDPzMM_
    ''' </summary>
    Public Sub KSPUDP_SendBroadcast(ByVal sSendData As String)
        Loc_UDPSent = sSendData

        ' One UdpClient, created on first use, is shared by the synchronous and asynchronous
        ' senders.
        If (udpClient Is Nothing) Then udpClient = New UdpClient()

        'MbZ[WğbhRXÉÏ·
        Dim sendBytes As Byte() = Encoding.UTF8.GetBytes(sSendData)
        'MbZ[WğM·
        udpClient.Send(sendBytes, sendBytes.Length, KSD_UDPBroadcastSendIP, KSD_UDPSendPort)
    End Sub

    Public Sub KSPUDP_Send(ByVal sSendData As String, ByVal sSendIP As String)
        Loc_UDPSent = sSendData
        If (udpClient Is Nothing) Then udpClient = New UdpClient()

        'MbZ[WðoCgR[hÉÏ·
        Dim bytSendData As Byte() = Encoding.UTF8.GetBytes(sSendData)
        udpClient.Send(bytSendData, bytSendData.Length, sSendIP, KSD_UDPSendPort)

    End Sub

    ''' <summary>
    ''' Each two-character slice of aSendHex becomes one byte through DoRetValHex, and an odd
    ''' trailing character is never read. "0A1F" gives the two bytes 0x0A and 0x1F.
    ''' </summary>
    Public Sub KSPUDP_Send_BINHEX(ByVal aSendHex As String,
                                  ByVal sSendIP As String,
                                  ByVal intSendPort As Integer)
        If (udpClient Is Nothing) Then udpClient = New UdpClient()
        Dim intLoop As Integer
        Dim intLen As Integer = aSendHex.Length \ 2
        Dim storeFileData1(intLen) As Byte
        For intLoop = 1 To intLen 'sBK^toet@CÖObulhe[uÉûûA(C³A1_ÌXV)
            storeFileData1(intLoop - 1) = System.Convert.ToByte(DoRetValHex(aSendHex.Substring((intLoop - 1) * 2, 2)))
        Next

        'MbZ[WðoCgR[hÉÏ·
        udpClient.Send(storeFileData1, intLen, sSendIP, intSendPort)

    End Sub

    ''' <summary>
    ''' Close errors are ignored, so the second client is still closed when the first one fails.
    ''' </summary>
    Public Sub KSPUDP_Close()
        Try
            If Not (udpClient Is Nothing) Then udpClient.Close()
            udpClient = Nothing
            If Not (udpClientRecv Is Nothing) Then udpClientRecv.Close()
            udpClientRecv = Nothing
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Numbers run from 1 to 9999 and then wrap back to 1, so 0 is never returned. After 9999 the
    ''' next value is 1.
    ''' </summary>
    Public Function KSPMakeUDPSeqNo() As Integer
        Loc_UDPSeqNo += 1
        If Loc_UDPSeqNo > 9999 Then Loc_UDPSeqNo = 1
        Return Loc_UDPSeqNo
    End Function

End Module
