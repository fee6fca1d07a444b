<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMes
    Inherits System.Windows.Forms.Form

    'Form großes,überschreibt den Löschvorgang,um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMes))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageHander = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.ButtonStatsOkCid = New System.Windows.Forms.Button()
        Me.txtQty = New System.Windows.Forms.TextBox()
        Me.lbFwFile = New System.Windows.Forms.Label()
        Me.txtFwFile = New System.Windows.Forms.TextBox()
        Me.lbFwMd5 = New System.Windows.Forms.Label()
        Me.txtMd5 = New System.Windows.Forms.TextBox()
        Me.LabelOkQty = New System.Windows.Forms.Label()
        Me.lbFwPath = New System.Windows.Forms.Label()
        Me.txtOkQty = New System.Windows.Forms.TextBox()
        Me.txtFwPath = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonAuth = New System.Windows.Forms.Button()
        Me.ButtonPrint = New System.Windows.Forms.Button()
        Me.ButtonCheckDid = New System.Windows.Forms.Button()
        Me.ButtonDownload = New System.Windows.Forms.Button()
        Me.ComboBoxWo = New System.Windows.Forms.ComboBox()
        Me.ComboBoxUid = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDid = New System.Windows.Forms.TextBox()
        Me.txtPwd = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPageMes = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rbDownloadBinFileExt1 = New System.Windows.Forms.RadioButton()
        Me.rbDownloadBinFileExt0 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonReprint1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonReprint0 = New System.Windows.Forms.RadioButton()
        Me.cbxUrl = New System.Windows.Forms.ComboBox()
        Me.ComboBoxStation = New System.Windows.Forms.ComboBox()
        Me.ButtonReprint = New System.Windows.Forms.Button()
        Me.CheckBoxMustPrint = New System.Windows.Forms.CheckBox()
        Me.ckDonwloadBinFile = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDontNeedStopProgram = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDontSelectDevice = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCacheImage = New System.Windows.Forms.CheckBox()
        Me.txtDidReprint = New System.Windows.Forms.TextBox()
        Me.CheckBoxSettingByEng = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CheckBoxProgramByOp = New System.Windows.Forms.CheckBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.CheckBoxMustRequest = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemDeleteThisItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPageHander.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPageMes.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOk)
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 56)
        Me.Panel1.Size = New System.Drawing.Size(738, 602)
        Me.Panel1.TabIndex = 2
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(615, 558)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(112, 28)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "取  消"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonOk.Location = New System.Drawing.Point(484, 558)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(112, 28)
        Me.ButtonOk.TabIndex = 2
        Me.ButtonOk.Text = "确  定"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageHander)
        Me.TabControl1.Controls.Add(Me.TabPageMes)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(3, 3, 3, 32)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(16, 8)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(730, 542)
        Me.TabControl1.TabIndex = 0
        '
        'TabPageHander
        '
        Me.TabPageHander.Controls.Add(Me.GroupBox2)
        Me.TabPageHander.Controls.Add(Me.GroupBox1)
        Me.TabPageHander.Location = New System.Drawing.Point(4, 36)
        Me.TabPageHander.Name = "TabPageHander"
        Me.TabPageHander.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageHander.Size = New System.Drawing.Size(722, 502)
        Me.TabPageHander.TabIndex = 0
        Me.TabPageHander.Text = "扫码"
        Me.TabPageHander.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.ButtonStatsOkCid)
        Me.GroupBox2.Controls.Add(Me.txtQty)
        Me.GroupBox2.Controls.Add(Me.lbFwFile)
        Me.GroupBox2.Controls.Add(Me.txtFwFile)
        Me.GroupBox2.Controls.Add(Me.lbFwMd5)
        Me.GroupBox2.Controls.Add(Me.txtMd5)
        Me.GroupBox2.Controls.Add(Me.LabelOkQty)
        Me.GroupBox2.Controls.Add(Me.lbFwPath)
        Me.GroupBox2.Controls.Add(Me.txtOkQty)
        Me.GroupBox2.Controls.Add(Me.txtFwPath)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 208)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(700, 284)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "工单信息"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(16, 224)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(112, 16)
        Me.Label30.TabIndex = 26
        Me.Label30.Text = "目标数量(QTY)"
        '
        'ButtonStatsOkCid
        '
        Me.ButtonStatsOkCid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonStatsOkCid.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonStatsOkCid.Location = New System.Drawing.Point(360, 246)
        Me.ButtonStatsOkCid.Name = "ButtonStatsOkCid"
        Me.ButtonStatsOkCid.Size = New System.Drawing.Size(152, 28)
        Me.ButtonStatsOkCid.TabIndex = 2
        Me.ButtonStatsOkCid.Text = "统 计 数 量"
        Me.ButtonStatsOkCid.UseVisualStyleBackColor = True
        '
        'txtQty
        '
        Me.txtQty.Location = New System.Drawing.Point(16, 248)
        Me.txtQty.Name = "txtQty"
        Me.txtQty.ReadOnly = True
        Me.txtQty.Size = New System.Drawing.Size(152, 26)
        Me.txtQty.TabIndex = 25
        '
        'lbFwFile
        '
        Me.lbFwFile.AutoSize = True
        Me.lbFwFile.Location = New System.Drawing.Point(16, 92)
        Me.lbFwFile.Name = "lbFwFile"
        Me.lbFwFile.Size = New System.Drawing.Size(136, 16)
        Me.lbFwFile.TabIndex = 24
        Me.lbFwFile.Text = "镜像名称(FwFile)"
        '
        'txtFwFile
        '
        Me.txtFwFile.Location = New System.Drawing.Point(16, 116)
        Me.txtFwFile.Name = "txtFwFile"
        Me.txtFwFile.ReadOnly = True
        Me.txtFwFile.Size = New System.Drawing.Size(668, 26)
        Me.txtFwFile.TabIndex = 23
        '
        'lbFwMd5
        '
        Me.lbFwMd5.AutoSize = True
        Me.lbFwMd5.Location = New System.Drawing.Point(16, 160)
        Me.lbFwMd5.Name = "lbFwMd5"
        Me.lbFwMd5.Size = New System.Drawing.Size(104, 16)
        Me.lbFwMd5.TabIndex = 22
        Me.lbFwMd5.Text = "镜像MD5(MD5)"
        '
        'txtMd5
        '
        Me.txtMd5.Location = New System.Drawing.Point(16, 184)
        Me.txtMd5.Name = "txtMd5"
        Me.txtMd5.ReadOnly = True
        Me.txtMd5.Size = New System.Drawing.Size(668, 26)
        Me.txtMd5.TabIndex = 21
        '
        'LabelOkQty
        '
        Me.LabelOkQty.AutoSize = True
        Me.LabelOkQty.Location = New System.Drawing.Point(188, 224)
        Me.LabelOkQty.Name = "LabelOkQty"
        Me.LabelOkQty.Size = New System.Drawing.Size(160, 16)
        Me.LabelOkQty.TabIndex = 10
        Me.LabelOkQty.Text = "当前良品数量(OKQTY)"
        '
        'lbFwPath
        '
        Me.lbFwPath.AutoSize = True
        Me.lbFwPath.Location = New System.Drawing.Point(16, 28)
        Me.lbFwPath.Name = "lbFwPath"
        Me.lbFwPath.Size = New System.Drawing.Size(136, 16)
        Me.lbFwPath.TabIndex = 16
        Me.lbFwPath.Text = "镜像地址(FwPath)"
        '
        'txtOkQty
        '
        Me.txtOkQty.Enabled = False
        Me.txtOkQty.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtOkQty.Location = New System.Drawing.Point(188, 248)
        Me.txtOkQty.MaxLength = 6
        Me.txtOkQty.Name = "txtOkQty"
        Me.txtOkQty.Size = New System.Drawing.Size(152, 26)
        Me.txtOkQty.TabIndex = 9
        '
        'txtFwPath
        '
        Me.txtFwPath.Location = New System.Drawing.Point(16, 52)
        Me.txtFwPath.Name = "txtFwPath"
        Me.txtFwPath.ReadOnly = True
        Me.txtFwPath.Size = New System.Drawing.Size(668, 26)
        Me.txtFwPath.TabIndex = 15
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonAuth)
        Me.GroupBox1.Controls.Add(Me.ButtonPrint)
        Me.GroupBox1.Controls.Add(Me.ButtonCheckDid)
        Me.GroupBox1.Controls.Add(Me.ButtonDownload)
        Me.GroupBox1.Controls.Add(Me.ComboBoxWo)
        Me.GroupBox1.Controls.Add(Me.ComboBoxUid)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtDid)
        Me.GroupBox1.Controls.Add(Me.txtPwd)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 20)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(700, 164)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "申请工单"
        '
        'ButtonAuth
        '
        Me.ButtonAuth.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAuth.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonAuth.Location = New System.Drawing.Point(360, 104)
        Me.ButtonAuth.Name = "ButtonAuth"
        Me.ButtonAuth.Size = New System.Drawing.Size(152, 40)
        Me.ButtonAuth.TabIndex = 32
        Me.ButtonAuth.Text = "权 限 验 证"
        Me.ButtonAuth.UseVisualStyleBackColor = True
        '
        'ButtonPrint
        '
        Me.ButtonPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonPrint.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonPrint.Location = New System.Drawing.Point(532, 104)
        Me.ButtonPrint.Name = "ButtonPrint"
        Me.ButtonPrint.Size = New System.Drawing.Size(152, 40)
        Me.ButtonPrint.TabIndex = 31
        Me.ButtonPrint.Text = "打 印 标 签"
        Me.ButtonPrint.UseVisualStyleBackColor = True
        '
        'ButtonCheckDid
        '
        Me.ButtonCheckDid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCheckDid.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonCheckDid.Location = New System.Drawing.Point(16, 104)
        Me.ButtonCheckDid.Name = "ButtonCheckDid"
        Me.ButtonCheckDid.Size = New System.Drawing.Size(152, 40)
        Me.ButtonCheckDid.TabIndex = 29
        Me.ButtonCheckDid.Text = "验 证 物 料"
        Me.ButtonCheckDid.UseVisualStyleBackColor = True
        '
        'ButtonDownload
        '
        Me.ButtonDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDownload.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonDownload.Location = New System.Drawing.Point(188, 104)
        Me.ButtonDownload.Name = "ButtonDownload"
        Me.ButtonDownload.Size = New System.Drawing.Size(152, 40)
        Me.ButtonDownload.TabIndex = 30
        Me.ButtonDownload.Text = "下 载 镜 像"
        Me.ButtonDownload.UseVisualStyleBackColor = True
        '
        'ComboBoxWo
        '
        Me.ComboBoxWo.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBoxWo.FormattingEnabled = True
        Me.ComboBoxWo.Location = New System.Drawing.Point(360, 57)
        Me.ComboBoxWo.Name = "ComboBoxWo"
        Me.ComboBoxWo.Size = New System.Drawing.Size(152, 24)
        Me.ComboBoxWo.TabIndex = 28
        '
        'ComboBoxUid
        '
        Me.ComboBoxUid.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBoxUid.FormattingEnabled = True
        Me.ComboBoxUid.Location = New System.Drawing.Point(16, 56)
        Me.ComboBoxUid.Name = "ComboBoxUid"
        Me.ComboBoxUid.Size = New System.Drawing.Size(152, 24)
        Me.ComboBoxUid.TabIndex = 27
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(532, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "物料号(DID)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "工号(UID)"
        '
        'txtDid
        '
        Me.txtDid.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtDid.Location = New System.Drawing.Point(532, 56)
        Me.txtDid.Name = "txtDid"
        Me.txtDid.Size = New System.Drawing.Size(152, 26)
        Me.txtDid.TabIndex = 9
        '
        'txtPwd
        '
        Me.txtPwd.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPwd.Location = New System.Drawing.Point(188, 56)
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd.Size = New System.Drawing.Size(152, 26)
        Me.txtPwd.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(360, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "工单号(WO)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(188, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "密码(PWD)"
        '
        'TabPageMes
        '
        Me.TabPageMes.Controls.Add(Me.Panel2)
        Me.TabPageMes.Controls.Add(Me.RadioButtonReprint1)
        Me.TabPageMes.Controls.Add(Me.RadioButtonReprint0)
        Me.TabPageMes.Controls.Add(Me.cbxUrl)
        Me.TabPageMes.Controls.Add(Me.ComboBoxStation)
        Me.TabPageMes.Controls.Add(Me.ButtonReprint)
        Me.TabPageMes.Controls.Add(Me.CheckBoxMustPrint)
        Me.TabPageMes.Controls.Add(Me.ckDonwloadBinFile)
        Me.TabPageMes.Controls.Add(Me.CheckBoxDontNeedStopProgram)
        Me.TabPageMes.Controls.Add(Me.CheckBoxDontSelectDevice)
        Me.TabPageMes.Controls.Add(Me.CheckBoxCacheImage)
        Me.TabPageMes.Controls.Add(Me.txtDidReprint)
        Me.TabPageMes.Controls.Add(Me.CheckBoxSettingByEng)
        Me.TabPageMes.Controls.Add(Me.Label5)
        Me.TabPageMes.Controls.Add(Me.CheckBoxProgramByOp)
        Me.TabPageMes.Controls.Add(Me.Label32)
        Me.TabPageMes.Controls.Add(Me.CheckBoxMustRequest)
        Me.TabPageMes.Controls.Add(Me.Label12)
        Me.TabPageMes.Location = New System.Drawing.Point(4, 36)
        Me.TabPageMes.Name = "TabPageMes"
        Me.TabPageMes.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageMes.Size = New System.Drawing.Size(722, 502)
        Me.TabPageMes.TabIndex = 1
        Me.TabPageMes.Text = "选项"
        Me.TabPageMes.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rbDownloadBinFileExt1)
        Me.Panel2.Controls.Add(Me.rbDownloadBinFileExt0)
        Me.Panel2.Location = New System.Drawing.Point(37, 383)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(402, 41)
        Me.Panel2.TabIndex = 40
        '
        'rbDownloadBinFileExt1
        '
        Me.rbDownloadBinFileExt1.AutoSize = True
        Me.rbDownloadBinFileExt1.Location = New System.Drawing.Point(118, 3)
        Me.rbDownloadBinFileExt1.Name = "rbDownloadBinFileExt1"
        Me.rbDownloadBinFileExt1.Size = New System.Drawing.Size(58, 20)
        Me.rbDownloadBinFileExt1.TabIndex = 0
        Me.rbDownloadBinFileExt1.Text = ".bin"
        Me.ToolTip1.SetToolTip(Me.rbDownloadBinFileExt1, "文件扩展名 *.bin")
        Me.rbDownloadBinFileExt1.UseVisualStyleBackColor = True
        '
        'rbDownloadBinFileExt0
        '
        Me.rbDownloadBinFileExt0.AutoSize = True
        Me.rbDownloadBinFileExt0.Checked = True
        Me.rbDownloadBinFileExt0.Location = New System.Drawing.Point(3, 3)
        Me.rbDownloadBinFileExt0.Name = "rbDownloadBinFileExt0"
        Me.rbDownloadBinFileExt0.Size = New System.Drawing.Size(58, 20)
        Me.rbDownloadBinFileExt0.TabIndex = 0
        Me.rbDownloadBinFileExt0.TabStop = True
        Me.rbDownloadBinFileExt0.Text = ".img"
        Me.ToolTip1.SetToolTip(Me.rbDownloadBinFileExt0, "文件扩展名 *.img")
        Me.rbDownloadBinFileExt0.UseVisualStyleBackColor = True
        '
        'RadioButtonReprint1
        '
        Me.RadioButtonReprint1.AutoSize = True
        Me.RadioButtonReprint1.Checked = True
        Me.RadioButtonReprint1.Location = New System.Drawing.Point(552, 176)
        Me.RadioButtonReprint1.Name = "RadioButtonReprint1"
        Me.RadioButtonReprint1.Size = New System.Drawing.Size(154, 20)
        Me.RadioButtonReprint1.TabIndex = 39
        Me.RadioButtonReprint1.TabStop = True
        Me.RadioButtonReprint1.Text = "打印机或其他原因"
        Me.RadioButtonReprint1.UseVisualStyleBackColor = True
        '
        'RadioButtonReprint0
        '
        Me.RadioButtonReprint0.AutoSize = True
        Me.RadioButtonReprint0.Location = New System.Drawing.Point(552, 152)
        Me.RadioButtonReprint0.Name = "RadioButtonReprint0"
        Me.RadioButtonReprint0.Size = New System.Drawing.Size(154, 20)
        Me.RadioButtonReprint0.TabIndex = 39
        Me.RadioButtonReprint0.Text = "网络原因需要补打"
        Me.RadioButtonReprint0.UseVisualStyleBackColor = True
        '
        'cbxUrl
        '
        Me.cbxUrl.FormattingEnabled = True
        Me.cbxUrl.Items.AddRange(New Object() {"http://203.0.113.61/API5/api.ashx?", "http://203.0.113.15/smtapi5/api.ashx?", "http://203.0.113.92/smtapi5/api.ashx?"})
        Me.cbxUrl.Location = New System.Drawing.Point(24, 49)
        Me.cbxUrl.Name = "cbxUrl"
        Me.cbxUrl.Size = New System.Drawing.Size(500, 24)
        Me.cbxUrl.TabIndex = 38
        Me.cbxUrl.Text = "http://203.0.113.61/API5/api.ashx?"
        '
        'ComboBoxStation
        '
        Me.ComboBoxStation.FormattingEnabled = True
        Me.ComboBoxStation.Items.AddRange(New Object() {"Burn001", "Burn002", "Burn003", "Burn004", "Burn005", "Burn006", "Burn007", "Burn008", "Burn009"})
        Me.ComboBoxStation.Location = New System.Drawing.Point(548, 49)
        Me.ComboBoxStation.Name = "ComboBoxStation"
        Me.ComboBoxStation.Size = New System.Drawing.Size(152, 24)
        Me.ComboBoxStation.TabIndex = 38
        Me.ComboBoxStation.Text = "Burn001"
        '
        'ButtonReprint
        '
        Me.ButtonReprint.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonReprint.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonReprint.Location = New System.Drawing.Point(549, 203)
        Me.ButtonReprint.Name = "ButtonReprint"
        Me.ButtonReprint.Size = New System.Drawing.Size(152, 40)
        Me.ButtonReprint.TabIndex = 31
        Me.ButtonReprint.Text = "补打标签"
        Me.ButtonReprint.UseVisualStyleBackColor = True
        '
        'CheckBoxMustPrint
        '
        Me.CheckBoxMustPrint.AutoSize = True
        Me.CheckBoxMustPrint.Enabled = False
        Me.CheckBoxMustPrint.Location = New System.Drawing.Point(24, 140)
        Me.CheckBoxMustPrint.Name = "CheckBoxMustPrint"
        Me.CheckBoxMustPrint.Size = New System.Drawing.Size(123, 20)
        Me.CheckBoxMustPrint.TabIndex = 37
        Me.CheckBoxMustPrint.Text = "必须打印标签"
        Me.CheckBoxMustPrint.UseVisualStyleBackColor = True
        '
        'ckDonwloadBinFile
        '
        Me.ckDonwloadBinFile.AutoSize = True
        Me.ckDonwloadBinFile.Location = New System.Drawing.Point(24, 357)
        Me.ckDonwloadBinFile.Name = "ckDonwloadBinFile"
        Me.ckDonwloadBinFile.Size = New System.Drawing.Size(435, 20)
        Me.ckDonwloadBinFile.TabIndex = 36
        Me.ckDonwloadBinFile.Text = "只下载与打开文件（不自动选型、更新选型与算法设置）*"
        Me.ToolTip1.SetToolTip(Me.ckDonwloadBinFile, "只下载与打开文件（不自动选型、更新选型与算法设置，特别注意：根据MES配置的文件扩展名选择 .img 或者 .bin")
        Me.ckDonwloadBinFile.UseVisualStyleBackColor = True
        '
        'CheckBoxDontNeedStopProgram
        '
        Me.CheckBoxDontNeedStopProgram.AutoSize = True
        Me.CheckBoxDontNeedStopProgram.Enabled = False
        Me.CheckBoxDontNeedStopProgram.Location = New System.Drawing.Point(24, 320)
        Me.CheckBoxDontNeedStopProgram.Name = "CheckBoxDontNeedStopProgram"
        Me.CheckBoxDontNeedStopProgram.Size = New System.Drawing.Size(315, 20)
        Me.CheckBoxDontNeedStopProgram.TabIndex = 36
        Me.CheckBoxDontNeedStopProgram.Text = "相同镜像无需停止编程即可进行物料验证"
        Me.CheckBoxDontNeedStopProgram.UseVisualStyleBackColor = True
        '
        'CheckBoxDontSelectDevice
        '
        Me.CheckBoxDontSelectDevice.AutoSize = True
        Me.CheckBoxDontSelectDevice.Enabled = False
        Me.CheckBoxDontSelectDevice.Location = New System.Drawing.Point(24, 284)
        Me.CheckBoxDontSelectDevice.Name = "CheckBoxDontSelectDevice"
        Me.CheckBoxDontSelectDevice.Size = New System.Drawing.Size(363, 20)
        Me.CheckBoxDontSelectDevice.TabIndex = 36
        Me.CheckBoxDontSelectDevice.Text = "打开镜像后不自动选型，仅更新选项和算法设置"
        Me.CheckBoxDontSelectDevice.UseVisualStyleBackColor = True
        '
        'CheckBoxCacheImage
        '
        Me.CheckBoxCacheImage.AutoSize = True
        Me.CheckBoxCacheImage.Enabled = False
        Me.CheckBoxCacheImage.Location = New System.Drawing.Point(24, 248)
        Me.CheckBoxCacheImage.Name = "CheckBoxCacheImage"
        Me.CheckBoxCacheImage.Size = New System.Drawing.Size(139, 20)
        Me.CheckBoxCacheImage.TabIndex = 36
        Me.CheckBoxCacheImage.Text = "缓存镜像到本地"
        Me.CheckBoxCacheImage.UseVisualStyleBackColor = True
        '
        'txtDidReprint
        '
        Me.txtDidReprint.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtDidReprint.Location = New System.Drawing.Point(548, 120)
        Me.txtDidReprint.Name = "txtDidReprint"
        Me.txtDidReprint.Size = New System.Drawing.Size(152, 26)
        Me.txtDidReprint.TabIndex = 9
        '
        'CheckBoxSettingByEng
        '
        Me.CheckBoxSettingByEng.AutoSize = True
        Me.CheckBoxSettingByEng.Enabled = False
        Me.CheckBoxSettingByEng.Location = New System.Drawing.Point(24, 212)
        Me.CheckBoxSettingByEng.Name = "CheckBoxSettingByEng"
        Me.CheckBoxSettingByEng.Size = New System.Drawing.Size(187, 20)
        Me.CheckBoxSettingByEng.TabIndex = 36
        Me.CheckBoxSettingByEng.Text = "只允许工程师修改设置"
        Me.CheckBoxSettingByEng.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(548, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "物料号(DID)"
        '
        'CheckBoxProgramByOp
        '
        Me.CheckBoxProgramByOp.AutoSize = True
        Me.CheckBoxProgramByOp.Enabled = False
        Me.CheckBoxProgramByOp.Location = New System.Drawing.Point(24, 176)
        Me.CheckBoxProgramByOp.Name = "CheckBoxProgramByOp"
        Me.CheckBoxProgramByOp.Size = New System.Drawing.Size(187, 20)
        Me.CheckBoxProgramByOp.TabIndex = 35
        Me.CheckBoxProgramByOp.Text = "只允许操作员进行烧录"
        Me.CheckBoxProgramByOp.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(544, 24)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(88, 16)
        Me.Label32.TabIndex = 33
        Me.Label32.Text = "自动机编号"
        '
        'CheckBoxMustRequest
        '
        Me.CheckBoxMustRequest.AutoSize = True
        Me.CheckBoxMustRequest.Enabled = False
        Me.CheckBoxMustRequest.Location = New System.Drawing.Point(24, 104)
        Me.CheckBoxMustRequest.Name = "CheckBoxMustRequest"
        Me.CheckBoxMustRequest.Size = New System.Drawing.Size(123, 20)
        Me.CheckBoxMustRequest.TabIndex = 27
        Me.CheckBoxMustRequest.Text = "必须验证物料"
        Me.CheckBoxMustRequest.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(28, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(96, 16)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "MES传入地址"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'SerialPort1
        '
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemDeleteThisItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(181, 48)
        Me.ContextMenuStrip1.Text = "删除当前条目..."
        '
        'ToolStripMenuItemDeleteThisItem
        '
        Me.ToolStripMenuItemDeleteThisItem.Name = "ToolStripMenuItemDeleteThisItem"
        Me.ToolStripMenuItemDeleteThisItem.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItemDeleteThisItem.Text = "删除当前条目..."
        '
        'FormMes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(738, 602)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormMes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "远程通信"
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageHander.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPageMes.ResumeLayout(False)
        Me.TabPageMes.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOk As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPageHander As TabPage
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label30 As Label
    Friend WithEvents txtQty As TextBox
    Friend WithEvents lbFwFile As Label
    Friend WithEvents txtFwFile As TextBox
    Friend WithEvents lbFwMd5 As Label
    Friend WithEvents txtMd5 As TextBox
    Friend WithEvents lbFwPath As Label
    Friend WithEvents txtFwPath As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtPwd As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TabPageMes As TabPage
    Friend WithEvents Label32 As Label
    Friend WithEvents CheckBoxMustRequest As CheckBox
    Friend WithEvents Label12 As Label
    Friend WithEvents txtDid As TextBox
    Friend WithEvents ComboBoxWo As ComboBox
    Friend WithEvents ComboBoxUid As ComboBox
    Friend WithEvents CheckBoxSettingByEng As CheckBox
    Friend WithEvents CheckBoxProgramByOp As CheckBox
    Friend WithEvents ComboBoxStation As ComboBox
    Friend WithEvents CheckBoxMustPrint As CheckBox
    Friend WithEvents ButtonCheckDid As Button
    Friend WithEvents ButtonDownload As Button
    Friend WithEvents ButtonAuth As Button
    Friend WithEvents ButtonPrint As Button
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents CheckBoxCacheImage As CheckBox
    Friend WithEvents ButtonReprint As Button
    Friend WithEvents txtDidReprint As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents SerialPort1 As IO.Ports.SerialPort
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents CheckBoxDontSelectDevice As CheckBox
    Friend WithEvents LabelOkQty As Label
    Friend WithEvents txtOkQty As TextBox
    Friend WithEvents RadioButtonReprint1 As RadioButton
    Friend WithEvents RadioButtonReprint0 As RadioButton
    Friend WithEvents CheckBoxDontNeedStopProgram As CheckBox
    Friend WithEvents ButtonStatsOkCid As Button
    Friend WithEvents cbxUrl As ComboBox
    Friend WithEvents ckDonwloadBinFile As CheckBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents rbDownloadBinFileExt1 As RadioButton
    Friend WithEvents rbDownloadBinFileExt0 As RadioButton
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItemDeleteThisItem As ToolStripMenuItem
End Class
