Imports System.Collections.Generic
Imports System.IO
Imports Mes
Imports UP2013Module

''' <summary>
''' The MES jobs of FormMes against the MES stand-in on 127.0.0.1, with its sample data and one more
''' order, W1003, whose MD5 on the MES doesn't match its file.
''' </summary>
Public Class MesJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Shared initializers run once, in declaration order, before the first test, so one server on
    ''' port 18091 serves every test; it is never stopped, and its lot counter keeps growing across
    ''' tests.
    ''' </summary>
    Private Shared ReadOnly Url As String = StartServer()
    Private Shared ReadOnly Root As String = Directory.GetDirectoryRoot(AppDomain.CurrentDomain.BaseDirectory)
    ''' <summary>
    ''' The download caches fw_demo.img here; the constructor deletes it so each test starts without
    ''' a cached copy.
    ''' </summary>
    Private Shared ReadOnly Cached As String = Path.Combine(Root, "Up848proWebImage", "fw_demo.img")
    ''' <summary>
    ''' ClassRawPrinterHelper appends each raw job to this file when the print dialog names no
    ''' printer.
    ''' </summary>
    Private Shared ReadOnly Printed As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PrinterJobs", "ZebraPrinter.prn")
    Private mForm As FormMes

    Private Shared Function StartServer() As String
        ' CopyDirectory with overwrite restores orders.txt from the sample data, so each run
        ' appends W1003 exactly once.
        Dim data As String = Path.Combine(Path.GetTempPath(), "MesServerTestData")
        My.Computer.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"), data, True)
        ' The fifth column replaces the file's own MD5 in the server's answer, so fw_demo
        ' downloaded for W1003 never matches it.
        File.AppendAllText(Path.Combine(data, "orders.txt"), "W1003,D1003,fw_demo,2,0123456789ABCDEF0123456789ABCDEF" & vbLf)
        MesServer.MesServer.Start(18091, data)
        Return "http://127.0.0.1:18091/api.ashx?"
    End Function

    Public Sub New()
        ' Each test starts with no settings, history, print or work records, no cached image and
        ' no printer output, then gets settings for user 10000001 pointing at the server.
        For Each fn As String In {"Mes.ini", "MesRec.ini", "MesPrints.ini", "MesStaWork.ini"}
            File.Delete(Path.Combine(Root, "UpAutoIni", fn))
        Next
        File.Delete(Cached)
        File.Delete(Printed)
        ModuleDLL.SaveMesIni(New ModuleDLL.gMesStructure With {.Url = Url, .Uid = "10000001", .Wo = "W1001", .Did = "D1001", .Station = "Burn001"})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mForm IsNot Nothing Then mForm.Dispose()
    End Sub

    ''' <summary>Opens FormMes with 3 and 5 good pieces and types the user's password.</summary>
    Private Function Opened(Optional ByVal uid As String = "10000001", Optional ByVal pwd As String = "eng123") As FormMes
        ' The server accepts a user only when PWD equals, ignoring case, the MD5 hex of the
        ' password stored in users.txt.
        mForm = ShowFormMes()
        mForm.ComboBoxUid.Text = uid
        mForm.txtPwd.Text = pwd
        mForm.txtDid.Text = "D1001"
        Return mForm
    End Function

    <Fact>
    Public Sub AuthorityEnablesOptionsForEngineersOnly()
        Dim frm As FormMes = Opened()
        ' Two messages are answered; only the second, which names the authority the server
        ' returned, is checked.
        Using answer As New DialogAnswer("确定", "确定")
            frm.ButtonAuth.PerformClick()
            Assert.Contains("当前UID为：工程师", answer.Said(1))
        End Using
        ' An engineer enables the options and the OKQTY box; an operator, checked below, disables
        ' both.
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
            ' A wrong password gets the server's 0|| reply, shown in a single message with code
            ' ERM02 and the server's text.
            Assert.Contains("(ERM02)", answer.Said.Single())
            Assert.Contains("工号(UID)或密码(PWD)错误", answer.Said.Single())
        End Using
    End Sub

    <Fact>
    Public Sub CheckDidShowsTheOrderDownloadsAndChecksTheImage()
        Dim frm As FormMes = Opened()
        Using answer As New DialogAnswer("确定", "确定", "确定")
            ' Three messages: the second shows the order's quantity 5 and the MD5, and the third
            ' reports the end of the download.
            frm.ButtonCheckDid.PerformClick()
            Assert.Contains("目标数量(QTY)：5", answer.Said(1))
            Assert.Contains("C7CECC80B6E30590D31402AF8003894A", answer.Said(1))
            Assert.Equal("下载镜像完成", answer.Said(2))
        End Using
        Assert.True(frm.Ok)
        ' FwPath is the server's files URL followed by a backslash; the 4 and 5 below are the
        ' image mode and the order quantity.
        Assert.Equal({"http://127.0.0.1:18091/files\", "fw_demo", "C7CECC80B6E30590D31402AF8003894A"}, {frm.Mes.FwPath, frm.Mes.FwFile, frm.Mes.Md5})
        Assert.Equal({4, 5}, {frm.Mes.MesMode, frm.Mes.OkQty})
        Dim saved As New ModuleDLL.gMesStructure
        ModuleDLL.ReadMesIni(saved)
        Assert.Equal({"fw_demo", "4"}, {saved.FwFile, CStr(saved.MesMode)})
        Assert.Equal("demo firmware image for the MES stand-in" & vbLf, File.ReadAllText(Cached))

        Dim other As FormMes = Opened()
        ' With an unknown DID the server answers 0|| with 找不到工单, the form shows ERM02, and Ok
        ' stays false.
        other.txtDid.Text = "D9999"
        Using answer As New DialogAnswer("确定", "确定")
            other.ButtonCheckDid.PerformClick()
            Assert.Contains("(ERM02)", answer.Said(1))
        End Using
        Assert.False(other.Ok)

        ' An order whose image fails its MD5 check leaves the dialog open and the saved image as it was.
        Dim failed As FormMes = Opened()
        ' The MD5 the server reports for W1003 is the fifth column added in StartServer, while the
        ' downloaded file hashes to C7CECC80B6E30590D31402AF8003894A.
        failed.ComboBoxWo.Text = "W1003"
        failed.txtDid.Text = "D1003"
        Using answer As New DialogAnswer("确定", "确定", "确定")
            failed.ButtonCheckDid.PerformClick()
            Assert.Contains("发现MD5不匹配", answer.Said(2))
        End Using
        Assert.False(failed.Ok)
        Assert.True(failed.Visible)
        ModuleDLL.ReadMesIni(saved)
        ' Mes.ini still holds the MD5 saved by the first, successful check.
        Assert.Equal("C7CECC80B6E30590D31402AF8003894A", saved.Md5)
    End Sub

    <Fact>
    Public Sub DownloadFetchesTheFileAndSkipsACachedCopyWithTheSameMd5()
        Dim frm As FormMes = Opened()
        Using answer As New DialogAnswer("确定", "确定", "确定")
            frm.ckDonwloadBinFile.Checked = True
            frm.ButtonDownload.PerformClick()
            Assert.Equal("下载文件完成", answer.Said(2))
        End Using
        Assert.True(frm.Ok)
        ' In file mode FwFile gets a //.img suffix and MesMode becomes 6; FormMesTests expects the
        ' same suffix form cut away from fw//.bin.
        Assert.Equal({"fw_demo//.img", "6"}, {frm.Mes.FwFile, CStr(frm.Mes.MesMode)})
        ' An old write time lets the next run show that the cached file was not written again.
        File.SetLastWriteTime(Cached, #1/1/2020#)

        frm = Opened()
        Using answer As New DialogAnswer("确定", "确定", "确定")
            frm.ButtonDownload.PerformClick()
            Assert.Contains("无需重新下载", answer.Said(1))
            Assert.Contains("启用了【缓存镜像到本地】", answer.Said(2))
        End Using
        Assert.True(frm.Ok)
        Assert.Equal(#1/1/2020#, File.GetLastWriteTime(Cached))
        Assert.Equal({"fw_demo", "4"}, {frm.Mes.FwFile, CStr(frm.Mes.MesMode)})
    End Sub

    <Fact>
    Public Sub DownloadReportsAMissingFileAndRefusesOneWhoseMd5IsNotTheMess()
        Dim frm As FormMes = Opened()
        frm.ComboBoxWo.Text = "W1002"
        frm.txtDid.Text = "D1002"
        Using answer As New DialogAnswer("确定", "确定")
            frm.ButtonDownload.PerformClick()
            Assert.Contains("无法下载镜像(EDH000)", answer.Said(1))
            ' Every message box must have come from the UI thread, so none is counted in
            ' OffThread.
            Assert.Equal(0, answer.OffThread)
        End Using
        Assert.False(frm.Ok)
        Assert.True(frm.Enabled)

        frm = Opened()
        frm.ComboBoxWo.Text = "W1003"
        frm.txtDid.Text = "D1003"
        Using answer As New DialogAnswer("确定", "确定")
            frm.ButtonDownload.PerformClick()
            Assert.Contains("发现MD5不匹配", answer.Said(1))
            Assert.Contains("MES定义的MD5：0123456789ABCDEF0123456789ABCDEF", answer.Said(1))
        End Using
        Assert.False(frm.Ok)
        Assert.True(frm.Enabled)
        ' A rejected file leaves FwFile empty, so the host gets no file name.
        Assert.Equal("", frm.Mes.FwFile)
    End Sub

    <Fact>
    Public Sub DownloadFromAServerThatSendsNoLengthShowsProgressAndEnds()
        ' Upper bound 65535 + 1024 gives 66560 bytes: 65536 go in the first part and 1024 in the
        ' second.
        Dim body(65535 + 1024) As Byte
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add("http://127.0.0.1:18092/")
        listener.Start()
        ' Both requests, the size check and the download, get the body in two parts, a pause between.
        Dim server As New Threading.Thread(Sub()
                                               For i As Integer = 1 To 2
                                                   Dim ctx As Net.HttpListenerContext = listener.GetContext()
                                                   ' Chunked transfer sends no Content-Length, so the
                                                   ' client cannot know the size in advance, yet the
                                                   ' progress label must still end at 100%.
                                                   ctx.Response.SendChunked = True
                                                   Try
                                                       ctx.Response.OutputStream.Write(body, 0, 65536)
                                                       ctx.Response.OutputStream.Flush()
                                                       ' The pause keeps the client waiting between parts
                                                       ' long enough for progress to update mid-download.
                                                       Threading.Thread.Sleep(1500)
                                                       ctx.Response.OutputStream.Write(body, 65536, body.Length - 65536)
                                                       ctx.Response.Close()
                                                   Catch ex As Exception
                                                       ' The size check closes its response unread.
                                                   End Try
                                               Next
                                           End Sub) With {.IsBackground = True}
        server.Start()
        Dim errors As New List(Of Exception)
        ' Exceptions on the UI thread during ShowDialog go to this handler instead of the default
        ' error dialog, and the test fails if any arrived.
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, onError
        Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create(), frm As New FormDownload
            frm.FwPath = "http://127.0.0.1:18092/"
            frm.FwFile = "nolength"
            ' The expected MD5 is computed from the served bytes, so the check passes only if both
            ' parts arrive whole.
            frm.Md5 = BitConverter.ToString(md5.ComputeHash(body)).Replace("-", "")
            Using answer As New DialogAnswer("确定")
                frm.ShowDialog()
                Assert.EndsWith("完成", answer.Said.Single())
            End Using
            Assert.True(frm.Ok)
            Assert.Equal("100%", frm.LabelProg.Text)
        End Using
        RemoveHandler Application.ThreadException, onError
        listener.Stop()
        Assert.Empty(errors)
    End Sub

    ''' <summary>Saves a checked work order W1001 of 5 pieces, as 验证物料 leaves it.</summary>
    Private Shared Sub SaveCheckedOrder()
        ' FwPath and Md5 are the values that CheckDidShowsTheOrderDownloadsAndChecksTheImage sees
        ' saved after its order check.
        ModuleDLL.SaveMesIni(New ModuleDLL.gMesStructure With {.Url = Url, .Uid = "10000001", .Wo = "W1001", .Did = "D1001", .Station = "Burn001", .OkQty = 5, .FwFile = "fw_demo", .FwPath = "http://127.0.0.1:18091/files\", .Md5 = "C7CECC80B6E30590D31402AF8003894A"})
    End Sub

    ''' <summary>Prints with OKQTY typed as 3 of 5: an OK label for 3 and an NG label for 2.</summary>
    Private Function PrintThreeOfFive() As String
        SaveCheckedOrder()
        Dim frm As FormMes = Opened()
        ' OKQTY 3 of the order's 5 leaves 5 - 3 = 2 for the NG label.
        frm.txtOkQty.Text = "3"
        ' Five answers: three message confirmations, then OK twice, one for each label.
        Using answer As New DialogAnswer("确定", "确定", "确定", "OK", "OK")
            frm.ButtonPrint.PerformClick()
            Assert.Contains("当前不良品数量(NGQTY)：2", answer.Said(0))
            Assert.Contains("物料旧号(DID)：D1001", answer.Said(2))
        End Using
        Assert.True(frm.Mes.PrintPass)
        Return frm.Mes.PrintDid
    End Function

    <Fact>
    Public Sub PrintSendsTheFilledLabelsToThePrinterAndLogsThem()
        Dim lot As String = PrintThreeOfFive()
        ' The server's lot number is the DID, a dash and its counter as three digits, e.g.
        ' D1001-001 for the first completion since it started; all tests share the counter, so
        ' only the pattern is checked.
        Assert.Matches("^D1001-\d{3}$", lot)
        ' The NG label carries the lot with NG appended, which the server adds only when NgQTY is
        ' above 0.
        Assert.Equal("^XA^CI28^FO40,30^A0N,36,36^FDOK " & lot & "^FS^FO40,80^A0N,28,28^FDWO W1001 QTY 3^FS^FO40,120^BCN,60,Y,N,N^FD" & lot & "^FS^XZ" &
                     "^XA^CI28^FO40,30^A0N,36,36^FDNG " & lot & "NG^FS^FO40,80^A0N,28,28^FDWO W1001; QTY 2^FS^FO40,120^BCN,60,Y,N,N^FD" & lot & "NG^FS^XZ", File.ReadAllText(Printed))
        ' Each record holds a single line; CheckSum is empty because the saved settings hold none.
        Assert.EndsWith("||&DID=D1001&WO=W1001&Station=Burn001&FwFile=fw_demo&CheckSum=&MD5=C7CECC80B6E30590D31402AF8003894A&OkQTY=3&NgQTY=2", File.ReadAllLines(Path.Combine(Root, "UpAutoIni", "MesPrints.ini")).Single())
        Assert.EndsWith("&OkQTY=3&NgQTY=2", File.ReadAllLines(Path.Combine(Root, "UpAutoIni", "MesStaWork.ini")).Single())

        ' With the OKQTY box empty the counts are used; a cancelled print dialog prints nothing.
        File.Delete(Printed)
        Dim frm As FormMes = Opened()
        frm.txtOkQty.Text = ""
        Using answer As New DialogAnswer("确定", "确定", "确定", "Cancel")
            frm.ButtonPrint.PerformClick()
            ' The fourth answer, Cancel, closes the print dialog, so nothing reaches the printer
            ' file.
            Assert.Contains("当前良品数量(OKQTY)：5", answer.Said(0))
        End Using
        Assert.False(frm.Mes.PrintPass)
        Assert.False(File.Exists(Printed))
    End Sub

    <Fact>
    Public Sub ReprintAsksAgainForTheLoggedOrderOrTheWorkOrdersCounts()
        Dim lot As String = PrintThreeOfFive()
        File.Delete(Printed)

        Dim frm As FormMes = Opened()
        frm.TabControl1.SelectedTab = frm.TabPageMes
        Using answer As New DialogAnswer("确定")
            frm.ButtonReprint.PerformClick()
            ' Without a scanned DID the form asks for one and stops.
            Assert.Contains("请先扫码获取补打标签的物料号(DID)", answer.Said.Single())
        End Using
        frm.txtDidReprint.Text = "D1001"
        Using answer As New DialogAnswer("确定", "确定", "确定", "OK", "OK")
            frm.ButtonReprint.PerformClick()
            Assert.Contains("这是一次补打标签操作。", answer.Said(2))
        End Using
        ' The reprint must carry the same lot, whose OK label appears exactly once in the new
        ' output, so splitting on it gives two parts; the server reuses a stored lot only for
        ' Reprint=1 on the same DID and WO.
        Assert.Equal(2, File.ReadAllText(Printed).Split({"^FDOK " & lot & "^FS"}, StringSplitOptions.None).Length)

        frm = Opened()
        frm.TabControl1.SelectedTab = frm.TabPageMes
        frm.txtDidReprint.Text = "D1001"
        ' This option reprints from the work order's counts; the asserts expect the old lot not to
        ' be the new number, and the server issues a new one whenever Reprint is not 1.
        frm.RadioButtonReprint0.Checked = True
        Using answer As New DialogAnswer("确定", "确定", "确定", "OK", "OK")
            frm.ButtonReprint.PerformClick()
            Assert.Contains("当前良品数量(OKQTY)：3", answer.Said(0))
            Assert.DoesNotContain("物料新号(DID)：" & lot & " ", answer.Said(2))
        End Using
        Assert.True(frm.Mes.PrintPass)
    End Sub
End Class
