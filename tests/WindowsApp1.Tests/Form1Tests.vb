Imports System.Collections.Generic
Imports WindowsApp1

Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' This is the uppercase hex MD5 of the five ASCII bytes of hello, which the constructor writes
    ''' to the temp file.
    ''' </summary>
    Private Const HelloMd5 As String = "5D41402ABC4B2A76B9719D911017C592"
    ''' <summary>
    ''' GetTempFileName creates an empty file, and Dispose deletes it after each test.
    ''' </summary>
    Private ReadOnly mFile As String = IO.Path.GetTempFileName()
    Private ReadOnly mForm As New Form1

    ''' <summary>
    ''' xUnit builds a fresh instance for each test, so every test gets its own file and a freshly
    ''' shown window. One DoEvents lets the show messages run.
    ''' </summary>
    Public Sub New()
        IO.File.WriteAllText(mFile, "hello")
        mForm.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mForm.Dispose()
        IO.File.Delete(mFile)
    End Sub

    ''' <summary>
    ''' Raise calls a protected On... method of Control by name through reflection. Drag and key
    ''' events then reach the combo box's handlers without a real mouse or keyboard.
    ''' </summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal handler As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub ChooseFilePutsThePickedFileInTheBoxAndCancelEmptiesIt()
        ' PerformClick blocks while the modal file dialog is open. Meanwhile the DialogAnswer
        ' timer types mFile into the dialog's file-name box and presses Open; leaving the Using
        ' block then stops the timer.
        Using answer As New DialogAnswer("Open") With {.FileName = mFile}
            mForm.ButtonOpenFile.PerformClick()
        End Using
        Assert.Equal(mFile, mForm.ComboBoxFileName.Text)
        ' Cancelling the dialog empties the box instead of keeping the earlier name.
        Using answer As New DialogAnswer("Cancel")
            mForm.ButtonOpenFile.PerformClick()
        End Using
        Assert.Equal("", mForm.ComboBoxFileName.Text)
    End Sub

    <Fact>
    Public Sub DroppedFilesAreListedAndTypedKeysIgnored()
        Dim other As String = mFile & ".2"
        Dim data As New DataObject(DataFormats.FileDrop, New String() {mFile, other})
        ' The drag is offered with every effect allowed and none chosen, so the enter handler
        ' itself must pick Link.
        Dim enter As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        Raise(mForm.ComboBoxFileName, "OnDragEnter", enter)
        Assert.Equal(DragDropEffects.Link, enter.Effect)
        ' Both dropped paths are listed in drop order, and the last one becomes the text.
        Raise(mForm.ComboBoxFileName, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.Link))
        Assert.Equal({mFile, other}, mForm.ComboBoxFileName.Items.Cast(Of String)())
        Assert.Equal(other, mForm.ComboBoxFileName.Text)

        Dim key As New KeyPressEventArgs("a"c)
        ' The key handler clears KeyChar to ChrW(0), so typed characters never reach the box.
        Raise(mForm.ComboBoxFileName, "OnKeyPress", key)
        Assert.Equal(ChrW(0), key.KeyChar)
    End Sub

    <Fact>
    Public Sub ComputeShowsTheUppercaseMd5AndFillsTheBar()
        Dim reportThreads As New List(Of Integer)
        ' Records the thread that handles each progress report; the lambda ignores the event
        ' arguments.
        AddHandler mForm.BackgroundWorker1.ProgressChanged, Sub() reportThreads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
        mForm.ComboBoxFileName.Text = mFile
        mForm.ButtonCalcMd5.PerformClick()
        ' WaitFor pumps messages for up to ten seconds, which the worker needs in order to deliver
        ' its reports and completion to this thread.
        Assert.True(WaitFor(Function() mForm.TextBoxMd5Value.Text <> ""))
        Assert.Equal(HelloMd5, mForm.TextBoxMd5Value.Text)
        ' The worker's reports reach the window on its own thread.
        Dim ui As Integer = Threading.Thread.CurrentThread.ManagedThreadId
        ' Exactly two reports are expected, and both must arrive on the test's UI thread.
        Assert.Equal({ui, ui}, reportThreads)
        Assert.Equal(100, mForm.ProgressBar1.Value)
        ' Once the result is shown, the bar is full and the one-shot progress timer is stopped.
        Assert.False(mForm.TimerProgOnce.Enabled)
    End Sub

    <Fact>
    Public Sub ComputeWarnsOnAnEmptyBoxAMissingFileAndAnErrReport()
        ' One OK is queued per expected message box: the empty box, the missing file and the Err
        ' report.
        Using answer As New DialogAnswer("OK", "OK", "OK")
            mForm.ButtonCalcMd5.PerformClick()
            mForm.ComboBoxFileName.Text = mFile & ".gone"
            mForm.ButtonCalcMd5.PerformClick()
            Dim rep As New modMain.gReportStructure With {.ResAll = "Err", .Info = "读取文件错误"}
            ' An Err report is sent straight through the worker's progress event, without running
            ' a computation, to check that the window shows its Info text.
            mForm.BackgroundWorker1.ReportProgress(1, rep)
            Assert.Equal({"请先浏览打开文件。", "找不到浏览的文件！", "读取文件错误"}, answer.Said)
        End Using
        ' None of the three cases writes a value to the MD5 box.
        Assert.Equal("", mForm.TextBoxMd5Value.Text)
    End Sub

    <Fact>
    Public Sub CopyPutsTheMd5OnTheClipboardOrWarnsWhenThereIsNone()
        Using answer As New DialogAnswer("OK")
            ' With the MD5 box empty, the copy only warns and puts nothing on the clipboard.
            mForm.ButtonCopyMd5.PerformClick()
            Assert.Equal({"没有计算MD5值！"}, answer.Said)
        End Using
        mForm.TextBoxMd5Value.Text = HelloMd5
        mForm.ButtonCopyMd5.PerformClick()
        Assert.Equal(HelloMd5, Clipboard.GetText())
    End Sub

End Class

Public Class ClassFileTests

    ''' <summary>
    ''' Run computes ClassFile's checksum on the calling thread and collects each ReportFile event.
    ''' With cancelAtStart it sets Cancel inside every report, starting with the first, Start. The
    ''' reports return through the ByRef list and the result is the function's value.
    ''' </summary>
    Private Shared Function Run(ByVal fileName As String, ByVal cancelAtStart As Boolean, ByRef reports As List(Of modMain.gReportStructure)) As Boolean
        Dim cls As New ClassFile With {.FileName = fileName}
        Dim seen As New List(Of modMain.gReportStructure)
        AddHandler cls.ReportFile, Sub(rep As Object)
                                       seen.Add(CType(rep, modMain.gReportStructure))
                                       If cancelAtStart Then cls.Cancel = True
                                   End Sub
        Dim ok As Boolean = cls.CalcCheckSum()
        reports = seen
        Return ok
    End Function

    <Fact>
    Public Sub ReportsStartThenTheChecksumOfKnownBytes()
        Dim fn As String = IO.Path.GetTempFileName()
        IO.File.WriteAllBytes(fn, Text.Encoding.ASCII.GetBytes("hello"))
        Dim reports As List(Of modMain.gReportStructure) = Nothing
        Assert.True(Run(fn, False, reports))
        ' A readable file gives a Start report and then a Right report whose Info is the uppercase
        ' MD5.
        Assert.Equal({"Start", "Right"}, reports.Select(Function(r) r.ResAll))
        Assert.Equal("5D41402ABC4B2A76B9719D911017C592", reports(1).Info)

        ' Cancelling during Start makes the run return False with Err as the second report.
        Assert.False(Run(fn, True, reports))
        Assert.Equal("Err", reports(1).ResAll)
        IO.File.Delete(fn)

        ' Once the file is deleted, the run fails and the Err report's Info names the path.
        Assert.False(Run(fn, False, reports))
        Assert.Equal({"Start", "Err"}, reports.Select(Function(r) r.ResAll))
        Assert.Contains(fn, reports(1).Info)
    End Sub

End Class
