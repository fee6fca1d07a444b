<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCam
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCam))
        Me.PanelCam = New System.Windows.Forms.Panel()
        Me.picS = New System.Windows.Forms.PictureBox()
        Me.picH = New System.Windows.Forms.PictureBox()
        Me.picB = New System.Windows.Forms.PictureBox()
        Me.picT = New System.Windows.Forms.PictureBox()
        Me.picR = New System.Windows.Forms.PictureBox()
        Me.picL = New System.Windows.Forms.PictureBox()
        Me.picView = New System.Windows.Forms.PictureBox()
        Me.ToolStrip6 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tsbCamHA = New System.Windows.Forms.ToolStripButton()
        Me.tsbCamHD = New System.Windows.Forms.ToolStripButton()
        Me.tstbCamHeigth = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.tsbCamWA = New System.Windows.Forms.ToolStripButton()
        Me.tsbCamWD = New System.Windows.Forms.ToolStripButton()
        Me.tstbCamWidth = New System.Windows.Forms.ToolStripTextBox()
        Me.tsbExit = New System.Windows.Forms.ToolStripButton()
        Me.PanelCam.SuspendLayout()
        CType(Me.picS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip6.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCam
        '
        Me.PanelCam.Controls.Add(Me.picS)
        Me.PanelCam.Controls.Add(Me.picH)
        Me.PanelCam.Controls.Add(Me.picB)
        Me.PanelCam.Controls.Add(Me.picT)
        Me.PanelCam.Controls.Add(Me.picR)
        Me.PanelCam.Controls.Add(Me.picL)
        Me.PanelCam.Controls.Add(Me.picView)
        Me.PanelCam.Location = New System.Drawing.Point(5, 40)
        Me.PanelCam.Name = "PanelCam"
        Me.PanelCam.Size = New System.Drawing.Size(512, 384)
        Me.PanelCam.TabIndex = 142
        '
        'picS
        '
        Me.picS.Location = New System.Drawing.Point(201, 112)
        Me.picS.Name = "picS"
        Me.picS.Size = New System.Drawing.Size(16, 16)
        Me.picS.TabIndex = 12
        Me.picS.TabStop = False
        '
        'picH
        '
        Me.picH.Location = New System.Drawing.Point(177, 112)
        Me.picH.Name = "picH"
        Me.picH.Size = New System.Drawing.Size(16, 16)
        Me.picH.TabIndex = 11
        Me.picH.TabStop = False
        '
        'picB
        '
        Me.picB.Location = New System.Drawing.Point(181, 140)
        Me.picB.Name = "picB"
        Me.picB.Size = New System.Drawing.Size(16, 16)
        Me.picB.TabIndex = 10
        Me.picB.TabStop = False
        '
        'picT
        '
        Me.picT.Location = New System.Drawing.Point(181, 72)
        Me.picT.Name = "picT"
        Me.picT.Size = New System.Drawing.Size(16, 16)
        Me.picT.TabIndex = 9
        Me.picT.TabStop = False
        '
        'picR
        '
        Me.picR.Location = New System.Drawing.Point(225, 112)
        Me.picR.Name = "picR"
        Me.picR.Size = New System.Drawing.Size(16, 16)
        Me.picR.TabIndex = 8
        Me.picR.TabStop = False
        '
        'picL
        '
        Me.picL.Location = New System.Drawing.Point(149, 112)
        Me.picL.Name = "picL"
        Me.picL.Size = New System.Drawing.Size(16, 16)
        Me.picL.TabIndex = 7
        Me.picL.TabStop = False
        '
        'picView
        '
        Me.picView.Location = New System.Drawing.Point(0, 0)
        Me.picView.Name = "picView"
        Me.picView.Size = New System.Drawing.Size(512, 384)
        Me.picView.TabIndex = 0
        Me.picView.TabStop = False
        '
        'ToolStrip6
        '
        Me.ToolStrip6.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolStrip6.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip6.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator4, Me.ToolStripLabel1, Me.tsbCamHA, Me.tsbCamHD, Me.tstbCamHeigth, Me.ToolStripLabel2, Me.tsbCamWA, Me.tsbCamWD, Me.tstbCamWidth, Me.tsbExit})
        Me.ToolStrip6.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip6.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip6.Name = "ToolStrip6"
        Me.ToolStrip6.Padding = New System.Windows.Forms.Padding(4, 1, 1, 1)
        Me.ToolStrip6.Size = New System.Drawing.Size(519, 33)
        Me.ToolStrip6.TabIndex = 141
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 31)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(56, 28)
        Me.ToolStripLabel1.Text = "调整高度"
        '
        'tsbCamHA
        '
        Me.tsbCamHA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCamHA.Image = CType(resources.GetObject("tsbCamHA.Image"), System.Drawing.Image)
        Me.tsbCamHA.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCamHA.Name = "tsbCamHA"
        Me.tsbCamHA.Size = New System.Drawing.Size(28, 28)
        Me.tsbCamHA.Text = "对位框高度增加"
        Me.tsbCamHA.ToolTipText = "对位框高度放大"
        '
        'tsbCamHD
        '
        Me.tsbCamHD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCamHD.Image = CType(resources.GetObject("tsbCamHD.Image"), System.Drawing.Image)
        Me.tsbCamHD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCamHD.Name = "tsbCamHD"
        Me.tsbCamHD.Size = New System.Drawing.Size(28, 28)
        Me.tsbCamHD.Text = "对位框高度减少"
        Me.tsbCamHD.ToolTipText = "对位框高度缩小"
        '
        'tstbCamHeigth
        '
        Me.tstbCamHeigth.AutoSize = False
        Me.tstbCamHeigth.Name = "tstbCamHeigth"
        Me.tstbCamHeigth.Size = New System.Drawing.Size(68, 23)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(56, 28)
        Me.ToolStripLabel2.Text = "调整宽度"
        '
        'tsbCamWA
        '
        Me.tsbCamWA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCamWA.Image = CType(resources.GetObject("tsbCamWA.Image"), System.Drawing.Image)
        Me.tsbCamWA.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCamWA.Name = "tsbCamWA"
        Me.tsbCamWA.Size = New System.Drawing.Size(28, 28)
        Me.tsbCamWA.Text = "对位框宽度增加"
        Me.tsbCamWA.ToolTipText = "对位框宽度增加"
        '
        'tsbCamWD
        '
        Me.tsbCamWD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCamWD.Image = CType(resources.GetObject("tsbCamWD.Image"), System.Drawing.Image)
        Me.tsbCamWD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCamWD.Name = "tsbCamWD"
        Me.tsbCamWD.Size = New System.Drawing.Size(28, 28)
        Me.tsbCamWD.Text = "对位框宽度减少"
        Me.tsbCamWD.ToolTipText = "对位框宽度减少"
        '
        'tstbCamWidth
        '
        Me.tstbCamWidth.AutoSize = False
        Me.tstbCamWidth.Name = "tstbCamWidth"
        Me.tstbCamWidth.Size = New System.Drawing.Size(68, 23)
        '
        'tsbExit
        '
        Me.tsbExit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbExit.Image = CType(resources.GetObject("tsbExit.Image"), System.Drawing.Image)
        Me.tsbExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExit.Name = "tsbExit"
        Me.tsbExit.Size = New System.Drawing.Size(60, 28)
        Me.tsbExit.Text = "关闭"
        '
        'FormCam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 425)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelCam)
        Me.Controls.Add(Me.ToolStrip6)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormCam"
        Me.Text = "摄像头对位"
        Me.PanelCam.ResumeLayout(False)
        CType(Me.picS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip6.ResumeLayout(False)
        Me.ToolStrip6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelCam As System.Windows.Forms.Panel
    Friend WithEvents picS As System.Windows.Forms.PictureBox
    Friend WithEvents picH As System.Windows.Forms.PictureBox
    Friend WithEvents picB As System.Windows.Forms.PictureBox
    Friend WithEvents picT As System.Windows.Forms.PictureBox
    Friend WithEvents picR As System.Windows.Forms.PictureBox
    Friend WithEvents picL As System.Windows.Forms.PictureBox
    Friend WithEvents picView As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStrip6 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbCamHA As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCamHD As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbCamWA As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCamWD As System.Windows.Forms.ToolStripButton
    Friend WithEvents tstbCamHeigth As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tstbCamWidth As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tsbExit As System.Windows.Forms.ToolStripButton

End Class
