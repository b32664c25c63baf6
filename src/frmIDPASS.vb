''' <summary>
''' Login dialog that checks a typed ID and password against G_ID and G_Pass and records the outcome
''' in G_IDPASS_Result. Loading resets the result to -1, then calls DoMakeIDPass before
''' DoInitScreen. OK checks the trimmed inputs in order: ID present, password present, then both
''' match. Each failure shows a message and refocuses a box, and only a full match sets the result
''' to 0 before closing.
''' </summary>
Public Class FrmIDPASS

#Region " Form内変数"
#End Region

#Region " フォーム制御ルーチン"
    Private Sub DoInitScreen()

    End Sub

    Private Sub DoErrMsg0()
        MsgBox("IDまたはパスワードが間違っています。", MsgBoxStyle.Critical, Me.Text)
    End Sub

    Private Sub DoErrMsg1()
        MsgBox("IDを入れてください。", MsgBoxStyle.Critical, Me.Text)
    End Sub

    Private Sub DoErrMsg2()
        MsgBox("パスワードを入れてください。", MsgBoxStyle.Critical, Me.Text)
    End Sub

#End Region

#Region " フォームイベント伝達ルーチン"

    '-------------------------------------------------------------------------------
    ' Form Load処理
    '-------------------------------------------------------------------------------
    Private Sub FrmIDPASS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts as failure, so Cancel or closing the window leaves -1; only a successful OK
        ' changes it.
        G_IDPASS_Result = -1
        'フォームを中央に
        KSPBAS1.KSPCenterForm(Me)
        Call DoMakeIDPass()
        '画面の初期化処理
        Call DoInitScreen()
    End Sub

    '-------------------------------------------------------------------------------
    ' OK処理
    '-------------------------------------------------------------------------------
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Trimming means surrounding spaces are ignored, and an entry of only spaces counts as
        ' empty.
        Dim WrkID As String = Me.txtID.Text.Trim
        Dim WrkPass As String = Me.txtPass.Text.Trim

        If WrkID = "" Then
            Call DoErrMsg1()
            Me.txtID.Focus()
            Exit Sub
        End If
        If WrkPass = "" Then
            Call DoErrMsg2()
            Me.txtPass.Focus()
            Exit Sub
        End If

        ' A mismatch gives one shared message that doesn't say which field was wrong, and sends
        ' focus back to the ID box.
        If (WrkID <> G_ID) Or (WrkPass <> G_Pass) Then
            Call DoErrMsg0()
            Me.txtID.Focus()
            Exit Sub
        End If

        G_IDPASS_Result = 0
        Me.Close()
    End Sub

    '-------------------------------------------------------------------------------
    ' 閉じる処理
    '-------------------------------------------------------------------------------
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


#End Region

End Class
