' Builds MEWTOCOL-COM request strings and their block check codes. Each builder appends a
' two-character BCC from DoMEWTOCOL_CalcBCC, the XOR of all preceding characters, and then a CR.
' The other DLL_SYS selector and the RC command are the exceptions. G_MEWTOCOL_BCCANY starts as
' "**" and is returned in place of a computed BCC, so DoMEWTOCOL_Init must run before real check
' codes appear. For received frames, DoMEWTOCOL_Get1Word16 reads hex digits from
' G_Protocol_MEWTOCOLRcvData and DoCalcMEWTOCOLBCC folds bytes into the shared
' G_Protocol_MEWTOCOL_BCC.
Option Explicit On
Option Strict On
Module ModMEWTOCOL
    '  MEWTOCOL-COM(QI}-l[Vg)ïÊ¥Æ[`

    '---------------------------------------------------------------------
    '   LJ I}-l[Vg)ÌwbqÖÌè`
    '   äÈEAhXÍRTv3bܹÌÅ}¬}lb´yÆÆAïÊ»®ÔEc.ŠÜ
    '   iŒÌwppÌÛÇT³ƒƒ»ÌôfBÉÚîD)
    Public Const GC_MEWTOCOL_HEADER As String = "%"
    Public Const GC_MEWTOCOL_CMD As String = "#"
    Public Const GC_MEWTOCOL_DLL_SYSHEADER As String = "<"
    Public Const GC_MEWTOCOL_DLL_GOUKINo As String = "EE"
    '---------------------------------------------------------------
    '   LJ I}-l[Vg)Î®¼½Ρ½Ÿ»
    Public Const GC_MEWTOCOL_CMD_RD As String = "RD" 'p (I}-l[Vg -Pn)
    Public Const GC_MEWTOCOL_CMD_WD As String = "WD" 'óÝ (I}-l[Vg -Pn)
    Public Const GC_MEWTOCOL_CMD_MD As String = "MD" '(I}-l[Vg -Pn)
    Public Const GC_MEWTOCOL_CMD_MG As String = "MG" 'Ýè (I}-l[Vg -Pn)
    Public Const GC_MEWTOCOL_CMD_RT As String = "RT" '¡Ìd à (I}-l[Vg -Pn)
    Public Const GC_MEWTOCOL_CMD_RC As String = "RC" '( eCRT -XR)
    '-----------------------------------------------------------------
    Public Const GC_MEWTOCOL_OKRES As String = "$"
    Public Const GC_MEWTOCOL_NGRES As String = "!"
    Public Const GC_MEWTOCOL_TERM As String = vbCr
    Public Const GC_PanaMaxNumData As Integer = 20
    Public G_dblPanaVal(GC_PanaMaxNumData) As Double 'I}
    Public G_intPanaCnt As Integer = 0 'eCRTpR^

    Private G_MEWTOCOL_BCCANY As String = "**" 'KBCCàC

    Public Sub DoMEWTOCOL_Init()
        ' Once emptied, the placeholder makes DoMEWTOCOL_CalcBCC compute a real BCC and makes
        ' DoMEWTOCOL_MakeCMD_RC send no BCC at all. The counter G_intPanaCnt restarts at 0.
        G_MEWTOCOL_BCCANY = ""
        G_intPanaCnt = 0
    End Sub

    ''' <summary>
    ''' Station 1 gives "%01#RT" followed by BCC "01" and CR; the XOR is traced at
    ''' DoMEWTOCOL_CalcBCC.
    ''' </summary>
    Public Function DoMEWTOCOL_MakeCMD_RT(ByVal intPowerMeterNo As Integer) As String
        Dim scHck As String
        '--------------------------------------------
        Dim scTextWOBCC As String = GC_MEWTOCOL_HEADER _
                                  & intPowerMeterNo.ToString("00") _
                                  & GC_MEWTOCOL_CMD _
                                  & GC_MEWTOCOL_CMD_RT
        scHck = DoMEWTOCOL_CalcBCC(scTextWOBCC)
        scTextWOBCC = scTextWOBCC & scHck & GC_MEWTOCOL_TERM
        Return scTextWOBCC 'scR[h
    End Function

    Public Function DoMEWTOCOL_MakeCMDDLL_SYS(ByVal intSelect As Integer) As String
        Dim scHck As String = ""
        Dim scTextWOBCC As String
        ' Selectors 1 and 2 send "<EE#3A" with a fixed 16-digit field and a BCC. Any other value
        ' sends "<EE3C&" without a BCC, because scHck stays empty.
        Select Case intSelect
            Case 1
                scTextWOBCC = GC_MEWTOCOL_DLL_SYSHEADER _
                         & GC_MEWTOCOL_DLL_GOUKINo _
                         & GC_MEWTOCOL_CMD _
                         & "3A" _
                         & "0000000000000001"
                scHck = DoMEWTOCOL_CalcBCC(scTextWOBCC)
            Case 2
                scTextWOBCC = GC_MEWTOCOL_DLL_SYSHEADER _
                         & GC_MEWTOCOL_DLL_GOUKINo _
                         & GC_MEWTOCOL_CMD _
                         & "3A" _
                         & "0000000000020000"
                scHck = DoMEWTOCOL_CalcBCC(scTextWOBCC)
            Case Else
                scTextWOBCC = GC_MEWTOCOL_DLL_SYSHEADER _
                         & GC_MEWTOCOL_DLL_GOUKINo _
                         & "3C" _
                         & "&"
        End Select
        scTextWOBCC = scTextWOBCC & scHck & GC_MEWTOCOL_TERM
        Return scTextWOBCC 'scR[h
    End Function

    'LOGIG.
    Public Function DoMEWTOCOL_MakeCMDDLL_RD(ByVal intStartRegister As Integer, _
                                             ByVal intLenRegister As Integer) As String
        ' The last register is inclusive, so start 100 and length 2 give end 101 and the field
        ' "D0010000101". The station here is always "EE".
        Dim intE As Integer = intStartRegister + intLenRegister - 1
        Dim scHck As String
        '-------------------------------------------
        Dim scTextWOBCC As String = GC_MEWTOCOL_HEADER _
                                  & GC_MEWTOCOL_DLL_GOUKINo _
                                  & GC_MEWTOCOL_CMD _
                                  & GC_MEWTOCOL_CMD_RD _
                                  & "D" _
                                  & intStartRegister.ToString("00000") _
                                  & intE.ToString("00000")
        scHck = DoMEWTOCOL_CalcBCC(scTextWOBCC)
        scTextWOBCC = scTextWOBCC & scHck & GC_MEWTOCOL_TERM
        Return scTextWOBCC 'scR[h
    End Function

    Public Function DoMEWTOCOL_MakeCMD_RD(ByVal intPowerMeterNo As Integer, _
                                          ByVal intStartRegister As Integer, _
                                          ByVal intLenRegister As Integer) As String

        ' Same layout with the given station: (1, 100, 2) gives "%01#RDD0010000101", then the BCC
        ' and CR. ToString pads but never cuts, so register numbers above 99999 widen the fields.
        Dim intE As Integer = intStartRegister + intLenRegister - 1
        Dim scHck As String
        '--------------------------------------------
        Dim scTextWOBCC As String = GC_MEWTOCOL_HEADER _
                                  & intPowerMeterNo.ToString("00") _
                                  & GC_MEWTOCOL_CMD _
                                  & GC_MEWTOCOL_CMD_RD _
                                  & "D" _
                                  & intStartRegister.ToString("00000") _
                                  & intE.ToString("00000")
        scHck = DoMEWTOCOL_CalcBCC(scTextWOBCC)
        scTextWOBCC = scTextWOBCC & scHck & GC_MEWTOCOL_TERM
        Return scTextWOBCC 'scR[h
    End Function

    Public Function DoMEWTOCOL_MakeCMD_RC(ByVal intPowerMeterNo As Integer, _
                                          ByVal intStartRegister As Integer, _
                                          ByVal intLenRegister As Integer) As String

        Dim scHck As String
        '--------------------------------------------
        Dim scTextWOBCC As String = GC_MEWTOCOL_HEADER _
                                  & intPowerMeterNo.ToString("00") _
                                  & GC_MEWTOCOL_CMD _
                                  & "RCSR9020"
        ' Start and length are ignored and the command text is fixed. The BCC slot takes
        ' G_MEWTOCOL_BCCANY directly: "**" before DoMEWTOCOL_Init and nothing after.
        scHck = G_MEWTOCOL_BCCANY
        scTextWOBCC = scTextWOBCC & scHck & GC_MEWTOCOL_TERM
        Return scTextWOBCC 'scR[h
    End Function

    ''' <summary>
    ''' WD - Remote ÉÆÈ éf[^OàC
    ''' </summary>
    ''' <param name="intPowerMeterNo">l^[tFCXnou</param>
    ''' <param name="intStartRegister">uXgX^[</param>
    ''' <param name="intLenRegister">uXgX^[o¿</param>
    ''' <param name="sData">óÝÉÌf[^i16iiÛÈ·éoCg¿{Á2> <= intLenRegister</param>
    Public Function DoMEWTOCOL_MakeCMD_WD(ByVal intPowerMeterNo As Integer, _
                                       ByVal intStartRegister As Integer, _
                                       ByVal intLenRegister As Integer, _
                                       ByVal sData As String) As String
        ' Each register needs exactly four hex characters of data, so two registers need eight.
        ' Any other length returns an empty string.
        If sData.Length <> (intLenRegister * 4) Then Return ""
        Dim intE As Integer = intStartRegister + intLenRegister - 1
        Dim scHck As String
        '--------------------------------------------
        Dim scTextWOBCC As String = GC_MEWTOCOL_HEADER _
                                  & intPowerMeterNo.ToString("00") _
                                  & GC_MEWTOCOL_CMD _
                                  & GC_MEWTOCOL_CMD_WD _
                                  & "D" _
                                  & intStartRegister.ToString("00000") _
                                  & intE.ToString("00000") _
                                  & sData
        scHck = DoMEWTOCOL_CalcBCC(scTextWOBCC)
        scTextWOBCC = scTextWOBCC & scHck & GC_MEWTOCOL_TERM
        Return scTextWOBCC 'scR[h
    End Function


    ''' <summary>
    ''' Combines the ASCII hex digits at intPnt and intPnt + 1 into one value from 0 to 255. For
    ''' example, '3' and 'A' give 3 × 16 + 10 = 58.
    ''' </summary>
    Public Function DoMEWTOCOL_Get1Word16(ByVal intPnt As Integer) As Integer
        Dim byt1 As Byte = G_Protocol_MEWTOCOLRcvData(intPnt)
        Dim byt2 As Byte = G_Protocol_MEWTOCOLRcvData(intPnt + 1)
        Dim intV1 As Integer = DoHex2Int(byt1)
        intV1 = intV1 * &H10 + DoHex2Int(byt2)
        Return intV1
    End Function

    Private Function DoHex2Int(ByVal byt1Chr As Byte) As Integer
        Select Case byt1Chr
            ' Digits map through their low nibble, and 'A' (0x41) gives 1 + 9 = 10. Lowercase
            ' letters and any other byte give 0.
            Case &H30 To &H39 '0-9
                Return byt1Chr And &HF
            Case &H41 To &H46 ' A-F
                Return (byt1Chr And &HF) + 9
        End Select
        Return 0
    End Function


    ''' <summary>
    ''' Folds the first intNumData received bytes into G_Protocol_MEWTOCOL_BCC. The running value is
    ''' not cleared here, so it continues from whatever it held before.
    ''' </summary>
    Public Sub DoCalcMEWTOCOLBCCAll(ByVal intNumData As Integer)
        Dim i As Integer
        For i = 1 To intNumData
            DoCalcMEWTOCOLBCC(G_Protocol_MEWTOCOLRcvData(i - 1))
        Next
    End Sub

    Public Sub DoCalcMEWTOCOLBCC(ByVal byt1CHR As Byte)
        G_Protocol_MEWTOCOL_BCC = G_Protocol_MEWTOCOL_BCC Xor byt1CHR
        G_Protocol_MEWTOCOL_BCC = G_Protocol_MEWTOCOL_BCC And &HFF
    End Sub

    ''' <summary>
    ''' XORs the character codes of sCMD. For "%01#RT": 0x25 xor 0x30 = 0x15, xor 0x31 = 0x24, xor
    ''' 0x23 = 0x07, xor 0x52 = 0x55, xor 0x54 = 0x01, written as "01".
    ''' </summary>
    Public Function DoMEWTOCOL_CalcBCC(ByVal sCMD As String) As String
        If G_MEWTOCOL_BCCANY.Length > 0 Then Return G_MEWTOCOL_BCCANY
        Dim intR As Integer = 0
        Dim intA As Integer
        Dim i As Integer
        For i = 1 To sCMD.Length
            intA = Asc(sCMD.Substring(i - 1, 1))
            intR = intR Xor intA
        Next
        intR = intR And &HFF
        'hŠ
        Dim sTemp As String = Convert.ToString(intR, 16)
        ' The result is uppercased and padded to two digits, so 0x07 becomes "07" rather than "7".
        Return sTemp.ToUpper.PadLeft(2, "0"c)
    End Function

End Module
