Imports System.Collections.Generic
Imports System.IO
Imports Mes
Imports UP2013Module

''' <summary>
''' xUnit makes a new instance for each test, so the constructor's cleanup and Dispose bracket every
''' test; the files sit in UpAutoIni and Up848ProLog at the drive root, where ModuleDLL.MesIniFile
''' also looks when program and tests share a drive.
''' </summary>
Public Class FormMesTests
    Implements IDisposable

    Private Shared ReadOnly Root As String = Directory.GetDirectoryRoot(AppDomain.CurrentDomain.BaseDirectory)
    Private Shared ReadOnly IniDir As String = Path.Combine(Root, "UpAutoIni")
    Private Shared ReadOnly LogDir As String = Path.Combine(Root, "Up848ProLog")
    Private Shared ReadOnly MesIni As String = Path.Combine(IniDir, "Mes.ini")
    Private Shared ReadOnly MesRecIni As String = Path.Combine(IniDir, "MesRec.ini")
    ''' <summary>
    ''' Nothing listens on port 1; these tests only check that this address is shown and saved.
    ''' </summary>
    Private Const TestUrl As String = "http://127.0.0.1:1/api.ashx?"
    Private mForm As FormMes

    Public Sub New()
        Directory.CreateDirectory(IniDir)
        Directory.CreateDirectory(LogDir)
        ' Each test starts with no saved settings and no UID or work-order history; File.Delete
        ' ignores a file that is not there.
        For Each fn As String In {MesIni, MesRecIni}
            File.Delete(fn)
        Next
        ' The prefix covers the input logs for W1 and D1 and also the OKQTY and REPET result files
        ' that CountOkCidsFromTodaysAndYesterdaysLogs writes, since their names start the same
        ' way.
        For Each fn As String In Directory.GetFiles(LogDir, "Up848ProLog CID W1 D1 *")
            File.Delete(fn)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mForm IsNot Nothing Then mForm.Dispose()
    End Sub

    ''' <summary>
    ''' The host's settings as SaveMesIni keeps them: a user, a work order W1 of 2 pieces with DID D1,
    ''' and the MES address of the stand-in.
    ''' </summary>
    Private Shared Sub SaveHostSettings()
        ' OkQty 2 is expected back in txtQty, and FwFile fw//.bin is expected back as plain fw in
        ' txtFwFile.
        Dim m As New ModuleDLL.gMesStructure With {.Uid = "U1", .Wo = "W1", .Did = "D1", .Url = TestUrl, .Station = "Burn002", .OkQty = 2, .FwFile = "fw//.bin"}
        ModuleDLL.SaveMesIni(m)
    End Sub

    Private Function Opened() As FormMes
        mForm = ShowFormMes()
        Return mForm
    End Function

    <Fact>
    Public Sub OpenShowsTheSavedSettingsAndTheLastTwentyUidsAndWos()
        SaveHostSettings()
        ' Twenty UIDs and twenty work orders, numbered 0 to 19 after the version line; the lists
        ' must hold all of them in file order, while the selected texts come from Mes.ini.
        Dim lines As New List(Of String) From {"MesRecIni=Ver1.0"}
        For i As Integer = 0 To 19
            lines.Add("UID" & i & "=user" & i)
        Next
        For i As Integer = 0 To 19
            lines.Add("Wo" & i & "=order" & i)
        Next
        File.WriteAllLines(MesRecIni, lines)

        Dim frm As FormMes = Opened()
        Assert.Equal(20, frm.ComboBoxUid.Items.Count)
        Assert.Equal("user0", frm.ComboBoxUid.Items(0))
        Assert.Equal("order19", frm.ComboBoxWo.Items(19))
        Assert.Equal("U1", frm.ComboBoxUid.Text)
        Assert.Equal("W1", frm.ComboBoxWo.Text)
        Assert.Equal("Burn002", frm.ComboBoxStation.Text)
        Assert.Equal("fw", frm.txtFwFile.Text)
        Assert.Equal("2", frm.txtQty.Text)
        ' 8 is the sum of the good counts 3 and 5 that ShowFormMes passes, not the saved OkQty of
        ' 2.
        Assert.Equal("8", frm.txtOkQty.Text)
        Assert.Equal(TestUrl, frm.cbxUrl.Text)
        Assert.Equal(4, frm.cbxUrl.Items.Count)
        ' WinForms reports Visible as false for a control on a tab page that is not shown, so the
        ' Mes tab is selected first.
        frm.TabControl1.SelectedTab = frm.TabPageMes
        Assert.True(frm.CheckBoxDontSelectDevice.Visible)
        Assert.False(frm.CheckBoxMustRequest.Enabled)
    End Sub

    <Fact>
    Public Sub OkSavesTheSettingsAndHistoryAndCancelSavesNothing()
        SaveHostSettings()
        Dim frm As FormMes = Opened()
        frm.ComboBoxUid.Text = "U2"
        frm.txtPwd.Text = "secret"
        frm.ComboBoxWo.Text = "W2"
        ' Cancel after edits: Ok stays false, no history file appears and Mes.ini still holds U1.
        frm.ButtonCancel.PerformClick()
        Assert.False(frm.Ok)
        Assert.False(File.Exists(MesRecIni))
        Dim saved As New ModuleDLL.gMesStructure
        ModuleDLL.ReadMesIni(saved)
        Assert.Equal("U1", saved.Uid)

        frm = Opened()
        frm.ComboBoxUid.Text = "U2"
        frm.txtPwd.Text = "secret"
        frm.ComboBoxWo.Text = "W2"
        frm.ButtonOk.PerformClick()
        Assert.True(frm.Ok)
        ModuleDLL.ReadMesIni(saved)
        ' The password is saved as this 32-hex-digit value, not as the typed text.
        Assert.Equal({"U2", "W2", "5EBE2294ECD0E0F08EAB7690D2A6EE69", TestUrl}, {saved.Uid, saved.Wo, saved.Pwd, saved.Url})
        Dim rec() As String = File.ReadAllLines(MesRecIni)
        Assert.Equal({"MesRecIni=Ver1.0", "UID0=U2"}, rec.Take(2))
        Assert.Contains("Wo0=W2", rec)

        ' The saved password is shown as its hash, and OK keeps it.
        frm = Opened()
        frm.ButtonOk.PerformClick()
        ModuleDLL.ReadMesIni(saved)
        Assert.Equal("5EBE2294ECD0E0F08EAB7690D2A6EE69", saved.Pwd)
    End Sub

    <Fact>
    Public Sub FileTypeSwitchesAfterConfirmationAndStaysOnCancel()
        Dim frm As FormMes = Opened()
        Using answer As New DialogAnswer("取消")
            frm.ckDonwloadBinFile.Checked = True
            ' Exactly one confirmation is asked; answering 取消 puts the box back unchecked and
            ' keeps image mode.
            Assert.Contains("【确定】勾选该项值吗？", answer.Said.Single())
        End Using
        Assert.False(frm.ckDonwloadBinFile.Checked)
        ' gFileTypeNo and gFileExtName are module-level values from Mes, shared by every form in
        ' the process; this test expects 0 and .img at its start and leaves them so at its end.
        Assert.Equal({0, ".img"}, {CObj(gFileTypeNo), gFileExtName})
        Assert.Equal("下 载 镜 像", frm.ButtonDownload.Text)

        Using answer As New DialogAnswer("确定")
            frm.ckDonwloadBinFile.Checked = True
        End Using
        ' After 确定 the type becomes 1, but the extension stays .img until a radio button picks
        ' another.
        Assert.Equal({1, ".img"}, {CObj(gFileTypeNo), gFileExtName})
        Assert.Equal("下 载 文 件*", frm.ButtonDownload.Text)
        Assert.Equal("文件名称(FwFile)  *.img", frm.lbFwFile.Text)

        frm.rbDownloadBinFileExt1.Checked = True
        Assert.Equal({1, ".bin"}, {CObj(gFileTypeNo), gFileExtName})
        Assert.Equal("文件名称(FwFile)  *.bin", frm.lbFwFile.Text)

        Using answer As New DialogAnswer("确定")
            frm.ckDonwloadBinFile.Checked = False
        End Using
        ' Unchecking also asks, and it resets the extension to .img instead of keeping .bin.
        Assert.Equal({0, ".img"}, {CObj(gFileTypeNo), gFileExtName})
        Assert.Equal("镜像地址(FwPath)", frm.lbFwPath.Text)
    End Sub

    <Fact>
    Public Sub CountOkCidsFromTodaysAndYesterdaysLogs()
        SaveHostSettings()
        Dim frm As FormMes = Opened()
        Using answer As New DialogAnswer("确定")
            frm.ButtonStatsOkCid.PerformClick()
            Assert.Contains("(ELR02)", answer.Said.Single())
        End Using

        ' Log name: prefix, WO, DID, a suffix (empty for input logs, " OKQTY=2" or " REPET=1" for
        ' results), then the date with month and day unpadded.
        Dim logName As Func(Of Date, String, String) = Function(d, what) Path.Combine(LogDir, "Up848ProLog CID W1 D1" & what & " " & d.Year & "-" & d.Month & "-" & d.Day & ".log")
        ' Today's log has C1 twice and C2 on MassProgram lines and C3 only on a ReCalcSta line,
        ' and yesterday's has C4; the asserts below fix a count of 2 with C1 as the one repeat.
        File.WriteAllText(logName(Now, ""), "t,MassProgram,C1" & vbCrLf & "t,MassProgram,C2" & vbCrLf & "t,ReCalcSta,C3" & vbCrLf & "t,MassProgram,C1" & vbCrLf)
        File.WriteAllText(logName(Now.AddDays(-1), ""), "t,MassProgram,C4" & vbCrLf)
        Using answer As New DialogAnswer("取消")
            frm.ButtonStatsOkCid.PerformClick()
            ' Answering 取消 to the result leaves txtOkQty at 8; answering 确定 below replaces it with
            ' the count.
            Assert.Contains("良品数量(OKQTY)=2", answer.Said.Single())
        End Using
        Assert.Equal("8", frm.txtOkQty.Text)

        Using answer As New DialogAnswer("确定")
            frm.ButtonStatsOkCid.PerformClick()
        End Using
        Assert.Equal("2", frm.txtOkQty.Text)
        ' Confirming also writes the OKQTY and REPET files beside the logs, which the constructor
        ' deletes by prefix on the next run.
        Assert.Equal({"C2", "C1", "C4"}, File.ReadAllLines(logName(Now, " OKQTY=2")).Take(3))
        Assert.Equal("C1", File.ReadAllLines(logName(Now, " REPET=1"))(0))
    End Sub

    <Fact>
    Public Sub OptionsWarnWhenCheckedByTheUser()
        Dim frm As FormMes = Opened()
        ' boxes and names pair by index: the i-th message must name the i-th option inside 【】.
        Dim boxes() As CheckBox = {frm.CheckBoxMustRequest, frm.CheckBoxMustPrint, frm.CheckBoxProgramByOp, frm.CheckBoxSettingByEng, frm.CheckBoxCacheImage, frm.CheckBoxDontSelectDevice}
        Dim names() As String = {"必须验证物料", "必须打印标签", "只允许操作员进行烧录", "只允许工程师修改设置", "缓存镜像到本地", "打开镜像后不自动选型"}
        Using answer As New DialogAnswer("确定", "确定", "确定", "确定", "确定", "确定")
            For Each box As CheckBox In boxes
                box.Checked = True
            Next
            Assert.Equal(boxes.Length, answer.Said.Count)
            For i As Integer = 0 To boxes.Length - 1
                Assert.Contains("【" & names(i) & "】", answer.Said(i))
            Next
            ' Unchecking asks nothing, so the number of messages stays at six.
            frm.CheckBoxMustRequest.Checked = False
            Assert.Equal(boxes.Length, answer.Said.Count)
        End Using
    End Sub

End Class

Friend Module FormMesHost
    ''' <summary>Shows FormMes as the example host does: eMMC device, counts 3 and 5 good, 0 and 1 failed.</summary>
    Friend Function ShowFormMes() As FormMes
        Dim frm As New FormMes
        frm.Dev = New ModuleDLL.gDeviceStructure With {.types = "EMMC"}
        frm.Sta = New ModuleDLL.gStatsStructure With {.Ok = {3, 5}, .Ng = {0, 1}}
        frm.Language = "Chinese"
        ' Show, not ShowDialog, so the call returns and the test drives the form from its own
        ' thread.
        frm.Show()
        ' A "*" in the FwFile label is taken as the sign that loading has finished; the test fails
        ' if it never appears.
        Assert.True(WaitFor(Function() frm.lbFwFile.Text.Contains("*")))
        ' One more DoEvents runs the messages queued during load before the test touches the
        ' controls.
        Application.DoEvents()
        Return frm
    End Function
End Module
