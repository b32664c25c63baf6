Option Explicit On
Option Strict On

Imports System
Imports System.Net.Sockets

Module ModEcoKeeperSIM

    Public Const GC_STX As String = ChrW(2)
    Public Const GC_ETX As String = ChrW(3)
    Private Const C_TAB As String = vbTab
    Public Const GC_ECOKEEPER_POWERMETER_HEADER_Length As Integer = 12
    Public Const GC_ErrString As String = "$$$$$$$$$$$$"
    Public Const GC_ECOKEEPER_HEADER As String = "#ECOKEEPER##"
    Public Const GC_POWERMETER_HEADER As String = "#POWERMETER#"
    Public Const GC_ECOPWMETER_HEADER As String = "#ECOPWMETER#"
    Public Const GC_TRENDDATA_EVENTWORD As String = "#TRENDDATA#"
    Public Const GC_ECOKEEPERFILE_EXT As String = ".TXT"
    Public Const GC_POWERMETRFILE_EXT As String = ".TXT"
    Public Const GC_TRENDDATA_EXT As String = ".CSV"
    Private Const C_EcoPowerMeterDataNumFlag As Integer = &H1

    Public G_Debug0 As Integer = 0

    Public G_Debug1 As Integer = 0
    'Ăƒƒ Gk\´ƒèD
    Public G_DebugLog1 As Integer = 0
    'Ăƒƒ Gk`/æŸƒèD
    Public G_DebugLog2 As Integer = 0

    Public G_COM_Connect_EcoKeeper As Integer = 1
    Public G_COM_Connect_Powermeter1 As Integer = 1
    Public G_COM_Connect_PowerMeter2 As Integer = 1

    Public G_VALBY1 As Double = 1.0F

    ''' <summary>
    ''' «œfŠf[^ˆ
    ''' </summary>
    Public G_SIM_DataType As Integer = 0
    Public G_SIM_EquiptNo As Integer = 0
    ''' <summary>
    ''' Parser phases: 0 is idle, and bytes are dropped until a '%' or '@' arrives. WAITCR collects
    ''' characters. END is reached on CR and lasts for exactly one more byte.
    ''' </summary>
    Private Const C_Protocol_Phase_WAITCR As Integer = 10
    Private Const C_Protocol_Phase_END As Integer = 11
    Private Const C_Protocol_TERM As String = vbCr
    ''' <summary>
    ''' The '@' reply covers registers C_REGSTART to C_REGSTART + C_REGNUMBR - 1, that is 800 to
    ''' 841, at four characters each, giving 168 data characters.
    ''' </summary>
    Private Const C_REGSTART As Integer = 800
    Private Const C_REGNUMBR As Integer = 42

    Public G_dblSEKISAN1 As Double = 0.0F
    Public G_dblSHUNJI1 As Double = 0.0F
    Public G_dblLOADON1 As Double = 0.0F
    Public G_dblLOADOF1 As Double = 0.0F

    Public G_dblSEKISAN2 As Double = 0.0F
    Public G_dblSHUNJI2 As Double = 0.0F
    Public G_dblLOADON2 As Double = 0.0F
    Public G_dblLOADOF2 As Double = 0.0F

    ''' <summary>
    '''  100-350
    '''  201-35
    ''' </summary>
    Public G_dbl1_1_OUT As Double = 0.0F
    'o¯uix~Ü¹ÌêPj
    Public G_dbl1_2_INN As Double = 0.0F
    'å
    Public G_dbl1_3_EXT As Double = 0.0F
    ' ìŽÌ·
    Public G_dbl1_4_HZT As Double = 0.0F
    'Â ¢ÍÛÏµ~Ü¹ÌêQj
    Public G_dbl2_1_OUT As Double = 0.0F
    'Â ÌoÌû·
    Public G_dbl2_2_INN As Double = 0.0F
    'Â ¢åÝ·
    Public G_dbl2_3_EXT As Double = 0.0F
    Public G_dbl2_4_HZT As Double = 0.0F


    ''' <summary>
    ''' Scale applied to every EcoKeeper reading before it is written as decimal digits, so 24.1
    ''' becomes 241.
    ''' </summary>
    Private Loc_dblNrmlz As Double = 10.0F

    Public G_Debug As Integer = 0
    Public G_IDPASS_Result As Integer = -1
    Public G_ID As String = ""
    Public G_Pass As String = ""

    Public Sub DoMakeIDPass()
        G_ID = "SIMUSER"
        G_Pass = "YOUR_PASSWORD"
    End Sub


    Public Sub DoInitSimulation()
        G_Debug0 = 0
    End Sub

    ''' <summary>
    ''' Takes a whole request as hex text, where for example the pair "25" is '%'. The reply is
    ''' built from whatever G_Rcv holds after the last byte, even if no CR has arrived yet. Because
    ''' the phase is shared, a frame begun in an earlier call continues here.
    ''' </summary>
    Public Function DoAnalyzeEcoKeeperPowerMeterCMD(ByVal sHex As String) As String
        ' \intZÌv ƒƒ sHexD
        Dim sRes As String = ""
        Dim intLoop As Integer
        Dim intLen As Integer
        ' Characters are read in pairs, so an odd last character is ignored.
        intLen = sHex.Length \ 2
        Dim aByteData1 As Byte
        For intLoop = 1 To intLen
            aByteData1 = CType(Val("&H" & sHex.Substring((intLoop - 1) * 2, 2)), Byte)
            DoProtocol_Rcv1ProcSIM(aByteData1)
        Next
        sRes = DoMakeSIMData_ByRequestCMD(Omron.G_Rcv)
        Return sRes

    End Function

    ''' <summary>
    ''' Feeds one byte into the frame parser and returns the resulting phase.
    ''' </summary>
    Private Function DoProtocol_Rcv1ProcSIM(ByVal b1Chr As Byte) As Integer
        'Protocol ßİŞëèÌ1¶èM ßèÌ1¶èM

        Select Case b1Chr
            ' A '%' or '@' starts a fresh frame in any phase, even in the middle of another frame,
            ' and discards whatever had been collected.
            Case &H25, &H40 ' Ás ŞÌÔ
                Select Case b1Chr
                    Case &H25
                        Omron.G_Rcv = "%"
                        G_Protocol_Phase = C_Protocol_Phase_WAITCR
                    Case &H40
                        Omron.G_Rcv = "@"
                        G_Protocol_Phase = C_Protocol_Phase_WAITCR
                    Case Else
                        G_Protocol_Phase = 0
                End Select
                Return G_Protocol_Phase
        End Select

        Select Case G_Protocol_Phase
            ' While waiting, each byte other than CR is appended. CR itself is not stored, so
            ' G_Rcv ends just before it.
            Case C_Protocol_Phase_WAITCR
                'CR ÒĂÄÎĞŞ
                If b1Chr = &HD Then
                    'CRûM GÜÅP³Š
                    G_Protocol_Phase = C_Protocol_Phase_END
                Else
                    'Å}Âû
                    Omron.G_Rcv = Omron.G_Rcv & Chr(b1Chr)
                End If
            ' The byte after CR is dropped and returns the parser to idle. Later bytes are ignored
            ' until the next start character.
            Case C_Protocol_Phase_END
                ' M^ùŠ · 
                G_Protocol_Phase = 0
        End Select

        Return G_Protocol_Phase

    End Function

    ''' <summary>
    ''' Picks the reply from the first character of the collected frame. DoMEWTOCOL_MakeCMD_RD(1,
    ''' 100, 2) yields "%01#RDD0010000101" plus two BCC characters. In that frame the station is
    ''' "01" and the register field "00100" selects data type 1.
    ''' </summary>
    Private Function DoMakeSIMData_ByRequestCMD(ByVal sCMD As String) As String
        '***************************************
        ' \intZÌv ƒƒ sHexD
        Dim intDataTypeNo As Integer
        Dim intL As Integer = sCMD.Length
        ' Seventeen characters is the length of such an RD frame without its BCC, so any shorter
        ' frame gets an empty reply.
        If intL < 17 Then
            Return ""
        End If
        intDataTypeNo = 0
        Dim sr As String = ""

        Dim sHeader As String

        'intL: ÅÜPÌML.

        G_SIM_EquiptNo = CType(Val(sCMD.Substring(1, 2)), Integer) 'ippMK.
        'TYPED
        sHeader = sCMD.Substring(0, 1)
        ' Characters 1-2 hold the station number under both headers. Any other first character
        ' leaves sr empty.
        Select Case sHeader
            Case "@"
                G_SIM_DataType = 0
                sr = DoRetEcoKeeperRESP(G_SIM_EquiptNo)
            Case "%"
                G_SIM_DataType = 1
                ' Positions 7-11 hold the start register of the read. Only registers 100, 176 and
                ' 150 are answered; any other value leaves intDataTypeNo at 0 and the reply empty.
                Select Case sCMD.Substring(7, 5)
                    Case "00100"
                        intDataTypeNo = 1 ' Ï, ¡ÌÏ\(4byte)
                    Case "00176"
                        intDataTypeNo = 2 ' ¡Ìà(2byte)
                    Case "00150"
                        intDataTypeNo = 3 ' ¡Ì¹d (4byte)
                End Select

                If intDataTypeNo > 0 Then
                    sr = DoRetEcoPowerMeterRESP(G_SIM_EquiptNo, intDataTypeNo)
                End If

        End Select

        Return sr

    End Function

    ''' <summary>
    ''' All readings come from the first two characters of KSPTime(). With "14": G_dbl1_1_OUT = 10 +
    ''' 14 + 0.1 = 24.1, G_dbl2_1_OUT = 30 + 14 + 0.1 = 44.1, G_dblSEKISAN1 = 140.1, G_dblSHUNJI1 =
    ''' 14.1, G_dblLOADON1 = 1402.1 and G_dblLOADOF1 = 1401.1. Set 2 ends in .2 instead.
    ''' </summary>
    Public Sub DoGenerateSIMData()
        Dim dblHour As Double
        Dim nExt1 As Integer
        Dim nExt2 As Integer
        Dim nExt3 As Integer

        Dim sHHNNSS As String = KSPTime()
        ' Only the hour digits feed the readings, so the simulated values change once an hour.
        dblHour = Val(sHHNNSS.Substring(0, 2))

        nExt1 = 10
        G_dbl1_1_OUT = nExt1 + Val(sHHNNSS.Substring(0, 2)) + 0.1
        G_dbl1_2_INN = nExt1 + Val(sHHNNSS.Substring(0, 2)) + 0.2
        G_dbl1_3_EXT = nExt1 + Val(sHHNNSS.Substring(0, 2)) + 0.3
        G_dbl1_4_HZT = nExt1 + Val(sHHNNSS.Substring(0, 2)) + 0.4

        nExt2 = 30
        G_dbl2_1_OUT = nExt2 + Val(sHHNNSS.Substring(0, 2)) + 0.1
        G_dbl2_2_INN = nExt2 + Val(sHHNNSS.Substring(0, 2)) + 0.2
        G_dbl2_3_EXT = nExt2 + Val(sHHNNSS.Substring(0, 2)) + 0.3
        G_dbl2_4_HZT = nExt2 + Val(sHHNNSS.Substring(0, 2)) + 0.4

        nExt3 = 1
        G_dblSEKISAN1 = dblHour * 10 + nExt3 / 10
        G_dblSHUNJI1 = dblHour + nExt3 / 10
        G_dblLOADON1 = dblHour * 100 + 2 + nExt3 / 10
        G_dblLOADOF1 = dblHour * 100 + 1 + nExt3 / 10

        nExt3 = 2
        G_dblSEKISAN2 = dblHour * 10 + nExt3 / 10
        G_dblSHUNJI2 = dblHour + nExt3 / 10
        G_dblLOADON2 = dblHour * 100 + 2 + nExt3 / 10
        G_dblLOADOF2 = dblHour * 100 + 1 + nExt3 / 10

    End Sub

    ''' <summary>
    ''' Builds '@', a two-digit unit number, a fixed 20-character block and the 168 data characters.
    ''' A checksum over all of that from '@' onward follows, then Omron.G_CMODE_Terminator.
    ''' </summary>
    Private Function DoRetEcoKeeperRESP(ByVal intEquiptNo As Integer) As String
        'e-beko\ÒÌžŠŠ
        Dim sDat As String = DoMakeEcoKeeperRESPDATA()
        Dim scHck As String
        Dim scText As String = ""
        scText = "@" & Omron.DoReturnStringByLength(intEquiptNo, 2) & "FA004000000001010000" & sDat
        '0101Ì½¿¿·
        scHck = Omron.Do_Checksum(1, scText)
        scText = scText & scHck & Omron.G_CMODE_Terminator
        Return scText
    End Function

    ''' <summary>
    ''' Produces the register dump for the '@' reply. The eight readings go to
    ''' frmMain.DoRetEcoKeeperVal before scaling. Each is then multiplied by Loc_dblNrmlz and placed
    ''' in its register.
    ''' </summary>
    Private Function DoMakeEcoKeeperRESPDATA() As String
        Dim i As Integer
        Dim sr As String = ""

        Dim dblVal3 As Double
        Dim dblVal4 As Double
        Dim dblVal5 As Double
        Dim dblVal6 As Double
        Dim dblVal7 As Double
        Dim dblVal8 As Double
        Dim dblVal9 As Double
        Dim dblVal10 As Double
        dblVal3 = G_dbl1_1_OUT
        dblVal4 = G_dbl1_2_INN
        dblVal5 = G_dbl1_3_EXT
        dblVal6 = G_dbl1_4_HZT
        dblVal7 = G_dbl2_1_OUT
        dblVal8 = G_dbl2_2_INN
        dblVal9 = G_dbl2_3_EXT
        dblVal10 = G_dbl2_4_HZT
        frmMain.DoRetEcoKeeperVal(dblVal3, dblVal4, dblVal5, dblVal6, dblVal7, dblVal8, dblVal9, dblVal10)
        '100-350
        dblVal3 = dblVal3 * Loc_dblNrmlz
        dblVal4 = dblVal4 * Loc_dblNrmlz
        dblVal5 = dblVal5 * Loc_dblNrmlz
        dblVal6 = dblVal6 * Loc_dblNrmlz
        '201-35
        dblVal7 = dblVal7 * Loc_dblNrmlz
        dblVal8 = dblVal8 * Loc_dblNrmlz
        dblVal9 = dblVal9 * Loc_dblNrmlz
        dblVal10 = dblVal10 * Loc_dblNrmlz

        ' Registers 805, 806, 807 and 811 carry set-1 OUT, INN, EXT and HZT, while 835, 836, 837
        ' and 841 carry set 2 in the same order. Registers 812-829 fall to Case Else as "0000".
        ' Every register adds exactly four characters.
        For i = 1 To C_REGNUMBR

            Select Case C_REGSTART + i - 1
                Case 800
                    sr &= "0000"
                    '{Ru
                Case 801
                    sr &= "0001"
                    '{Ru
                Case 802
                    sr &= "0002"
                    '{Ru
                Case 803
                    sr &= "0003"
                    '{Ru
                Case 804
                    sr &= "0004"
                    ': #010x0005
                Case 805
                    sr &= DoRetOmronData4(dblVal3)
                    '}XeîÌoÌ#0006
                Case 806
                    sr &= DoRetOmronData4(dblVal4)

                    ' ÚxoÌ#0007
                Case 807
                    sr &= DoRetOmronData4(dblVal5)

                    '.0x0008
                Case 808
                    sr &= "0000"

                    '.0x0009
                Case 809
                    sr &= "0009"
                    '\·\Ìú2·±³·B
                Case 810
                    sr &= "0002"
                    'Ç©ÊXÌlpoyÙÌrŒã@
                Case 811
                    sr &= DoRetOmronData4(dblVal6)
                    '.0x001a
                Case 830
                    sr &= "0000"
                    '{Ru
                Case 831
                    sr &= "0001"
                    '{Ru
                Case 832
                    sr &= "0002"
                    '{Ru
                Case 833
                    sr &= "0003"
                    '{Ru
                Case 834
                    sr &= "0004"
                Case 835
                    sr &= DoRetOmronData4(dblVal7)
                Case 836
                    sr &= DoRetOmronData4(dblVal8)
                Case 837
                    sr &= DoRetOmronData4(dblVal9)
                Case 838
                    sr &= "0000"
                Case 839
                    sr &= "0009"

                Case 840
                    sr &= "0001"

                Case 841
                    sr &= DoRetOmronData4(dblVal10)

                Case Else
                    sr &= "0000"
            End Select
        Next
        Return sr
    End Function

    ''' <summary>
    ''' The reply is "%", a two-digit station, "$", "RD", the data, the BCC and CR, so station 1
    ''' starts "%01$RD". The BCC comes from DoMEWTOCOL_CalcBCC, so it reads "**" until
    ''' DoMEWTOCOL_Init has run.
    ''' </summary>
    Private Function DoRetEcoPowerMeterRESP(ByVal intEquiptNo As Integer, _
          ByVal intDataTypeNo As Integer) As String
        Dim scHck As String
        Dim scTextWOBCC As String
        Dim sMDATA As String = DoMakeEcoPowerMeterRESPDATA(intEquiptNo, intDataTypeNo)
        scTextWOBCC = GC_MEWTOCOL_HEADER & intEquiptNo.ToString("00") _
                    & GC_MEWTOCOL_OKRES & GC_MEWTOCOL_CMD_RD _
                    & sMDATA
        scHck = DoMEWTOCOL_CalcBCC(scTextWOBCC)
        scTextWOBCC = scTextWOBCC & scHck & C_Protocol_TERM
        Return scTextWOBCC 'scR[h
    End Function

    ''' <summary>
    ''' piPUSHj
    ''' </summary>
    Private Function DoMakeEcoPowerMeterRESPDATA(ByVal intEquiptNo As Integer, _
                                                 ByVal intDataTypeNo As Integer) As String
        Dim sr As String = ""
        Dim dblVal1 As Double
        Dim dblVal2 As Double
        Dim dblVal3 As Double
        Dim dblVal4 As Double
        Dim PLCReg1Add As Double
        Dim PLCReg2Add As Double
        Dim PLCReg3Add As Double
        Dim sBuf As String
        '«œfŠİf[^VNŠ
        If intDataTypeNo = 1 Then
            ' Only a type-1 request refreshes the readings. Types 2 and 3 report the values left
            ' by the last type-1 request, or zero before the first one.
            DoGenerateSIMData()
        End If
        '«œfŠtˆ
        If intEquiptNo = 1 Then
            ' Station 1 uses set 1; every other station number, not only 2, uses set 2.
            dblVal1 = G_dblSEKISAN1
            dblVal2 = G_dblSHUNJI1
            dblVal3 = G_dblLOADON1
            dblVal4 = G_dblLOADOF1
            PLCReg1Add = 11
            PLCReg2Add = 21
            PLCReg3Add = 31
            frmMain.DoRetEcoPowerMeter1Val(dblVal1, dblVal2, dblVal3, dblVal4)
        Else
            dblVal1 = G_dblSEKISAN2
            dblVal2 = G_dblSHUNJI2
            dblVal3 = G_dblLOADON2
            dblVal4 = G_dblLOADOF2
            PLCReg1Add = 12
            PLCReg2Add = 22
            PLCReg3Add = 32
            frmMain.DoRetEcoPowerMeter2Val(dblVal1, dblVal2, dblVal3, dblVal4)

        End If
        ' SEKISAN and SHUNJI keep two decimals, so 140.1 becomes 14010. LOADON and LOADOF keep
        ' one, so 1402.1 becomes 14021. The register fields 11..32 become 110..320.
        dblVal1 = dblVal1 * 100
        dblVal2 = dblVal2 * 100
        dblVal3 = dblVal3 * 10
        dblVal4 = dblVal4 * 10
        PLCReg1Add = PLCReg1Add * 10
        PLCReg2Add = PLCReg2Add * 10
        PLCReg3Add = PLCReg3Add * 10


        '''OOOO, š|Sodživp

        '-----


        sBuf = "0000" 'eCRTvÌÛWX^[ÆÈ éóÌf[^ê
        ' Data length by type: type 1 gives 8 + 5×4 + 3×4 = 40 characters, type 2 gives 8 and type
        ' 3 gives 16. Any other type gives an empty string.
        Select Case intDataTypeNo
            Case 1
                sr = DoRetEPMVal_2WORD(dblVal1) 'eCRT -`±ÉÈ nl (4byte)
                sr = sr & sBuf & sBuf & sBuf & sBuf & sBuf 'hnÈÇ5~Z
                sr = sr & DoRetEPMVal_1WORD(PLCReg1Add) 'ouhnl
                sr = sr & DoRetEPMVal_1WORD(PLCReg2Add) 'ouhnl
                sr = sr & DoRetEPMVal_1WORD(PLCReg3Add) 'ouhnl
            Case 2
                sr = DoRetEPMVal_2WORD(dblVal2) 'eCRT -`±ÉÈ nl
            Case 3
                sr = DoRetEPMVal_2WORD(dblVal3) 'eCRT -`±ÉÈ nl
                sr = sr & DoRetEPMVal_2WORD(dblVal4) 'eCRT -`±ÉÈ nl
        End Select

        Return sr

    End Function


    ''' <summary>
    '''  2wordóÉmÒêf[^ðŒÃ
    '''  neOSn
    '''  wOSnðwordóÉœD
    ''' </summary>
    Private Function DoRetEPMVal_2WORD(ByVal dblVal As Double) As String
        ' Splits the rounded value into a low and a high 16-bit word and writes the low word
        ' first. CType rounds to the nearest integer, so 14010 (0x36BA) gives "BA36" then "0000",
        ' which is "BA360000".
        Dim sRes As String = ""
        Dim intVal1 As Integer = 0
        Dim intD As Integer = CType(dblVal, Integer)
        intVal1 = intD Mod &H10000
        sRes = sRes & DoRetEPMVal_1WORD_SUB(intVal1)
        intVal1 = intD \ &H10000
        sRes = sRes & DoRetEPMVal_1WORD_SUB(intVal1) 'eCRT -`±ÉÈ nl (4byte)
        Return sRes
    End Function

    Private Function DoRetEPMVal_1WORD(ByVal dblVal As Double) As String
        'neOfimÌžňó
        Dim intVal1 As Integer = CInt(dblVal)
        Return DoRetEPMVal_1WORD_SUB(intVal1)
    End Function

    ''' <summary>
    ''' Writes one word as four uppercase hex characters with its two bytes swapped. For 110, "6e"
    ''' is padded to "00006E"; the last byte "6E" comes first and "00" follows, giving "6E00". Only
    ''' the lowest four hex digits survive.
    ''' </summary>
    Private Function DoRetEPMVal_1WORD_SUB(ByVal intVal As Integer) As String
        Dim sRes As String = ""
        sRes = "0000" & Convert.ToString(intVal, 16)
        Dim i As Integer = sRes.Length
        sRes = sRes.ToUpper 'eCRT -a--}--`±ÉÈ nl
        Return sRes.Substring(i - 2, 2) & sRes.Substring(i - 4, 2)
    End Function

    ' M@\ƒƒ\Zl`Fb`ŒŽgÅ^(/0d/t§ÛÊPj
    Public Function DoRetComData2Disp(ByVal sMsg1 As String) As String
        '«œfŠóÉŒÃ
        Dim sTemp As String = ""
        Dim aByte As Byte
        Dim i As Integer
        ' Only text starting with '$' is rewritten. Each character below 32 is shown as its hex
        ' code in angle brackets, so CR appears as "<D>". Any other text is returned unchanged.
        If Mid(sMsg1, 1, 1) = "$" Then
            For i = 1 To sMsg1.Length
                aByte = Convert.ToByte(Asc(Mid(sMsg1, i, 1)))
                If aByte < 32 Then
                    sTemp = sTemp & "<" & Hex(aByte) & ">"
                Else
                    sTemp = sTemp & Mid(sMsg1, i, 1)
                End If
            Next

            Return sTemp
        Else
            Return sMsg1
        End If
    End Function

    ' Geo\³ì·esÖÌÏ·
    Public Function DoRetOmronData8(ByVal dblDec As Double) As String
        ' Pads the hex text of the value and keeps its last eight characters, so 255 gives
        ' "000000FF".
        Dim sHex As String = "00000000" & Hex(dblDec)
        Return Mid(sHex, sHex.Length - 8 + 1, 8)
    End Function

    ' h¯ÚxoÌÏ·
    Public Function DoRetOmronData4(ByVal dblDec As Double) As String
        ' Uses decimal text, not hex, and keeps its last four characters, so 241 gives "0241" and
        ' 12345 gives "2345".
        Dim sDec As String = "0000" & dblDec.ToString
        Return Mid(sDec, sDec.Length - 4 + 1, 4)
    End Function

    Public Sub EcoKeeperPrj_PutData(ByVal strData As String)
    End Sub

End Module
