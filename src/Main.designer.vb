<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.tsiAllLevelOn = New System.Windows.Forms.ToolStripButton
        Me.tsiAllLevelOff = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsiAngleLine = New System.Windows.Forms.ToolStripButton
        Me.tsiHelp = New System.Windows.Forms.ToolStripButton
        Me.lblAngle = New System.Windows.Forms.Label
        Me.nudAngle = New System.Windows.Forms.NumericUpDown
        Me.btnAngle0 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkAllScale = New System.Windows.Forms.CheckBox
        Me.txtScaleX = New System.Windows.Forms.TextBox
        Me.txtScaleY = New System.Windows.Forms.TextBox
        Me.ToolStrip1.SuspendLayout()
        CType(Me.nudAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(34, 22)
        Me.ToolStripLabel1.Text = "Level:"
        '
        'tsiAllLevelOn
        '
        Me.tsiAllLevelOn.Image = CType(resources.GetObject("tsiAllLevelOn.Image"), System.Drawing.Image)
        Me.tsiAllLevelOn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsiAllLevelOn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsiAllLevelOn.Name = "tsiAllLevelOn"
        Me.tsiAllLevelOn.Size = New System.Drawing.Size(36, 22)
        Me.tsiAllLevelOn.Text = "ON"
        '
        'tsiAllLevelOff
        '
        Me.tsiAllLevelOff.Image = CType(resources.GetObject("tsiAllLevelOff.Image"), System.Drawing.Image)
        Me.tsiAllLevelOff.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsiAllLevelOff.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsiAllLevelOff.Name = "tsiAllLevelOff"
        Me.tsiAllLevelOff.Size = New System.Drawing.Size(42, 22)
        Me.tsiAllLevelOff.Text = "OFF"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.tsiAllLevelOn, Me.tsiAllLevelOff, Me.tsiAngleLine, Me.tsiHelp})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(184, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsiAngleLine
        '
        Me.tsiAngleLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsiAngleLine.Image = CType(resources.GetObject("tsiAngleLine.Image"), System.Drawing.Image)
        Me.tsiAngleLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsiAngleLine.Name = "tsiAngleLine"
        Me.tsiAngleLine.Size = New System.Drawing.Size(23, 22)
        Me.tsiAngleLine.Text = "線分の角度を取得"
        '
        'tsiHelp
        '
        Me.tsiHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsiHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsiHelp.Image = CType(resources.GetObject("tsiHelp.Image"), System.Drawing.Image)
        Me.tsiHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsiHelp.Name = "tsiHelp"
        Me.tsiHelp.Size = New System.Drawing.Size(23, 22)
        Me.tsiHelp.Text = "ヘルプ"
        '
        'lblAngle
        '
        Me.lblAngle.AutoSize = True
        Me.lblAngle.Location = New System.Drawing.Point(15, 35)
        Me.lblAngle.Name = "lblAngle"
        Me.lblAngle.Size = New System.Drawing.Size(31, 12)
        Me.lblAngle.TabIndex = 3
        Me.lblAngle.Text = "角度:"
        '
        'nudAngle
        '
        Me.nudAngle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudAngle.DecimalPlaces = 4
        Me.nudAngle.Increment = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudAngle.Location = New System.Drawing.Point(49, 32)
        Me.nudAngle.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.nudAngle.Minimum = New Decimal(New Integer() {15, 0, 0, -2147483648})
        Me.nudAngle.Name = "nudAngle"
        Me.nudAngle.Size = New System.Drawing.Size(80, 19)
        Me.nudAngle.TabIndex = 4
        '
        'btnAngle0
        '
        Me.btnAngle0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAngle0.Location = New System.Drawing.Point(132, 30)
        Me.btnAngle0.Name = "btnAngle0"
        Me.btnAngle0.Size = New System.Drawing.Size(45, 22)
        Me.btnAngle0.TabIndex = 5
        Me.btnAngle0.Text = "0度"
        Me.btnAngle0.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "X尺度:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Y尺度:"
        '
        'chkAllScale
        '
        Me.chkAllScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAllScale.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkAllScale.AutoSize = True
        Me.chkAllScale.Image = CType(resources.GetObject("chkAllScale.Image"), System.Drawing.Image)
        Me.chkAllScale.Location = New System.Drawing.Point(132, 62)
        Me.chkAllScale.Name = "chkAllScale"
        Me.chkAllScale.Size = New System.Drawing.Size(22, 22)
        Me.chkAllScale.TabIndex = 10
        Me.chkAllScale.UseVisualStyleBackColor = True
        '
        'txtScaleX
        '
        Me.txtScaleX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScaleX.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtScaleX.Location = New System.Drawing.Point(49, 53)
        Me.txtScaleX.Name = "txtScaleX"
        Me.txtScaleX.Size = New System.Drawing.Size(80, 19)
        Me.txtScaleX.TabIndex = 11
        Me.txtScaleX.Text = "0.000000"
        '
        'txtScaleY
        '
        Me.txtScaleY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScaleY.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtScaleY.Location = New System.Drawing.Point(49, 74)
        Me.txtScaleY.Name = "txtScaleY"
        Me.txtScaleY.Size = New System.Drawing.Size(80, 19)
        Me.txtScaleY.TabIndex = 12
        Me.txtScaleY.Text = "0.000000"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(184, 97)
        Me.Controls.Add(Me.txtScaleY)
        Me.Controls.Add(Me.txtScaleX)
        Me.Controls.Add(Me.chkAllScale)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAngle0)
        Me.Controls.Add(Me.nudAngle)
        Me.Controls.Add(Me.lblAngle)
        Me.Controls.Add(Me.ToolStrip1)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "MainLocation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = My.MySettings.Default.MainLocation
        Me.Name = "Main"
        Me.ShowInTaskbar = False
        Me.Text = "EasyTools"
        Me.TopMost = True
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.nudAngle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsiAllLevelOn As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsiAllLevelOff As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents lblAngle As System.Windows.Forms.Label
    Friend WithEvents nudAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents tsiHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAngle0 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkAllScale As System.Windows.Forms.CheckBox
    Friend WithEvents txtScaleX As System.Windows.Forms.TextBox
    Friend WithEvents txtScaleY As System.Windows.Forms.TextBox
    Friend WithEvents tsiAngleLine As System.Windows.Forms.ToolStripButton

End Class
