Option Explicit On
Option Strict On

Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Basic routines shared by the forms: placing a form, the time and date as text, the command
''' line, and the program's log file (in the program's folder, named by KSPLoggingInit_WithMainName).
''' </summary>
Module KSPBAS1

    Public Const G_MyLOGLevelAlways As Integer = 0
    ''' <summary>
    ''' Filled by KSPGetCommandLine: KSD_Cmd(0) is the program, the arguments start at KSD_Cmd(1).
    ''' </summary>
    Public KSD_Cmd() As String = {}
    Private Loc_LogFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KSP.LOG")

    Public Sub KSPCenterForm(ByVal frm As Form)
        Dim rcArea As Drawing.Rectangle = Screen.PrimaryScreen.WorkingArea
        frm.Left = rcArea.Left + (rcArea.Width - frm.Width) \ 2
        frm.Top = rcArea.Top + (rcArea.Height - frm.Height) \ 2
    End Sub

    ''' <summary>HHMMSS</summary>
    Public Function KSPTime() As String
        Return Now.ToString("HHmmss")
    End Function

    ''' <summary>HH:MM:SS</summary>
    Public Function KSPTime2() As String
        Return Now.ToString("HH:mm:ss")
    End Function

    ''' <summary>YYYY/MM/DD</summary>
    Public Function KSPToday2() As String
        Return Now.ToString("yyyy\/MM\/dd")
    End Function

    ''' <summary>
    ''' Returns the number of command-line arguments.
    ''' </summary>
    Public Function KSPGetCommandLine() As Integer
        KSD_Cmd = Environment.GetCommandLineArgs()
        Return KSD_Cmd.Length - 1
    End Function

    Public Sub KSPLoggingInit_WithMainName(ByVal sMainName As String)
        Loc_LogFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sMainName & ".LOG")
    End Sub

    Public Sub KSPWrite_Logging(ByVal intLevel As Integer, ByVal intKind As Integer, ByVal sMsg As String)
        File.AppendAllText(Loc_LogFile, KSPToday2() & " " & DoRetNowTime4LogEtc() & " [" & intKind.ToString & "] " & sMsg & vbCrLf)
    End Sub

End Module
