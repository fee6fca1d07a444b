' Computes a chosen file's MD5 and shows it as hex, with a label counting elapsed seconds. The
' calculate button checks the path, starts the marquee bar and the timer, sets mBusy, copies the
' path to mfn and starts a thread. That thread runs ClassFile.CalcCheckSum, then invokes
' CalcMd5sub on the window's thread, which hashes the file, shows the result, stops the timer and
' resets mTime. ClassFile reports are passed on to BackgroundWorker1's ProgressChanged handler,
' which clears mBusy on "Right" or "Err".
Imports System.Threading
Imports System.IO
Imports System.Security.Cryptography

Public Class Form1

    ''' <summary>
    ''' Blocks a second calculation. It is set on click and cleared only by ProgressChanged
    ''' ("Right"/"Err") or RunWorkerCompleted.
    ''' </summary>
    Private mBusy As Boolean = False
    ''' <summary>
    ''' Path copied on the window's thread, so Thread_DoWork reads it instead of touching the combo
    ''' box.
    ''' </summary>
    Private mfn As String = ""

    ''' <summary>
    ''' WithEvents lets clsFile_Report receive ClassFile's ReportFile events.
    ''' </summary>
    Private WithEvents clsFile As New ClassFile


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim fn As String

        fn = "e:\随机数据.BIN"
        If IO.File.Exists(fn) Then ComboBoxFileName.Items.Add(fn)

        fn = "D:\_TestData848\高通-8909--221_201812道为UP848测试221芯片.img"
        If IO.File.Exists(fn) Then ComboBoxFileName.Items.Add(fn)

        fn = "D:\Client\Client_2019\Pros.Ralnemex_VX166\wtga4820\20181130-VHD-重新分区\win.img"
        If IO.File.Exists(fn) Then ComboBoxFileName.Items.Add(fn)

        ' fn still holds the third path here, so only that path can be preselected.
        If IO.File.Exists(fn) Then ComboBoxFileName.Text = fn

    End Sub


    ''' <summary>
    ''' Returns False with sum empty when the file is missing. Otherwise it hashes the whole stream
    ''' into 16 bytes, giving 32 uppercase hex characters, which are lowercased when xiaoxie is
    ''' True.
    ''' </summary>
    Private Function CalcMd5(fn As String, xiaoxie As Boolean, ByRef sum As String) As Boolean

        sum = ""

        If Not IO.File.Exists(fn) Then Return False

        Dim hash As Byte()
        Using fs As New FileStream(fn, FileMode.Open, FileAccess.Read), md5 As New MD5CryptoServiceProvider
            hash = md5.ComputeHash(fs)
        End Using

        Dim hexByte As String
        Dim str As String = ""
        For i As Integer = 0 To hash.Length - 1
            ' "X" drops leading zeros, e.g. byte 10 gives "A", padded below to "0A" so every byte
            ' is two characters.
            hexByte = hash(i).ToString("X")
            If hexByte.Length = 1 Then hexByte = "0" & hexByte
            str += hexByte
        Next

        If xiaoxie Then str = LCase(str)
        sum = str
        Return True

    End Function


    Private Sub ButtonOpenFile_Click(sender As Object, e As EventArgs) Handles ButtonOpenFile.Click

        Dim fn As String = ""
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            fn = OpenFileDialog1.FileName
        End If

        ' A cancelled dialog leaves fn empty, which clears the box.
        ComboBoxFileName.Text = fn
        ' Places the caret at the end so the tail of a long path stays visible.
        ComboBoxFileName.SelectionStart = ComboBoxFileName.Text.Length

    End Sub


    Private Sub ButtonCalcMd5_Click(sender As Object, e As EventArgs) Handles ButtonCalcMd5.Click

        If mBusy Then Exit Sub
        Dim fn As String

        fn = ComboBoxFileName.Text

        If fn = "" Then
            MsgBox("请先浏览打开文件。", MsgBoxStyle.Exclamation, "警告！")
            Exit Sub
        End If

        If Not IO.File.Exists(fn) Then
            MsgBox("找不到浏览的文件！", MsgBoxStyle.Exclamation, "警告！")
            Exit Sub
        End If

        ProgressBar1.Enabled = True
        ProgressBar1.Style = ProgressBarStyle.Marquee
        My.Application.DoEvents()

        ' A zeroed count restarts at 1, so the first tick shows "1.1s".
        If mTime = 0 Then mTime = 1
        TimerProgOnce.Enabled = True

        mBusy = True
        mfn = ComboBoxFileName.Text
        CalcCheckSum()

    End Sub


    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        mBusy = True

    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged


        ' UserState is the object clsFile_Report forwarded. ResAll values other than the three
        ' below do nothing.
        Dim rep As modMain.gReportStructure = e.UserState
        Select Case rep.ResAll
            Case "Start"
                ProgressBar1.Refresh()
                ProgressBar1.Style = ProgressBarStyle.Marquee
                Exit Sub

            Case "Right"
                mBusy = False
                Exit Sub

            Case "Err"
                ProgressBar1.Style = ProgressBarStyle.Continuous
                MsgBox(rep.Info, MsgBoxStyle.Information, "警告！")
                mBusy = False
                Exit Sub
        End Select


    End Sub


    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        mBusy = False

    End Sub


    Public Event Report(Reports As Object)
    ''' <summary>
    ''' Elapsed seconds shown in LabelProg. Each tick adds 0.1 regardless of the timer interval, and
    ''' CalcMd5sub resets it.
    ''' </summary>
    Dim mTime As Single
    Private Sub clsFile_Report(rep As Object) Handles clsFile.ReportFile
        ' ReportProgress requires WorkerReportsProgress, which the designer sets to True. ClassFile
        ' reports on the worker thread, so the report is handed to the window's thread.
        Me.Invoke(New Action(Of Integer, Object)(AddressOf BackgroundWorker1.ReportProgress), 1, rep)
    End Sub

    Private Sub TimerProgOnce_Tick(sender As Object, e As EventArgs) Handles TimerProgOnce.Tick

        mTime += 0.1
        LabelProg.Text = Format(mTime, "0.0") & "s"

    End Sub

    ''' <summary>
    ''' Matches CalcMd5sub's signature so Thread_DoWork can Invoke it.
    ''' </summary>
    Public Delegate Sub VoidDelegate(rep As String)
    ''' <summary>
    ''' Runs on the window's thread via Invoke, so the UI is updated directly. It computes the MD5
    ''' itself with CalcMd5.
    ''' </summary>
    Private Sub CalcMd5sub(fn As String)

        Dim sum As String = ""
        Dim bRes As Boolean = CalcMd5(fn, CheckBoxLCase.Checked, sum)

        ProgressBar1.Enabled = False
        ProgressBar1.Style = ProgressBarStyle.Blocks

        If bRes Then
            ProgressBar1.Value = 100
            TextBoxMd5Value.Text = sum
        Else
            ProgressBar1.Value = 0
            MsgBox("计算文件MD5错误！", MsgBoxStyle.Exclamation, "警告！")
        End If

        TimerProgOnce.Enabled = False
        mTime = 0


    End Sub
    Private Sub ButtonCopyMd5_Click(sender As Object, e As EventArgs) Handles ButtonCopyMd5.Click

        If TextBoxMd5Value.Text = "" Then
            MsgBox("没有计算MD5值！", MsgBoxStyle.Exclamation, "警告！")
            Exit Sub
        End If

        ' Clears first so only the hex text remains on the clipboard.
        Clipboard.Clear()
        Clipboard.SetText(TextBoxMd5Value.Text)

    End Sub

    Private Sub CheckBoxLCase_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxLCase.CheckedChanged

        If TextBoxMd5Value.Text = "" Then Exit Sub

        ' Recases the shown value, so toggling needs no new hash.
        If CheckBoxLCase.Checked Then TextBoxMd5Value.Text = LCase(TextBoxMd5Value.Text) Else TextBoxMd5Value.Text = UCase(TextBoxMd5Value.Text)

    End Sub


    Private Sub ComboBoxFileName_DragEnter(sender As Object, e As DragEventArgs) Handles ComboBoxFileName.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Only file drops are accepted; anything else shows the no-drop cursor.
            e.Effect = DragDropEffects.Link
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub ComboBoxFileName_DragDrop(sender As Object, e As DragEventArgs) Handles ComboBoxFileName.DragDrop

        Dim arr As Array
        Dim fn As String

        arr = e.Data.GetData(DataFormats.FileDrop)

        ' Each dropped path is added as an item, duplicates included, and the last one ends up as
        ' the text.
        For Each fn In arr
            ComboBoxFileName.Items.Add(fn)
            ComboBoxFileName.Text = fn
            ComboBoxFileName.SelectionStart = ComboBoxFileName.Text.Length
        Next

    End Sub

    Private Sub ComboBoxFileName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBoxFileName.KeyPress
        ' Replacing every key with character 0 discards typing, so a path comes only from
        ' browsing, dropping or the list.
        e.KeyChar = ChrW(0)
    End Sub


    ''' <summary>
    ''' The Try catches only failures creating or starting the thread, not exceptions raised inside
    ''' Thread_DoWork.
    ''' </summary>
    Public Sub CalcCheckSum()

        Try
            Dim thr As New Thread(AddressOf Thread_DoWork)
            thr.Start()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Private Sub Thread_DoWork()

        clsFile.Cancel = False
        clsFile.FileName = mfn
        clsFile.CalcCheckSum()
        ' Invoke waits until CalcMd5sub has finished on the window's thread.
        Me.Invoke(New VoidDelegate(AddressOf CalcMd5sub), mfn)

    End Sub

End Class
