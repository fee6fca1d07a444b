<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ButtonOpenFile = New System.Windows.Forms.Button()
        Me.ButtonCalcMd5 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ComboBoxFileName = New System.Windows.Forms.ComboBox()
        Me.TextBoxMd5Value = New System.Windows.Forms.TextBox()
        Me.CheckBoxLCase = New System.Windows.Forms.CheckBox()
        Me.ButtonCopyMd5 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TimerProgOnce = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.LabelProg = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ButtonOpenFile
        '
        Me.ButtonOpenFile.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonOpenFile.Location = New System.Drawing.Point(16, 16)
        Me.ButtonOpenFile.Name = "ButtonOpenFile"
        Me.ButtonOpenFile.Size = New System.Drawing.Size(108, 24)
        Me.ButtonOpenFile.TabIndex = 0
        Me.ButtonOpenFile.Text = "选择文件"
        Me.ButtonOpenFile.UseVisualStyleBackColor = True
        '
        'ButtonCalcMd5
        '
        Me.ButtonCalcMd5.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonCalcMd5.Location = New System.Drawing.Point(16, 56)
        Me.ButtonCalcMd5.Name = "ButtonCalcMd5"
        Me.ButtonCalcMd5.Size = New System.Drawing.Size(108, 24)
        Me.ButtonCalcMd5.TabIndex = 1
        Me.ButtonCalcMd5.Text = "计算 MD5"
        Me.ButtonCalcMd5.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ComboBoxFileName
        '
        Me.ComboBoxFileName.AllowDrop = True
        Me.ComboBoxFileName.FormattingEnabled = True
        Me.ComboBoxFileName.Location = New System.Drawing.Point(140, 18)
        Me.ComboBoxFileName.Name = "ComboBoxFileName"
        Me.ComboBoxFileName.Size = New System.Drawing.Size(300, 20)
        Me.ComboBoxFileName.TabIndex = 2
        '
        'TextBoxMd5Value
        '
        Me.TextBoxMd5Value.Location = New System.Drawing.Point(140, 58)
        Me.TextBoxMd5Value.Name = "TextBoxMd5Value"
        Me.TextBoxMd5Value.ReadOnly = True
        Me.TextBoxMd5Value.Size = New System.Drawing.Size(300, 21)
        Me.TextBoxMd5Value.TabIndex = 3
        '
        'CheckBoxLCase
        '
        Me.CheckBoxLCase.AutoSize = True
        Me.CheckBoxLCase.Location = New System.Drawing.Point(140, 96)
        Me.CheckBoxLCase.Name = "CheckBoxLCase"
        Me.CheckBoxLCase.Size = New System.Drawing.Size(108, 16)
        Me.CheckBoxLCase.TabIndex = 5
        Me.CheckBoxLCase.Text = "显示为小写字母"
        Me.CheckBoxLCase.UseVisualStyleBackColor = True
        Me.CheckBoxLCase.Visible = False
        '
        'ButtonCopyMd5
        '
        Me.ButtonCopyMd5.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonCopyMd5.Location = New System.Drawing.Point(16, 92)
        Me.ButtonCopyMd5.Name = "ButtonCopyMd5"
        Me.ButtonCopyMd5.Size = New System.Drawing.Size(108, 24)
        Me.ButtonCopyMd5.TabIndex = 1
        Me.ButtonCopyMd5.Text = "复制 MD5"
        Me.ButtonCopyMd5.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(16, 128)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(424, 21)
        Me.ProgressBar1.TabIndex = 20
        '
        'TimerProgOnce
        '
        Me.TimerProgOnce.Interval = 100
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        '
        'LabelProg
        '
        Me.LabelProg.AutoSize = True
        Me.LabelProg.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelProg.Location = New System.Drawing.Point(404, 108)
        Me.LabelProg.Name = "LabelProg"
        Me.LabelProg.Size = New System.Drawing.Size(21, 14)
        Me.LabelProg.TabIndex = 21
        Me.LabelProg.Text = "0s"
        Me.LabelProg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Form1
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(461, 164)
        Me.Controls.Add(Me.LabelProg)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.CheckBoxLCase)
        Me.Controls.Add(Me.TextBoxMd5Value)
        Me.Controls.Add(Me.ComboBoxFileName)
        Me.Controls.Add(Me.ButtonCopyMd5)
        Me.Controls.Add(Me.ButtonCalcMd5)
        Me.Controls.Add(Me.ButtonOpenFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "计算文件 MD5"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonOpenFile As System.Windows.Forms.Button
    Friend WithEvents ButtonCalcMd5 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ComboBoxFileName As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxMd5Value As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxLCase As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonCopyMd5 As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TimerProgOnce As System.Windows.Forms.Timer
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents LabelProg As System.Windows.Forms.Label
End Class
