<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class eTest_Histogram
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(eTest_Histogram))
        Me.AxAcxBar1 = New AxACXBARLib.AxAcxBar
        Me.AxAcxLog1 = New AxACXLOGLib.AxAcxLog
        Me.AxAcxSPC1 = New AxACXSPCLib.AxAcxSPC
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.LabelTargetBin = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.LabelAverage = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.LabelSD = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.LabelMax = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.LabelMin = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.LabelTotal = New System.Windows.Forms.Label
        Me.ButtonInit = New System.Windows.Forms.Button
        Me.ButtonStart = New System.Windows.Forms.Button
        Me.ButtonExit = New System.Windows.Forms.Button
        Me.TextDevice = New System.Windows.Forms.TextBox
        Me.TextTarget = New System.Windows.Forms.TextBox
        Me.TextSamples = New System.Windows.Forms.TextBox
        Me.TextLimit = New System.Windows.Forms.TextBox
        Me.TextInf = New System.Windows.Forms.TextBox
        CType(Me.AxAcxBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxAcxLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxAcxSPC1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxAcxBar1
        '
        Me.AxAcxBar1.Enabled = True
        Me.AxAcxBar1.Location = New System.Drawing.Point(185, 12)
        Me.AxAcxBar1.Name = "AxAcxBar1"
        Me.AxAcxBar1.OcxState = CType(resources.GetObject("AxAcxBar1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAcxBar1.Size = New System.Drawing.Size(447, 253)
        Me.AxAcxBar1.TabIndex = 0
        '
        'AxAcxLog1
        '
        Me.AxAcxLog1.Enabled = True
        Me.AxAcxLog1.Location = New System.Drawing.Point(150, 184)
        Me.AxAcxLog1.Name = "AxAcxLog1"
        Me.AxAcxLog1.OcxState = CType(resources.GetObject("AxAcxLog1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAcxLog1.Size = New System.Drawing.Size(32, 32)
        Me.AxAcxLog1.TabIndex = 1
        '
        'AxAcxSPC1
        '
        Me.AxAcxSPC1.Enabled = True
        Me.AxAcxSPC1.Location = New System.Drawing.Point(150, 222)
        Me.AxAcxSPC1.Name = "AxAcxSPC1"
        Me.AxAcxSPC1.OcxState = CType(resources.GetObject("AxAcxSPC1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAcxSPC1.Size = New System.Drawing.Size(33, 32)
        Me.AxAcxSPC1.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "デバイス名"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "目標値"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(136, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "V"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 85)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "標本数"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 12)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "区間　　±"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(136, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(26, 12)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "LSB"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(494, 292)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "目標値"
        '
        'LabelTargetBin
        '
        Me.LabelTargetBin.AutoSize = True
        Me.LabelTargetBin.Location = New System.Drawing.Point(558, 292)
        Me.LabelTargetBin.Name = "LabelTargetBin"
        Me.LabelTargetBin.Size = New System.Drawing.Size(11, 12)
        Me.LabelTargetBin.TabIndex = 10
        Me.LabelTargetBin.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(494, 312)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "平均"
        '
        'LabelAverage
        '
        Me.LabelAverage.AutoSize = True
        Me.LabelAverage.Location = New System.Drawing.Point(558, 312)
        Me.LabelAverage.Name = "LabelAverage"
        Me.LabelAverage.Size = New System.Drawing.Size(11, 12)
        Me.LabelAverage.TabIndex = 12
        Me.LabelAverage.Text = "0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(494, 332)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(53, 12)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "標準偏差"
        '
        'LabelSD
        '
        Me.LabelSD.AutoSize = True
        Me.LabelSD.Location = New System.Drawing.Point(558, 332)
        Me.LabelSD.Name = "LabelSD"
        Me.LabelSD.Size = New System.Drawing.Size(11, 12)
        Me.LabelSD.TabIndex = 14
        Me.LabelSD.Text = "0"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(494, 352)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 12)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "最大"
        '
        'LabelMax
        '
        Me.LabelMax.AutoSize = True
        Me.LabelMax.Location = New System.Drawing.Point(558, 352)
        Me.LabelMax.Name = "LabelMax"
        Me.LabelMax.Size = New System.Drawing.Size(11, 12)
        Me.LabelMax.TabIndex = 16
        Me.LabelMax.Text = "0"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(494, 372)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 12)
        Me.Label15.TabIndex = 17
        Me.Label15.Text = "最小"
        '
        'LabelMin
        '
        Me.LabelMin.AutoSize = True
        Me.LabelMin.Location = New System.Drawing.Point(558, 372)
        Me.LabelMin.Name = "LabelMin"
        Me.LabelMin.Size = New System.Drawing.Size(11, 12)
        Me.LabelMin.TabIndex = 18
        Me.LabelMin.Text = "0"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(494, 392)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(29, 12)
        Me.Label17.TabIndex = 19
        Me.Label17.Text = "合計"
        '
        'LabelTotal
        '
        Me.LabelTotal.AutoSize = True
        Me.LabelTotal.Location = New System.Drawing.Point(558, 392)
        Me.LabelTotal.Name = "LabelTotal"
        Me.LabelTotal.Size = New System.Drawing.Size(11, 12)
        Me.LabelTotal.TabIndex = 20
        Me.LabelTotal.Text = "0"
        '
        'ButtonInit
        '
        Me.ButtonInit.Location = New System.Drawing.Point(33, 160)
        Me.ButtonInit.Name = "ButtonInit"
        Me.ButtonInit.Size = New System.Drawing.Size(116, 26)
        Me.ButtonInit.TabIndex = 22
        Me.ButtonInit.Text = "初期化処理"
        Me.ButtonInit.UseVisualStyleBackColor = True
        '
        'ButtonStart
        '
        Me.ButtonStart.Location = New System.Drawing.Point(33, 194)
        Me.ButtonStart.Name = "ButtonStart"
        Me.ButtonStart.Size = New System.Drawing.Size(116, 26)
        Me.ButtonStart.TabIndex = 23
        Me.ButtonStart.Text = "データ収集"
        Me.ButtonStart.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.Location = New System.Drawing.Point(33, 228)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(116, 26)
        Me.ButtonExit.TabIndex = 24
        Me.ButtonExit.Text = "終了"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'TextDevice
        '
        Me.TextDevice.Location = New System.Drawing.Point(73, 28)
        Me.TextDevice.Name = "TextDevice"
        Me.TextDevice.Size = New System.Drawing.Size(89, 19)
        Me.TextDevice.TabIndex = 25
        '
        'TextTarget
        '
        Me.TextTarget.Location = New System.Drawing.Point(73, 55)
        Me.TextTarget.Name = "TextTarget"
        Me.TextTarget.Size = New System.Drawing.Size(57, 19)
        Me.TextTarget.TabIndex = 26
        '
        'TextSamples
        '
        Me.TextSamples.Location = New System.Drawing.Point(73, 82)
        Me.TextSamples.Name = "TextSamples"
        Me.TextSamples.Size = New System.Drawing.Size(89, 19)
        Me.TextSamples.TabIndex = 27
        '
        'TextLimit
        '
        Me.TextLimit.Location = New System.Drawing.Point(73, 109)
        Me.TextLimit.Name = "TextLimit"
        Me.TextLimit.Size = New System.Drawing.Size(57, 19)
        Me.TextLimit.TabIndex = 28
        '
        'TextInf
        '
        Me.TextInf.Location = New System.Drawing.Point(24, 289)
        Me.TextInf.Multiline = True
        Me.TextInf.Name = "TextInf"
        Me.TextInf.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextInf.Size = New System.Drawing.Size(443, 112)
        Me.TextInf.TabIndex = 29
        '
        'eTest_Histogram
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 421)
        Me.Controls.Add(Me.TextInf)
        Me.Controls.Add(Me.TextLimit)
        Me.Controls.Add(Me.TextSamples)
        Me.Controls.Add(Me.TextTarget)
        Me.Controls.Add(Me.TextDevice)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonStart)
        Me.Controls.Add(Me.ButtonInit)
        Me.Controls.Add(Me.LabelTotal)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.LabelMin)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.LabelMax)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.LabelSD)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.LabelAverage)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.LabelTargetBin)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.AxAcxSPC1)
        Me.Controls.Add(Me.AxAcxLog1)
        Me.Controls.Add(Me.AxAcxBar1)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "DC信号のヒストグラム"
        CType(Me.AxAcxBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxAcxLog1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxAcxSPC1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AxAcxBar1 As AxACXBARLib.AxAcxBar
    Friend WithEvents AxAcxLog1 As AxACXLOGLib.AxAcxLog
    Friend WithEvents AxAcxSPC1 As AxACXSPCLib.AxAcxSPC
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LabelTargetBin As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LabelAverage As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LabelSD As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents LabelMax As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents LabelMin As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents LabelTotal As System.Windows.Forms.Label
    Friend WithEvents ButtonInit As System.Windows.Forms.Button
    Friend WithEvents ButtonStart As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents TextDevice As System.Windows.Forms.TextBox
    Friend WithEvents TextTarget As System.Windows.Forms.TextBox
    Friend WithEvents TextSamples As System.Windows.Forms.TextBox
    Friend WithEvents TextLimit As System.Windows.Forms.TextBox
    Friend WithEvents TextInf As System.Windows.Forms.TextBox

End Class
