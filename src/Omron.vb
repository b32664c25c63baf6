Option Explicit On
Option Strict On

''' <summary>
''' Omron C-mode (Host Link) frames: "@", unit number, text, FCS, "*" and CR.
''' </summary>
Module Omron

    ''' <summary>
    ''' The frame being received, from its "@" or "%" on, without the CR.
    ''' </summary>
    Public G_Rcv As String = ""
    Public Const G_CMODE_Terminator As String = "*" & vbCr

    ''' <summary>
    ''' The value as decimal digits, zero-padded to intLen: (1, 2) gives "01".
    ''' </summary>
    Public Function DoReturnStringByLength(ByVal intVal As Integer, ByVal intLen As Integer) As String
        Return intVal.ToString.PadLeft(intLen, "0"c)
    End Function

    ''' <summary>
    ''' Kind 1, the C-mode FCS: the XOR of every character of the text as two upper-case hex
    ''' digits, the same sum as the MEWTOCOL BCC.
    ''' </summary>
    Public Function Do_Checksum(ByVal intKind As Integer, ByVal sText As String) As String
        Return DoMEWTOCOL_CalcBCC(sText)
    End Function

    Public Sub DoInitOmron()
        G_Rcv = ""
        G_Protocol_Phase = 0
    End Sub

End Module
