Imports System.Collections.Concurrent
Imports EcoKeeperSIM.My

''' <summary>
''' Runs the whole program in a process of its own, for the tests that start, restart or end it.
''' The first argument is the program's own ("UDP" or anything else); then what a user does once
''' signed in: "name=text" types into a box (1 or 0 ticks a check box), "name" clicks a button;
''' "cancel" answers the ID/password dialog with 終了 instead. Prints READY when done, then each new
''' line of the upper (L:) and lower (C:) lists, a CR shown as \r.
''' </summary>
Module ChildMain

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        Dim bolDone As Boolean = False
        Dim intShown() As Integer = {0, 0}
        Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick,
            Sub()
                Dim d As FrmIDPASS = Application.OpenForms.OfType(Of FrmIDPASS)().FirstOrDefault()
                If d IsNot Nothing Then
                    If args.Contains("cancel") Then
                        d.btnCancel.PerformClick()
                    Else
                        d.txtID.Text = SignInID
                        d.txtPass.Text = SignInPass
                        d.btnOK.PerformClick()
                    End If
                    Return
                End If
                If G_IDPASS_Result <> 0 Then Return
                Dim f As frmMain = MyProject.Forms.frmMain
                If Not bolDone Then
                    bolDone = True
                    For Each sArg As String In args.Skip(1)
                        Dim kv() As String = sArg.Split("="c)
                        Dim c As Control = f.Controls.Find(kv(0), True)(0)
                        If kv.Length = 1 Then
                            DirectCast(c, Button).PerformClick()
                        ElseIf TypeOf c Is CheckBox Then
                            DirectCast(c, CheckBox).Checked = (kv(1) = "1")
                        Else
                            c.Text = kv(1)
                        End If
                    Next
                    Console.WriteLine("READY")
                End If
                For Each lst As ListBox In {f.lstListen, f.lstClient}
                    Dim i As Integer = If(lst Is f.lstListen, 0, 1)
                    Do While intShown(i) < lst.Items.Count
                        Console.WriteLine("LC".Substring(i, 1) & ":" & CStr(lst.Items(intShown(i))).Replace(vbCr, "\r"))
                        intShown(i) += 1
                    Loop
                Next
            End Sub
        tmr.Start()
        MyApplication.Main(args)
        Return 0
    End Function

End Module

''' <summary>The program started under Mono through ChildMain, and the lines it prints.</summary>
Friend Class Child
    Implements IDisposable

    Public ReadOnly Process As Process
    Private ReadOnly Loc_Lines As New BlockingCollection(Of String)

    Public Sub New(ByVal ParamArray args() As String)
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EcoKeeperSIM.Tests.exe") & """ " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Process = Process.Start(psi)
        AddHandler Process.OutputDataReceived, Sub(o, e) If e.Data IsNot Nothing Then Loc_Lines.Add(e.Data)
        Process.BeginOutputReadLine()
    End Sub

    ''' <summary>The next printed line that starts with sStart; fails after 20 s.</summary>
    Public Function WaitFor(ByVal sStart As String) As String
        Dim sLine As String = Nothing
        Do
            If Not Loc_Lines.TryTake(sLine, 20000) Then Throw New TimeoutException("no " & sStart)
        Loop Until sLine.StartsWith(sStart)
        Return sLine
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Process.HasExited Then Process.Kill()
        Process.Dispose()
    End Sub

End Class
