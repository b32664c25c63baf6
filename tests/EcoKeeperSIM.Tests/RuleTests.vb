''' <summary>The rules the answers and sends rest on, through the same signed-in frmMain and its listener.</summary>
Public Class RuleTests

    <Fact>
    Public Sub MewtocolRegistersHaveTheirWordsInOrderAndScaled()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 f.optKOTEI.Checked = True
                 ' In fixed mode the meter boxes go into the registers. 12.5 × 100 = 1250, hex
                 ' 04E2, is sent low byte first as E204 with high word 0000. 0.5 × 100 = 50 gives
                 ' 32000000 for meter 2, and 1.5 × 100 = 150 gives SHUNJI's 96.
                 f.txtPowerMeter11.Text = "1.5"
                 f.txtPowerMeter12.Text = "12.5"
                 f.txtPowerMeter13.Text = "20"
                 f.txtPowerMeter21.Text = "2.5"
                 f.txtPowerMeter22.Text = "0.5"
                 f.txtPowerMeter23.Text = "30"
                 ' 00100: SEKISAN x100 low word first, five empty words, then 110 210 310 (meter 1).
                 Assert.Equal(WithXor("%01$RDE2040000" & "00000000000000000000" & "6E00D2003601") & vbCr, Ask("%01#RDD0010000109**" & vbCr))
                 ' Any unit but 1 is meter 2: 120 220 320.
                 Assert.Equal(WithXor("%02$RD32000000" & "00000000000000000000" & "7800DC004001") & vbCr, Ask("%02#RDD0010000109**" & vbCr))
                 ' 00176: SHUNJI x100.
                 Assert.Equal(WithXor("%01$RD96000000") & vbCr, Ask("%01#RDD0017600177**" & vbCr))
                 ' 00150: LOADON x10, then LOADOF = (LOADON + 1) / 10 for meter 1, + 2 for meter 2, x10.
                 Assert.Equal(WithXor("%01$RDC800000015000000") & vbCr, Ask("%01#RDD0015000153**" & vbCr))
                 ' Meter 2's LOADON is 30 × 10 = 300, hex 012C, sent as 2C01. Its LOADOF is (30 +
                 ' 2) / 10 = 3.2, times 10 = 32, hex 20. For meter 1 above, 200 is C8, and (20 +
                 ' 1) / 10 × 10 = 21 is 15.
                 Assert.Equal(WithXor("%02$RD2C01000020000000") & vbCr, Ask("%02#RDD0015000153**" & vbCr))
             End Sub)
    End Sub

    <Fact>
    Public Sub NoAnswerForOtherRegistersOrShortFrames()
        OnUi(Sub()
                 SignedIn()
                 ' Register 00200 is not served. A frame one character short and a C-mode frame
                 ' short of its end get no answer either, within 500 ms each.
                 Assert.Equal("", Ask("%01#RDD0020000209**" & vbCr, 500))
                 Assert.Equal("", Ask("%01#RDD001000010" & vbCr, 500))
                 Assert.Equal("", Ask("@00FA00400000000" & vbCr, 500))
             End Sub)
    End Sub

    <Fact>
    Public Sub FrameSplitOverTwoReadsIsAnsweredWhole()
        OnUi(Sub()
                 SignedIn()
                 ' Half a frame gets no answer yet. The rest, sent after, completes it, and the
                 ' reply answers the whole frame.
                 Assert.Equal("", Ask("%01#RDD00176", 500))
                 Assert.StartsWith("%01$RD", Ask("00177**" & vbCr))
             End Sub)
    End Sub

    <Fact>
    Public Sub FixedValuesOutOfRangeBecome99_9()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 f.optKOTEI.Checked = True
                 f.txtEcoKeeper01.Text = "100"
                 f.txtEcoKeeper04.Text = "999.9"
                 f.txtEcoKeeper05.Text = "-0.1"
                 f.txtEcoKeeper08.Text = "1000"
                 Dim r As String = Ask("@00FA0040000000010100*" & vbCr)
                 ' Out-of-range values become 99.9, which is 0999: 100, -0.1 and 1000 all do.
                 ' 999.9 is within range for register 811 and gives 9999.
                 Assert.Equal({"0999", "9999", "0999", "0999"}, {Reg(r, 805), Reg(r, 811), Reg(r, 835), Reg(r, 841)})
                 ' The box is rewritten with the value that was used.
                 Assert.Equal("99.9", f.txtEcoKeeper01.Text)
                 f.txtPowerMeter21.Text = "100"
                 ' Meter 2's SHUNJI at 99.9 is 9990, hex 2706, sent low byte first as 0627.
                 Assert.Equal(WithXor("%02$RD06270000") & vbCr, Ask("%02#RDD0017600177**" & vbCr))
             End Sub)
    End Sub

    <Fact>
    Public Sub SendRetriesOnceOnANewConnectionAfterAReset()
        OnUi(Sub()
                 Dim f As frmMain = SignedIn()
                 Dim srv As TcpListener = ClientServer()
                 f.txtMessage.Text = "410D"
                 f.btnSend.PerformClick()
                 Dim first As TcpClient = Accept(srv)
                 Assert.Equal("A" & vbCr, ReadFrom(first, 3000))
                 ' Linger on with a time of 0 makes Close reset the connection rather than close
                 ' it.
                 first.LingerState = New LingerOption(True, 0)
                 first.Close()
                 ' This gives the reset time to reach the program before the next send.
                 Pump(300)
                 f.txtMessage.Text = "420D"
                 f.btnSend.PerformClick()
                 ' The send on the reset connection fails and is listed. The program then connects
                 ' anew and sends once more.
                 Assert.Contains(f.lstClient.Items.Cast(Of String)(), Function(s) s.EndsWith("<DoSendTCP1_Bin_Sub Err>" & vbCrLf))
                 Using second As TcpClient = Accept(srv)
                     ' The resent bytes arrive whole on the second connection.
                     Assert.Equal("B" & vbCr, ReadFrom(second, 3000))
                 End Using
             End Sub)
    End Sub

End Class
