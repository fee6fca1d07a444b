Imports System.IO
Imports Mes
Imports UP2013Module

''' <summary>
''' The MES jobs of FormMes against the MES stand-in on 127.0.0.1, with its sample data and one more
''' order, W1003, whose MD5 on the MES doesn't match its file.
''' </summary>
Public Class MesJobsTests
    Implements IDisposable

    Private Shared ReadOnly Url As String = StartServer()
    Private Shared ReadOnly Root As String = Directory.GetDirectoryRoot(AppDomain.CurrentDomain.BaseDirectory)
    Private Shared ReadOnly Cached As String = Path.Combine(Root, "Up848proWebImage", "fw_demo.img")
    Private Shared ReadOnly Printed As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PrinterJobs", "ZebraPrinter.prn")
    Private mForm As FormMes

    Private Shared Function StartServer() As String
        Dim data As String = Path.Combine(Path.GetTempPath(), "MesServerTestData")
        My.Computer.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"), data, True)
        File.AppendAllText(Path.Combine(data, "orders.txt"), "W1003,D1003,fw_demo,2,0123456789ABCDEF0123456789ABCDEF" & vbLf)
        MesServer.MesServer.Start(18091, data)
        Return "http://127.0.0.1:18091/api.ashx?"
    End Function

    Public Sub New()
        For Each fn As String In {"Mes.ini", "MesRec.ini", "MesPrints.ini", "MesStaWork.ini"}
            File.Delete(Path.Combine(Root, "UpAutoIni", fn))
        Next
        File.Delete(Cached)
        File.Delete(Printed)
        ModuleDLL.SaveMesIni(New ModuleDLL.gMesStructure With {.Url = Url, .Uid = "10000001", .Wo = "W1001", .Did = "D1001", .Station = "Burn001"})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mForm.Dispose()
    End Sub

    ''' <summary>Opens FormMes with 3 and 5 good pieces and types the user's password.</summary>
    Private Function Opened(Optional ByVal uid As String = "10000001", Optional ByVal pwd As String = "eng123") As FormMes
        mForm = New FormMes With {.Dev = New ModuleDLL.gDeviceStructure With {.types = "EMMC"}}
        mForm.Sta = New ModuleDLL.gStatsStructure With {.Ok = {3, 5}, .Ng = {0, 1}}
        mForm.Show()
        Assert.True(WaitFor(Function() mForm.lbFwFile.Text.Contains("*")))
        mForm.ComboBoxUid.Text = uid
        mForm.txtPwd.Text = pwd
        mForm.txtDid.Text = "D1001"
        Return mForm
    End Function

    <Fact>
    Public Sub AuthorityEnablesOptionsForEngineersOnly()
        Dim frm As FormMes = Opened()
        Using answer As New DialogAnswer("确定", "确定")
            frm.ButtonAuth.PerformClick()
            Assert.Contains("当前UID为：工程师", answer.Said(1))
        End Using
        Assert.True(frm.CheckBoxMustRequest.Enabled And frm.txtOkQty.Enabled)

        frm.ComboBoxUid.Text = "10000002"
        frm.txtPwd.Text = "op123"
        Using answer As New DialogAnswer("确定", "确定")
            frm.ButtonAuth.PerformClick()
            Assert.Contains("当前UID为：操作员", answer.Said(1))
        End Using
        Assert.False(frm.CheckBoxMustRequest.Enabled Or frm.txtOkQty.Enabled)

        frm.txtPwd.Text = "wrong"
        Using answer As New DialogAnswer("确定")
            frm.ButtonAuth.PerformClick()
            Assert.Contains("(ERM02)", answer.Said.Single())
            Assert.Contains("工号(UID)或密码(PWD)错误", answer.Said.Single())
        End Using
    End Sub

    <Fact>
    Public Sub CheckDidShowsTheOrderDownloadsAndChecksTheImage()
        Dim frm As FormMes = Opened()
        Using answer As New DialogAnswer("确定", "确定", "确定")
            frm.ButtonCheckDid.PerformClick()
            Assert.Contains("目标数量(QTY)：5", answer.Said(1))
            Assert.Contains("C7CECC80B6E30590D31402AF8003894A", answer.Said(1))
            Assert.Equal("下载镜像完成", answer.Said(2))
        End Using
        Assert.True(frm.Ok)
        Assert.Equal({"http://127.0.0.1:18091/files\", "fw_demo", "C7CECC80B6E30590D31402AF8003894A"}, {frm.Mes.FwPath, frm.Mes.FwFile, frm.Mes.Md5})
        Assert.Equal({4, 5}, {frm.Mes.MesMode, frm.Mes.OkQty})
        Dim saved As New ModuleDLL.gMesStructure
        ModuleDLL.ReadMesIni(saved)
        Assert.Equal({"fw_demo", "4"}, {saved.FwFile, CStr(saved.MesMode)})
        Assert.Equal("demo firmware image for the MES stand-in" & vbLf, File.ReadAllText(Cached))

        Dim other As FormMes = Opened()
        other.txtDid.Text = "D9999"
        Using answer As New DialogAnswer("确定", "确定")
            other.ButtonCheckDid.PerformClick()
            Assert.Contains("(ERM02)", answer.Said(1))
        End Using
        Assert.False(other.Ok)
    End Sub
End Class
