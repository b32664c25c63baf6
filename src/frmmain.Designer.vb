<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnSend = New System.Windows.Forms.Button()
        Me.txtRemoteHost = New System.Windows.Forms.TextBox()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.lstClient = New System.Windows.Forms.ListBox()
        Me.txtPortNo = New System.Windows.Forms.TextBox()
        Me.pnlLISTEN = New System.Windows.Forms.Panel()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.chkEcoKeeperSIMMode = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optDspASCII = New System.Windows.Forms.RadioButton()
        Me.optDspHex = New System.Windows.Forms.RadioButton()
        Me.btnRcvStart = New System.Windows.Forms.Button()
        Me.txtPortNo2 = New System.Windows.Forms.TextBox()
        Me.lstListen = New System.Windows.Forms.ListBox()
        Me.btnContStart = New System.Windows.Forms.Button()
        Me.lblHost = New System.Windows.Forms.Label()
        Me.txtINTERVAL = New System.Windows.Forms.TextBox()
        Me.tmrListen = New System.Windows.Forms.Timer(Me.components)
        Me.txtEventListen = New System.Windows.Forms.TextBox()
        Me.txtEventAuto = New System.Windows.Forms.TextBox()
        Me.txtEventTCPClient = New System.Windows.Forms.TextBox()
        Me.tmrTCPClient = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAuto = New System.Windows.Forms.Timer(Me.components)
        Me.btnDisConnect = New System.Windows.Forms.Button()
        Me.optKOTEI = New System.Windows.Forms.RadioButton()
        Me.optAUTOVAL = New System.Windows.Forms.RadioButton()
        Me.lbl11 = New System.Windows.Forms.Label()
        Me.txtEcoKeeper01 = New System.Windows.Forms.TextBox()
        Me.txtEcoKeeper02 = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblUpdateTime = New System.Windows.Forms.Label()
        Me.lbl34 = New System.Windows.Forms.Label()
        Me.lbl24 = New System.Windows.Forms.Label()
        Me.txtPowerMeter23 = New System.Windows.Forms.TextBox()
        Me.txtPowerMeter13 = New System.Windows.Forms.TextBox()
        Me.lbl33 = New System.Windows.Forms.Label()
        Me.lbl23 = New System.Windows.Forms.Label()
        Me.lbl32 = New System.Windows.Forms.Label()
        Me.lbl22 = New System.Windows.Forms.Label()
        Me.txtPowerMeter22 = New System.Windows.Forms.TextBox()
        Me.txtPowerMeter21 = New System.Windows.Forms.TextBox()
        Me.lbl31 = New System.Windows.Forms.Label()
        Me.txtPowerMeter12 = New System.Windows.Forms.TextBox()
        Me.txtPowerMeter11 = New System.Windows.Forms.TextBox()
        Me.lbl21 = New System.Windows.Forms.Label()
        Me.txtEcoKeeper08 = New System.Windows.Forms.TextBox()
        Me.txtEcoKeeper07 = New System.Windows.Forms.TextBox()
        Me.txtEcoKeeper06 = New System.Windows.Forms.TextBox()
        Me.txtEcoKeeper05 = New System.Windows.Forms.TextBox()
        Me.txtEcoKeeper04 = New System.Windows.Forms.TextBox()
        Me.txtEcoKeeper03 = New System.Windows.Forms.TextBox()
        Me.tmrOneTime = New System.Windows.Forms.Timer(Me.components)
        Me.pnlLISTEN.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSend
        '
        Me.btnSend.BackColor = System.Drawing.Color.Black
        Me.btnSend.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSend.ForeColor = System.Drawing.Color.White
        Me.btnSend.Location = New System.Drawing.Point(324, 613)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(50, 23)
        Me.btnSend.TabIndex = 25
        Me.btnSend.Text = "送信"
        Me.btnSend.UseVisualStyleBackColor = False
        '
        'txtRemoteHost
        '
        Me.txtRemoteHost.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRemoteHost.Location = New System.Drawing.Point(1, 615)
        Me.txtRemoteHost.Name = "txtRemoteHost"
        Me.txtRemoteHost.Size = New System.Drawing.Size(83, 19)
        Me.txtRemoteHost.TabIndex = 22
        Me.txtRemoteHost.Text = "192.168.1.200"
        '
        'txtMessage
        '
        Me.txtMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtMessage.Location = New System.Drawing.Point(123, 615)
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(202, 19)
        Me.txtMessage.TabIndex = 24
        Me.txtMessage.Text = "30303136574743533232303030303030"
        '
        'lstClient
        '
        Me.lstClient.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lstClient.ForeColor = System.Drawing.Color.White
        Me.lstClient.FormattingEnabled = True
        Me.lstClient.ItemHeight = 12
        Me.lstClient.Location = New System.Drawing.Point(0, 563)
        Me.lstClient.Name = "lstClient"
        Me.lstClient.Size = New System.Drawing.Size(565, 52)
        Me.lstClient.TabIndex = 34
        '
        'txtPortNo
        '
        Me.txtPortNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPortNo.Location = New System.Drawing.Point(83, 615)
        Me.txtPortNo.Name = "txtPortNo"
        Me.txtPortNo.Size = New System.Drawing.Size(41, 19)
        Me.txtPortNo.TabIndex = 23
        Me.txtPortNo.Text = "50000"
        Me.txtPortNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnlLISTEN
        '
        Me.pnlLISTEN.Controls.Add(Me.btnEnd)
        Me.pnlLISTEN.Controls.Add(Me.chkEcoKeeperSIMMode)
        Me.pnlLISTEN.Controls.Add(Me.GroupBox1)
        Me.pnlLISTEN.Controls.Add(Me.btnRcvStart)
        Me.pnlLISTEN.Controls.Add(Me.txtPortNo2)
        Me.pnlLISTEN.Controls.Add(Me.lstListen)
        Me.pnlLISTEN.Location = New System.Drawing.Point(-1, 2)
        Me.pnlLISTEN.Name = "pnlLISTEN"
        Me.pnlLISTEN.Size = New System.Drawing.Size(565, 422)
        Me.pnlLISTEN.TabIndex = 31
        '
        'btnEnd
        '
        Me.btnEnd.BackColor = System.Drawing.Color.Red
        Me.btnEnd.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnd.ForeColor = System.Drawing.Color.White
        Me.btnEnd.Location = New System.Drawing.Point(509, 2)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(52, 24)
        Me.btnEnd.TabIndex = 5
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = False
        '
        'chkEcoKeeperSIMMode
        '
        Me.chkEcoKeeperSIMMode.AutoSize = True
        Me.chkEcoKeeperSIMMode.Checked = True
        Me.chkEcoKeeperSIMMode.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEcoKeeperSIMMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.chkEcoKeeperSIMMode.Location = New System.Drawing.Point(180, 7)
        Me.chkEcoKeeperSIMMode.Name = "chkEcoKeeperSIMMode"
        Me.chkEcoKeeperSIMMode.Size = New System.Drawing.Size(175, 16)
        Me.chkEcoKeeperSIMMode.TabIndex = 2
        Me.chkEcoKeeperSIMMode.Text = "EcoKeeperシミュレーションモード"
        Me.chkEcoKeeperSIMMode.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optDspASCII)
        Me.GroupBox1.Controls.Add(Me.optDspHex)
        Me.GroupBox1.Location = New System.Drawing.Point(6, -4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(162, 32)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        '
        'optDspASCII
        '
        Me.optDspASCII.AutoSize = True
        Me.optDspASCII.ForeColor = System.Drawing.Color.White
        Me.optDspASCII.Location = New System.Drawing.Point(81, 11)
        Me.optDspASCII.Name = "optDspASCII"
        Me.optDspASCII.Size = New System.Drawing.Size(76, 16)
        Me.optDspASCII.TabIndex = 1
        Me.optDspASCII.TabStop = True
        Me.optDspASCII.Text = "ASCII表示"
        Me.optDspASCII.UseVisualStyleBackColor = True
        '
        'optDspHex
        '
        Me.optDspHex.AutoSize = True
        Me.optDspHex.ForeColor = System.Drawing.Color.White
        Me.optDspHex.Location = New System.Drawing.Point(6, 11)
        Me.optDspHex.Name = "optDspHex"
        Me.optDspHex.Size = New System.Drawing.Size(69, 16)
        Me.optDspHex.TabIndex = 0
        Me.optDspHex.TabStop = True
        Me.optDspHex.Text = "HEX表示"
        Me.optDspHex.UseVisualStyleBackColor = True
        '
        'btnRcvStart
        '
        Me.btnRcvStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnRcvStart.ForeColor = System.Drawing.Color.White
        Me.btnRcvStart.Location = New System.Drawing.Point(432, 2)
        Me.btnRcvStart.Name = "btnRcvStart"
        Me.btnRcvStart.Size = New System.Drawing.Size(73, 24)
        Me.btnRcvStart.TabIndex = 4
        Me.btnRcvStart.Text = "受信OPEN"
        Me.btnRcvStart.UseVisualStyleBackColor = False
        '
        'txtPortNo2
        '
        Me.txtPortNo2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPortNo2.Location = New System.Drawing.Point(384, 4)
        Me.txtPortNo2.Name = "txtPortNo2"
        Me.txtPortNo2.Size = New System.Drawing.Size(44, 19)
        Me.txtPortNo2.TabIndex = 3
        Me.txtPortNo2.Text = "50000"
        Me.txtPortNo2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lstListen
        '
        Me.lstListen.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lstListen.ForeColor = System.Drawing.Color.White
        Me.lstListen.FormattingEnabled = True
        Me.lstListen.ItemHeight = 12
        Me.lstListen.Location = New System.Drawing.Point(3, 29)
        Me.lstListen.Name = "lstListen"
        Me.lstListen.Size = New System.Drawing.Size(560, 388)
        Me.lstListen.TabIndex = 33
        '
        'btnContStart
        '
        Me.btnContStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnContStart.ForeColor = System.Drawing.Color.White
        Me.btnContStart.Location = New System.Drawing.Point(519, 612)
        Me.btnContStart.Name = "btnContStart"
        Me.btnContStart.Size = New System.Drawing.Size(47, 24)
        Me.btnContStart.TabIndex = 28
        Me.btnContStart.Text = "Auto"
        Me.btnContStart.UseVisualStyleBackColor = False
        '
        'lblHost
        '
        Me.lblHost.AutoSize = True
        Me.lblHost.ForeColor = System.Drawing.Color.White
        Me.lblHost.Location = New System.Drawing.Point(427, 619)
        Me.lblHost.Name = "lblHost"
        Me.lblHost.Size = New System.Drawing.Size(69, 12)
        Me.lblHost.TabIndex = 5
        Me.lblHost.Text = "送信間隔(秒"
        '
        'txtINTERVAL
        '
        Me.txtINTERVAL.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtINTERVAL.Location = New System.Drawing.Point(496, 615)
        Me.txtINTERVAL.Name = "txtINTERVAL"
        Me.txtINTERVAL.Size = New System.Drawing.Size(23, 19)
        Me.txtINTERVAL.TabIndex = 27
        Me.txtINTERVAL.Text = "3"
        Me.txtINTERVAL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tmrListen
        '
        '
        'txtEventListen
        '
        Me.txtEventListen.Location = New System.Drawing.Point(2, 616)
        Me.txtEventListen.Name = "txtEventListen"
        Me.txtEventListen.Size = New System.Drawing.Size(13, 19)
        Me.txtEventListen.TabIndex = 12
        Me.txtEventListen.Visible = False
        '
        'txtEventAuto
        '
        Me.txtEventAuto.Location = New System.Drawing.Point(2, 591)
        Me.txtEventAuto.Name = "txtEventAuto"
        Me.txtEventAuto.Size = New System.Drawing.Size(13, 19)
        Me.txtEventAuto.TabIndex = 15
        Me.txtEventAuto.Visible = False
        '
        'txtEventTCPClient
        '
        Me.txtEventTCPClient.Location = New System.Drawing.Point(2, 566)
        Me.txtEventTCPClient.Name = "txtEventTCPClient"
        Me.txtEventTCPClient.Size = New System.Drawing.Size(13, 19)
        Me.txtEventTCPClient.TabIndex = 16
        Me.txtEventTCPClient.Visible = False
        '
        'tmrTCPClient
        '
        '
        'tmrAuto
        '
        '
        'btnDisConnect
        '
        Me.btnDisConnect.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnDisConnect.ForeColor = System.Drawing.Color.White
        Me.btnDisConnect.Location = New System.Drawing.Point(372, 612)
        Me.btnDisConnect.Name = "btnDisConnect"
        Me.btnDisConnect.Size = New System.Drawing.Size(54, 23)
        Me.btnDisConnect.TabIndex = 26
        Me.btnDisConnect.Text = "DisCon"
        Me.btnDisConnect.UseVisualStyleBackColor = False
        '
        'optKOTEI
        '
        Me.optKOTEI.AutoSize = True
        Me.optKOTEI.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.optKOTEI.Location = New System.Drawing.Point(7, 14)
        Me.optKOTEI.Name = "optKOTEI"
        Me.optKOTEI.Size = New System.Drawing.Size(59, 16)
        Me.optKOTEI.TabIndex = 6
        Me.optKOTEI.TabStop = True
        Me.optKOTEI.Text = "固定値"
        Me.optKOTEI.UseVisualStyleBackColor = True
        '
        'optAUTOVAL
        '
        Me.optAUTOVAL.AutoSize = True
        Me.optAUTOVAL.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.optAUTOVAL.Location = New System.Drawing.Point(85, 14)
        Me.optAUTOVAL.Name = "optAUTOVAL"
        Me.optAUTOVAL.Size = New System.Drawing.Size(71, 16)
        Me.optAUTOVAL.TabIndex = 7
        Me.optAUTOVAL.TabStop = True
        Me.optAUTOVAL.Text = "自動生成"
        Me.optAUTOVAL.UseVisualStyleBackColor = True
        '
        'lbl11
        '
        Me.lbl11.AutoSize = True
        Me.lbl11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbl11.Location = New System.Drawing.Point(12, 44)
        Me.lbl11.Name = "lbl11"
        Me.lbl11.Size = New System.Drawing.Size(70, 13)
        Me.lbl11.TabIndex = 2
        Me.lbl11.Text = "EcoKeeper"
        '
        'txtEcoKeeper01
        '
        Me.txtEcoKeeper01.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEcoKeeper01.Location = New System.Drawing.Point(115, 40)
        Me.txtEcoKeeper01.Name = "txtEcoKeeper01"
        Me.txtEcoKeeper01.Size = New System.Drawing.Size(50, 20)
        Me.txtEcoKeeper01.TabIndex = 8
        Me.txtEcoKeeper01.Text = "999.9"
        Me.txtEcoKeeper01.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEcoKeeper02
        '
        Me.txtEcoKeeper02.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEcoKeeper02.Location = New System.Drawing.Point(170, 40)
        Me.txtEcoKeeper02.Name = "txtEcoKeeper02"
        Me.txtEcoKeeper02.Size = New System.Drawing.Size(50, 20)
        Me.txtEcoKeeper02.TabIndex = 9
        Me.txtEcoKeeper02.Text = "999.9"
        Me.txtEcoKeeper02.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblUpdateTime)
        Me.GroupBox2.Controls.Add(Me.lbl34)
        Me.GroupBox2.Controls.Add(Me.lbl24)
        Me.GroupBox2.Controls.Add(Me.txtPowerMeter23)
        Me.GroupBox2.Controls.Add(Me.txtPowerMeter13)
        Me.GroupBox2.Controls.Add(Me.lbl33)
        Me.GroupBox2.Controls.Add(Me.lbl23)
        Me.GroupBox2.Controls.Add(Me.lbl32)
        Me.GroupBox2.Controls.Add(Me.lbl22)
        Me.GroupBox2.Controls.Add(Me.txtPowerMeter22)
        Me.GroupBox2.Controls.Add(Me.txtPowerMeter21)
        Me.GroupBox2.Controls.Add(Me.lbl31)
        Me.GroupBox2.Controls.Add(Me.txtPowerMeter12)
        Me.GroupBox2.Controls.Add(Me.txtPowerMeter11)
        Me.GroupBox2.Controls.Add(Me.lbl21)
        Me.GroupBox2.Controls.Add(Me.txtEcoKeeper08)
        Me.GroupBox2.Controls.Add(Me.txtEcoKeeper07)
        Me.GroupBox2.Controls.Add(Me.txtEcoKeeper06)
        Me.GroupBox2.Controls.Add(Me.txtEcoKeeper05)
        Me.GroupBox2.Controls.Add(Me.txtEcoKeeper04)
        Me.GroupBox2.Controls.Add(Me.txtEcoKeeper03)
        Me.GroupBox2.Controls.Add(Me.txtEcoKeeper02)
        Me.GroupBox2.Controls.Add(Me.txtEcoKeeper01)
        Me.GroupBox2.Controls.Add(Me.lbl11)
        Me.GroupBox2.Controls.Add(Me.optAUTOVAL)
        Me.GroupBox2.Controls.Add(Me.optKOTEI)
        Me.GroupBox2.Location = New System.Drawing.Point(1, 420)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(563, 140)
        Me.GroupBox2.TabIndex = 32
        Me.GroupBox2.TabStop = False
        '
        'lblUpdateTime
        '
        Me.lblUpdateTime.BackColor = System.Drawing.Color.Transparent
        Me.lblUpdateTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUpdateTime.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUpdateTime.ForeColor = System.Drawing.Color.White
        Me.lblUpdateTime.Location = New System.Drawing.Point(472, 14)
        Me.lblUpdateTime.Name = "lblUpdateTime"
        Me.lblUpdateTime.Size = New System.Drawing.Size(77, 16)
        Me.lblUpdateTime.TabIndex = 24
        Me.lblUpdateTime.Text = "99:99:99"
        Me.lblUpdateTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl34
        '
        Me.lbl34.AutoSize = True
        Me.lbl34.BackColor = System.Drawing.Color.Transparent
        Me.lbl34.ForeColor = System.Drawing.Color.White
        Me.lbl34.Location = New System.Drawing.Point(410, 110)
        Me.lbl34.Name = "lbl34"
        Me.lbl34.Size = New System.Drawing.Size(59, 12)
        Me.lbl34.TabIndex = 23
        Me.lbl34.Text = "h(ON時間)"
        '
        'lbl24
        '
        Me.lbl24.AutoSize = True
        Me.lbl24.BackColor = System.Drawing.Color.Transparent
        Me.lbl24.ForeColor = System.Drawing.Color.White
        Me.lbl24.Location = New System.Drawing.Point(410, 80)
        Me.lbl24.Name = "lbl24"
        Me.lbl24.Size = New System.Drawing.Size(59, 12)
        Me.lbl24.TabIndex = 22
        Me.lbl24.Text = "h(ON時間)"
        '
        'txtPowerMeter23
        '
        Me.txtPowerMeter23.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPowerMeter23.Location = New System.Drawing.Point(340, 105)
        Me.txtPowerMeter23.Name = "txtPowerMeter23"
        Me.txtPowerMeter23.Size = New System.Drawing.Size(67, 20)
        Me.txtPowerMeter23.TabIndex = 21
        Me.txtPowerMeter23.Text = "99999.9"
        Me.txtPowerMeter23.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPowerMeter13
        '
        Me.txtPowerMeter13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPowerMeter13.Location = New System.Drawing.Point(340, 75)
        Me.txtPowerMeter13.Name = "txtPowerMeter13"
        Me.txtPowerMeter13.Size = New System.Drawing.Size(67, 20)
        Me.txtPowerMeter13.TabIndex = 18
        Me.txtPowerMeter13.Text = "99999.9"
        Me.txtPowerMeter13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl33
        '
        Me.lbl33.AutoSize = True
        Me.lbl33.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbl33.Location = New System.Drawing.Point(305, 110)
        Me.lbl33.Name = "lbl33"
        Me.lbl33.Size = New System.Drawing.Size(28, 13)
        Me.lbl33.TabIndex = 20
        Me.lbl33.Text = "kWh"
        '
        'lbl23
        '
        Me.lbl23.AutoSize = True
        Me.lbl23.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbl23.Location = New System.Drawing.Point(305, 80)
        Me.lbl23.Name = "lbl23"
        Me.lbl23.Size = New System.Drawing.Size(28, 13)
        Me.lbl23.TabIndex = 19
        Me.lbl23.Text = "kWh"
        '
        'lbl32
        '
        Me.lbl32.AutoSize = True
        Me.lbl32.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbl32.Location = New System.Drawing.Point(190, 108)
        Me.lbl32.Name = "lbl32"
        Me.lbl32.Size = New System.Drawing.Size(21, 13)
        Me.lbl32.TabIndex = 18
        Me.lbl32.Text = "kW"
        '
        'lbl22
        '
        Me.lbl22.AutoSize = True
        Me.lbl22.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbl22.Location = New System.Drawing.Point(190, 79)
        Me.lbl22.Name = "lbl22"
        Me.lbl22.Size = New System.Drawing.Size(21, 13)
        Me.lbl22.TabIndex = 17
        Me.lbl22.Text = "kW"
        '
        'txtPowerMeter22
        '
        Me.txtPowerMeter22.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPowerMeter22.Location = New System.Drawing.Point(220, 105)
        Me.txtPowerMeter22.Name = "txtPowerMeter22"
        Me.txtPowerMeter22.Size = New System.Drawing.Size(84, 20)
        Me.txtPowerMeter22.TabIndex = 20
        Me.txtPowerMeter22.Text = "99999999.9"
        Me.txtPowerMeter22.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPowerMeter21
        '
        Me.txtPowerMeter21.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPowerMeter21.Location = New System.Drawing.Point(120, 105)
        Me.txtPowerMeter21.Name = "txtPowerMeter21"
        Me.txtPowerMeter21.Size = New System.Drawing.Size(67, 20)
        Me.txtPowerMeter21.TabIndex = 19
        Me.txtPowerMeter21.Text = "99999.9"
        Me.txtPowerMeter21.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl31
        '
        Me.lbl31.AutoSize = True
        Me.lbl31.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbl31.Location = New System.Drawing.Point(11, 108)
        Me.lbl31.Name = "lbl31"
        Me.lbl31.Size = New System.Drawing.Size(105, 13)
        Me.lbl31.TabIndex = 14
        Me.lbl31.Text = "EcoPowerMeter2"
        '
        'txtPowerMeter12
        '
        Me.txtPowerMeter12.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPowerMeter12.Location = New System.Drawing.Point(220, 75)
        Me.txtPowerMeter12.Name = "txtPowerMeter12"
        Me.txtPowerMeter12.Size = New System.Drawing.Size(84, 20)
        Me.txtPowerMeter12.TabIndex = 17
        Me.txtPowerMeter12.Text = "99999999.9"
        Me.txtPowerMeter12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPowerMeter11
        '
        Me.txtPowerMeter11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPowerMeter11.Location = New System.Drawing.Point(120, 75)
        Me.txtPowerMeter11.Name = "txtPowerMeter11"
        Me.txtPowerMeter11.Size = New System.Drawing.Size(67, 20)
        Me.txtPowerMeter11.TabIndex = 16
        Me.txtPowerMeter11.Text = "99999.9"
        Me.txtPowerMeter11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl21
        '
        Me.lbl21.AutoSize = True
        Me.lbl21.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbl21.Location = New System.Drawing.Point(12, 79)
        Me.lbl21.Name = "lbl21"
        Me.lbl21.Size = New System.Drawing.Size(105, 13)
        Me.lbl21.TabIndex = 11
        Me.lbl21.Text = "EcoPowerMeter1"
        '
        'txtEcoKeeper08
        '
        Me.txtEcoKeeper08.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEcoKeeper08.Location = New System.Drawing.Point(500, 40)
        Me.txtEcoKeeper08.Name = "txtEcoKeeper08"
        Me.txtEcoKeeper08.Size = New System.Drawing.Size(50, 20)
        Me.txtEcoKeeper08.TabIndex = 15
        Me.txtEcoKeeper08.Text = "999.9"
        Me.txtEcoKeeper08.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEcoKeeper07
        '
        Me.txtEcoKeeper07.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEcoKeeper07.Location = New System.Drawing.Point(445, 40)
        Me.txtEcoKeeper07.Name = "txtEcoKeeper07"
        Me.txtEcoKeeper07.Size = New System.Drawing.Size(50, 20)
        Me.txtEcoKeeper07.TabIndex = 14
        Me.txtEcoKeeper07.Text = "999.9"
        Me.txtEcoKeeper07.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEcoKeeper06
        '
        Me.txtEcoKeeper06.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEcoKeeper06.Location = New System.Drawing.Point(390, 40)
        Me.txtEcoKeeper06.Name = "txtEcoKeeper06"
        Me.txtEcoKeeper06.Size = New System.Drawing.Size(50, 20)
        Me.txtEcoKeeper06.TabIndex = 13
        Me.txtEcoKeeper06.Text = "999.9"
        Me.txtEcoKeeper06.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEcoKeeper05
        '
        Me.txtEcoKeeper05.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEcoKeeper05.Location = New System.Drawing.Point(335, 40)
        Me.txtEcoKeeper05.Name = "txtEcoKeeper05"
        Me.txtEcoKeeper05.Size = New System.Drawing.Size(50, 20)
        Me.txtEcoKeeper05.TabIndex = 12
        Me.txtEcoKeeper05.Text = "999.9"
        Me.txtEcoKeeper05.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEcoKeeper04
        '
        Me.txtEcoKeeper04.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEcoKeeper04.Location = New System.Drawing.Point(280, 40)
        Me.txtEcoKeeper04.Name = "txtEcoKeeper04"
        Me.txtEcoKeeper04.Size = New System.Drawing.Size(50, 20)
        Me.txtEcoKeeper04.TabIndex = 11
        Me.txtEcoKeeper04.Text = "999.9"
        Me.txtEcoKeeper04.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEcoKeeper03
        '
        Me.txtEcoKeeper03.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEcoKeeper03.Location = New System.Drawing.Point(225, 40)
        Me.txtEcoKeeper03.Name = "txtEcoKeeper03"
        Me.txtEcoKeeper03.Size = New System.Drawing.Size(50, 20)
        Me.txtEcoKeeper03.TabIndex = 10
        Me.txtEcoKeeper03.Text = "999.9"
        Me.txtEcoKeeper03.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tmrOneTime
        '
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(568, 637)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnDisConnect)
        Me.Controls.Add(Me.txtEventTCPClient)
        Me.Controls.Add(Me.txtEventAuto)
        Me.Controls.Add(Me.txtEventListen)
        Me.Controls.Add(Me.txtINTERVAL)
        Me.Controls.Add(Me.btnContStart)
        Me.Controls.Add(Me.pnlLISTEN)
        Me.Controls.Add(Me.txtPortNo)
        Me.Controls.Add(Me.lblHost)
        Me.Controls.Add(Me.lstClient)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.txtRemoteHost)
        Me.Controls.Add(Me.btnSend)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "EcoKeeperSimulator forTEST"
        Me.pnlLISTEN.ResumeLayout(False)
        Me.pnlLISTEN.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents txtRemoteHost As System.Windows.Forms.TextBox
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents lstClient As System.Windows.Forms.ListBox
    Friend WithEvents txtPortNo As System.Windows.Forms.TextBox
    Friend WithEvents pnlLISTEN As System.Windows.Forms.Panel
    Friend WithEvents lstListen As System.Windows.Forms.ListBox
    Friend WithEvents btnRcvStart As System.Windows.Forms.Button
    Friend WithEvents txtPortNo2 As System.Windows.Forms.TextBox
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnContStart As System.Windows.Forms.Button
    Friend WithEvents lblHost As System.Windows.Forms.Label
    Friend WithEvents txtINTERVAL As System.Windows.Forms.TextBox
    Friend WithEvents tmrListen As System.Windows.Forms.Timer
    Friend WithEvents txtEventListen As System.Windows.Forms.TextBox
    Friend WithEvents txtEventAuto As System.Windows.Forms.TextBox
    Friend WithEvents txtEventTCPClient As System.Windows.Forms.TextBox
    Friend WithEvents tmrTCPClient As System.Windows.Forms.Timer
    Friend WithEvents tmrAuto As System.Windows.Forms.Timer
    Friend WithEvents btnDisConnect As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optDspASCII As System.Windows.Forms.RadioButton
    Friend WithEvents optDspHex As System.Windows.Forms.RadioButton
    Friend WithEvents chkEcoKeeperSIMMode As System.Windows.Forms.CheckBox
    Friend WithEvents optKOTEI As System.Windows.Forms.RadioButton
    Friend WithEvents optAUTOVAL As System.Windows.Forms.RadioButton
    Friend WithEvents lbl11 As System.Windows.Forms.Label
    Friend WithEvents txtEcoKeeper01 As System.Windows.Forms.TextBox
    Friend WithEvents txtEcoKeeper02 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPowerMeter23 As System.Windows.Forms.TextBox
    Friend WithEvents txtPowerMeter13 As System.Windows.Forms.TextBox
    Friend WithEvents lbl33 As System.Windows.Forms.Label
    Friend WithEvents lbl23 As System.Windows.Forms.Label
    Friend WithEvents lbl32 As System.Windows.Forms.Label
    Friend WithEvents lbl22 As System.Windows.Forms.Label
    Friend WithEvents txtPowerMeter22 As System.Windows.Forms.TextBox
    Friend WithEvents txtPowerMeter21 As System.Windows.Forms.TextBox
    Friend WithEvents lbl31 As System.Windows.Forms.Label
    Friend WithEvents txtPowerMeter12 As System.Windows.Forms.TextBox
    Friend WithEvents txtPowerMeter11 As System.Windows.Forms.TextBox
    Friend WithEvents lbl21 As System.Windows.Forms.Label
    Friend WithEvents txtEcoKeeper08 As System.Windows.Forms.TextBox
    Friend WithEvents txtEcoKeeper07 As System.Windows.Forms.TextBox
    Friend WithEvents txtEcoKeeper06 As System.Windows.Forms.TextBox
    Friend WithEvents txtEcoKeeper05 As System.Windows.Forms.TextBox
    Friend WithEvents txtEcoKeeper04 As System.Windows.Forms.TextBox
    Friend WithEvents txtEcoKeeper03 As System.Windows.Forms.TextBox
    Friend WithEvents tmrOneTime As System.Windows.Forms.Timer
    Friend WithEvents lblUpdateTime As System.Windows.Forms.Label
    Friend WithEvents lbl34 As System.Windows.Forms.Label
    Friend WithEvents lbl24 As System.Windows.Forms.Label

End Class
