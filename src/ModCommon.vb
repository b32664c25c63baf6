Option Explicit On
Option Strict On

Imports System.IO
Imports System.Text

''' <summary>
''' The program's common state and routines: receive state, hex conversion, the queue of received
''' UDP data, and the log of list lines.
''' </summary>
Module ModCommon

    ''' <summary>
    ''' 0: TCP, 1: UDP
    ''' </summary>
    Public G_TCP_UDP As Integer = 0
    Public G_Protocol_Phase As Integer = 0
    Public G_Protocol_MEWTOCOLRcvData() As Byte
    Public G_Protocol_MEWTOCOL_BCC As Integer = 0

    Private ReadOnly Loc_encSjis As Encoding = Encoding.GetEncoding("shift-jis")
    ''' <summary>
    ''' Filled on the UDP receive callback thread, emptied on the UI thread: always locked.
    ''' </summary>
    Private ReadOnly Loc_QueueDAT1 As New Queue(Of String)

    ''' <summary>
    ''' The first intLen bytes as upper-case hex, two digits a byte: "AB" & CR gives "41420D".
    ''' </summary>
    Public Function DoRetHex_ByByte(ByVal bytData() As Byte, ByVal intLen As Integer) As String
        Return BitConverter.ToString(bytData, 0, intLen).Replace("-", "")
    End Function

    Public Function DoRetHex_ByStr(ByVal sData As String) As String
        Dim bytData() As Byte = Loc_encSjis.GetBytes(sData)
        Return DoRetHex_ByByte(bytData, bytData.Length)
    End Function

    ''' <summary>
    ''' The value of a hex string: "0D" gives 13. Non-hex text gives 0.
    ''' </summary>
    Public Function DoRetValHex(ByVal sHex As String) As Integer
        Return CInt(Val("&H" & sHex))
    End Function

    ''' <summary>
    ''' Hex back to text: "41420D" gives "AB" & CR.
    ''' </summary>
    Public Function DoRetChrFromHex(ByVal sHex As String) As String
        Dim bytData(sHex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytData.Length - 1
            bytData(i) = CByte(DoRetValHex(sHex.Substring(i * 2, 2)))
        Next
        Return Loc_encSjis.GetString(bytData)
    End Function

    Public Sub DoSetQueueDAT1(ByVal sDat As String)
        SyncLock Loc_QueueDAT1
            Loc_QueueDAT1.Enqueue(sDat)
        End SyncLock
    End Sub

    Public Function DoRetQueueDAT1Cnt() As Integer
        SyncLock Loc_QueueDAT1
            Return Loc_QueueDAT1.Count
        End SyncLock
    End Function

    Public Function DoGetQueueDAT1() As String
        SyncLock Loc_QueueDAT1
            Return Loc_QueueDAT1.Dequeue()
        End SyncLock
    End Function

    ''' <summary>HH:MM:SS.fff</summary>
    Public Function DoRetNowTime4LogEtc() As String
        Return Now.ToString("HH:mm:ss.fff")
    End Function

    ''' <summary>
    ''' Appends the line to LOG1_DD.LOG in the program's folder, DD being this day of the month. A
    ''' file last written on another day is from an earlier month and is started anew.
    ''' </summary>
    Public Sub DoLog1_DayOfMonth(ByVal sMsg As String)
        Dim sFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LOG1_" & Now.ToString("dd") & ".LOG")
        Dim sLine As String = DoRetNowTime4LogEtc() & ":" & sMsg & vbCrLf
        If File.Exists(sFile) AndAlso File.GetLastWriteTime(sFile).Date = Today Then
            File.AppendAllText(sFile, sLine)
        Else
            File.WriteAllText(sFile, sLine)
        End If
    End Sub

End Module
