' Downloads a file from a web path into a folder on the root of the application's drive, and skips
' the download when a cached copy's MD5 matches the expected one. Load calls Download. Download
' either closes at once with mOk set to True, or starts a background thread that runs
' DownloadHttp. That thread reads the remote size, asks on the form thread whether disk space is
' enough, starts the progress timer, downloads the file, then posts DownloadEnd back to the form
' thread. DownloadEnd checks the MD5, sets mOk and closes. Callers set FwPath, FwFile, Md5, Cache
' and Language before showing the form and read Ok after it closes.
Option Strict Off

Imports System.ComponentModel
Imports System.IO
Imports System.Threading

Public Class FormDownload

    Public Delegate Sub MyInvoke()
    ''' <summary>
    ''' Stays False unless the cached file matches or the downloaded file's MD5 matches mMd5.
    ''' </summary>
    Private mOk As Boolean
    Private mInfo As String
    Private mFwPath As String
    Private mFwFile As String
    Private mMd5 As String
    Private mCache As Boolean
    Private mLanguage As String = "Chinese"

    Private mImageFileWeb As String
    ''' <summary>
    ''' Taken from the response's ContentLength, which is -1 when the server sends no length; it is
    ''' also the denominator of the progress percentage.
    ''' </summary>
    Private mWebImageSize As Long
    Private mImageFileSave As String

    Private mThreadDownload As Thread
    ''' <summary>
    ''' Elapsed download time in seconds, advanced by each timer tick and used as the divisor for
    ''' the transfer rate.
    ''' </summary>
    Public mTimeDownload As Single = 0


    Public ReadOnly Property Ok As Boolean
        Get
            Return mOk
        End Get
    End Property

    Public ReadOnly Property Info As String
        Get
            Return mInfo
        End Get
    End Property

    Public WriteOnly Property Cache As Boolean
        Set(value As Boolean)
            mCache = value
        End Set
    End Property

    Public WriteOnly Property FwPath As String
        Set(value As String)
            mFwPath = value
        End Set
    End Property

    Public WriteOnly Property FwFile As String
        Set(value As String)
            mFwFile = value
        End Set
    End Property

    Public WriteOnly Property Md5 As String
        Set(value As String)
            mMd5 = value
        End Set
    End Property

    Public WriteOnly Property Language As String
        Set(value As String)
            mLanguage = value
        End Set
    End Property

    ''' <summary>
    ''' Any language value other than exactly "Chinese" selects the English text.
    ''' </summary>
    Friend Function Lang(ByVal chi As String, ByVal eng As String) As String
        If mLanguage = "Chinese" Then Return chi Else Return eng
    End Function

    ''' <summary>
    ''' mOk is reset here so that a failed or cancelled run reports False through Ok.
    ''' </summary>
    Private Sub FormDownload_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.TopMost = True
        mOk = False
        Download()

    End Sub

    Private Sub Download()

        ' MES Web 服务器上的镜像文件
        mImageFileWeb = mFwPath & mFwFile & gFileExtName

        ' 下载后的 PC 本地的镜像文件

        Dim WebImageDirectory As String = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath)
        ' GetDirectoryRoot returns the drive with a trailing backslash, so an application under
        ' D:\Tools gives D:\Up848proWebImage\.
        WebImageDirectory &= "Up848proWebImage\"
        If Not Directory.Exists(WebImageDirectory) Then Directory.CreateDirectory(WebImageDirectory)

        mImageFileSave = WebImageDirectory & mFwFile & gFileExtName

        ' 计算文件的MD5，和 上位机软件 中获取到的文件 MD5 比较，如果一致，则不再重新下载、
        If File.Exists(mImageFileSave) Then
            Dim newMd5Save As String = ""
            If CalcMd5(mImageFileSave, newMd5Save) Then
                ' Both conditions must hold: the hashes are compared case-insensitively and
                ' caching must be enabled. With Cache off, even a matching local file is
                ' downloaded again and overwritten.
                If UCase(newMd5Save) = UCase(mMd5) And mCache Then
                    ' MES 如果本地已经下载，先计算文件MD5,如果一致，则不再下载
                    Dim info As String = "启用了【缓存" & gFileTypeName(gFileTypeNo) & "到本地】，发现MES定义的MD5与本地" & gFileTypeName(gFileTypeNo) & "文件的MD5相同，无需重新下载" & gFileTypeName(gFileTypeNo) & "。" & vbNewLine &
                                         gFileTypeName(gFileTypeNo) & "地址：" & mFwPath & vbNewLine &
                                         gFileTypeName(gFileTypeNo) & "名称：" & mFwFile & vbNewLine &
                                         gFileTypeName(gFileTypeNo) & "的MD5（已重新计算过）：" & newMd5Save & vbNewLine &
                                         "MES定义的MD5：" & mMd5

                    MsgOk(info)
                    mOk = True
                    ' Exit Sub keeps the download thread from starting after the form has been
                    ' asked to close.
                    Me.Close()
                    Exit Sub
                End If
            End If

        End If


        ' The return value of DownloadHttp is discarded; the thread keeps the form thread free to
        ' run Timer1 and to service the Invoke calls that DownloadHttp makes.
        mThreadDownload = New Thread(DirectCast(Function() DownloadHttp(), ThreadStart))
        mThreadDownload.Start()

    End Sub

    Private Function DownloadHttp() As Boolean

        ' Each step appends a marker before it runs, so the error message shows how far the
        ' download got before the exception.
        Dim errMesg As String = "DownloadHttp: "
        Try

            errMesg &= "wr.Create=" & mImageFileWeb & ", "

            ' 获取远程文件尺寸
            Dim wr As Net.WebRequest = Net.WebRequest.Create(mImageFileWeb)
            errMesg &= "th.GetResponse, "
            ' This request is only used for the size; its response is closed before the actual
            ' download starts.
            Dim wp As Net.WebResponse = wr.GetResponse
            mWebImageSize = wp.ContentLength
            wp.Close()
            ' This runs on the download thread; the question and the close belong to the form's thread.
            If Not CBool(Me.Invoke(New Func(Of String, Long, Boolean)(AddressOf CheckDiskFreeSpace), mImageFileSave, mWebImageSize)) Then
                ' Invoke waits for Close to run on the form thread, so the return happens after
                ' the form is closing and no download starts.
                Me.Invoke(New MyInvoke(AddressOf Close))
                Return False
            End If

            ' 下载文件到本地

            Dim myInvoke As New MyInvoke(AddressOf TimerStart)
            ' BeginInvoke does not wait; Timer1 is enabled on the form thread, where its ticks are
            ' raised.
            Me.BeginInvoke(myInvoke)

            Dim wC As New System.Net.WebClient

            errMesg &= "wC.DownloadFile=0x" & Hex(mWebImageSize) & ", "
            ' Blocks this thread until the whole file is written, overwriting any older copy;
            ' meanwhile the timer reads the growing file to show progress.
            wC.DownloadFile(mImageFileWeb, mImageFileSave)
            errMesg &= "OK!"

            myInvoke = New MyInvoke(AddressOf DownloadEnd)
            ' Queued on the form thread because DownloadEnd updates controls and shows dialogs.
            Me.BeginInvoke(myInvoke)
            Return True
        Catch ex As Exception
            Dim msg As String = "无法下载" & gFileTypeName(gFileTypeNo) & "(EDH000)! 请联系MES工程师核对服务器文件与相关配置。" & vbNewLine &
                                gFileTypeName(gFileTypeNo) & "地址：" & mFwPath & vbNewLine &
                                gFileTypeName(gFileTypeNo) & "名称：" & mFwFile & vbNewLine &
                                "from：" & mImageFileWeb & vbNewLine &
                                "save：" & mImageFileSave
            ' The message and the close run on the form's thread.
            Me.Invoke(New MyInvoke(Sub()
                                       ' TopMost is cleared so the error box is not hidden behind
                                       ' this form.
                                       TopMost = False
                                       MsgOk(msg & vbNewLine & errMesg & vbNewLine & ex.ToString)
                                       Me.Close()
                                   End Sub))
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Runs the same steps as DownloadHttp but calls CheckDiskFreeSpace, MsgOk and Close directly,
    ''' without Invoke, so they run on whichever thread calls this method.
    ''' </summary>
    Private Function DownloadHttp_OLDOK() As Boolean


        Try

            ' 获取远程文件尺寸
            Dim wr As Net.WebRequest = Net.WebRequest.Create(mImageFileWeb)
            Dim wp As Net.WebResponse = wr.GetResponse
            mWebImageSize = wp.ContentLength
            If Not CheckDiskFreeSpace(mImageFileSave, mWebImageSize) Then
                Me.Close()
                Return False
            End If

            ' 下载文件到本地

            Dim myInvoke As New MyInvoke(AddressOf TimerStart)
            Me.BeginInvoke(myInvoke)

            Dim wC As New System.Net.WebClient
            wC.DownloadFile(mImageFileWeb, mImageFileSave)
            myInvoke = New MyInvoke(AddressOf DownloadEnd)
            Me.BeginInvoke(myInvoke)
            Return True
        Catch ex As Exception
            TopMost = False
            Dim msg As String = "无法下载" & gFileTypeName(gFileTypeNo) & "(EDH000)! 请联系MES工程师核对服务器文件与相关配置。" & vbNewLine &
                                gFileTypeName(gFileTypeNo) & "地址：" & mFwPath & vbNewLine &
                                gFileTypeName(gFileTypeNo) & "名称：" & mFwFile & vbNewLine &
                                "from：" & mImageFileWeb & vbNewLine &
                                "save：" & mImageFileSave
            MsgOk(msg)
            Me.Close()
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns True when space is sufficient or the user chooses to continue, and returns False on
    ''' Cancel or on any exception.
    ''' </summary>
    Private Function CheckDiskFreeSpace(ByVal fnSaveTo As String, ByVal fnFromSize As Long) As Boolean
        Try
            Dim errMsg As String = ""
            ' The first three characters are taken as the drive root, for example "D:\" from
            ' "D:\Up848proWebImage\x".
            Dim disk As String = Strings.Left(fnSaveTo, 3)
            Dim total As Int64
            Dim used As Int64
            Dim free As Int64
            Call GetDiskFreeSpace(disk, total, used, free)
            ' The threshold is 5 * 2^30 = 5,368,709,120 bytes. With 6 GiB free and a 2 GiB file,
            ' the first test fails and the second finds 4 GiB left, so the "after caching" message
            ' is used.
            If free < (5 * 2 ^ 30) Then
                errMsg = "检测到磁盘分区 " & disk & "可用空间(" & Format((free / 1024 / 1024), "###,###,##0.00") & " MB)，少于5GB。" & vbNewLine
            ElseIf (free - fnFromSize) < (5 * 2 ^ 30) Then
                errMsg = "检测到磁盘分区 " & disk & "可用空间(" & Format((free / 1024 / 1024), "###,###,##0.00") & " MB)，缓存" & gFileTypeName(gFileTypeNo) & "后少于5GB。" & vbNewLine
            End If
            If errMsg <> "" Then
                errMsg &= "如果缓存当前" & gFileTypeName(gFileTypeNo) & "(" & Format((fnFromSize / 1024 / 1024), "###,###,##0.00") & " MB)，将可能对操作系统有影响。" & vbNewLine & vbNewLine
                errMsg &= "建议先删除部分文件，确定该磁盘分区空间足够后再缓存" & gFileTypeName(gFileTypeNo) & "。  " & vbNewLine
                errMsg &= "是否继续缓存" & gFileTypeName(gFileTypeNo) & "？按【确定】继续操作，按【取消】终止操作"

                ' Msg shows OK and Cancel; only OK lets the download go on.
                If Msg(errMsg) = False Then
                    Return False
                End If
            End If
            Return True

        Catch ex As Exception
            MsgOk(ex.ToString)
            Return False

        End Try

    End Function
    Public Sub TimerStart()
        Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' Each tick adds 0.5 seconds, so the shown rate equals real MB/s only when Timer1 ticks every
    ''' 500 ms.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        mTimeDownload += 0.5
        Dim downSave As Long

        Dim fi As New System.IO.FileInfo(mImageFileSave)
        If fi.Exists Then

            downSave = fi.Length
            ' Progress is local length over remote size. For example, 300 MB of 1200 MB gives
            ' 25.0%. It is kept within 0 to 100, which is all ProgressBar1.Value accepts; a size of -1
            ' (none sent) or 0 gives a negative value or none, shown as 0.
            Dim progre As Single = CSng(downSave / mWebImageSize * 100)
            If progre > 100 Then
                progre = 100
            ElseIf Not (progre >= 0) Then
                progre = 0
            End If

            LabelProg.Text = Format(progre, "0.0") & "%"
            ProgressBar1.Value = CInt(progre)
            LabelTip.Text = "正在下载，速率：" & Format(downSave / (1024 * 1024) / mTimeDownload, "0.00") & "MB/S"
        End If

        If downSave = mWebImageSize Then

        End If

    End Sub

    ''' <summary>
    ''' Runs on the form thread after DownloadFile returns; the timer is stopped first so a late
    ''' tick cannot overwrite the final 100%.
    ''' </summary>
    Public Sub DownloadEnd()
        Dim msg As String = ""
        Try
            Timer1.Enabled = False

            LabelTip.Text = "下载完成"
            ProgressBar1.Value = 100
            LabelProg.Text = "100%"

            Timer1.Enabled = False

            '比较下载文件的MD5
            Dim newMd5Save As String = ""
            ' If hashing fails, the result of the OK/Cancel box is ignored and mOk stays False;
            ' the form closes either way.
            If Not CalcMd5(mImageFileSave, newMd5Save) Then
                msg = "下载" & gFileTypeName(gFileTypeNo) & "完成，计算MD5错误，请重新下载"
                Me.Msg(msg)
            Else


                '比较MD5

                If UCase(newMd5Save) = UCase(mMd5) Then
                    ' Only an exact, case-insensitive hash match marks the download as successful.
                    mOk = True
                    msg = "下载" & gFileTypeName(gFileTypeNo) & "完成"
                    MsgOk(msg)

                Else
                    msg = "下载" & gFileTypeName(gFileTypeNo) & "完成，发现MD5不匹配，请联系工程师" & vbNewLine &
                    gFileTypeName(gFileTypeNo) & "地址：" & mFwPath & vbNewLine &
                    gFileTypeName(gFileTypeNo) & "名称：" & mFwFile & vbNewLine &
                    gFileTypeName(gFileTypeNo) & "的MD5：" & newMd5Save & vbNewLine &
                    "MES定义的MD5：" & mMd5

                    MsgOk(msg)


                End If
            End If

            TopMost = False
            ' Every path through this method ends by closing the form, and the caller then reads
            ' Ok.
            Me.Close()

        Catch ex As Exception
            MsgOk(ex.ToString)
            TopMost = False
            Me.Close()

        End Try

    End Sub
    ''' <summary>
    ''' Writes the hash into value only on success and shows any exception before returning False.
    ''' The result is 32 uppercase hex characters, two per byte of the 16-byte MD5.
    ''' </summary>
    Private Function CalcMd5(ByVal fn As String, ByRef value As String) As Boolean
        Try
            If Not File.Exists(fn) Then
                Return False
            End If
            Dim retVal As Byte()
            Using fs As System.IO.FileStream = New System.IO.FileStream(fn, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider = New System.Security.Cryptography.MD5CryptoServiceProvider()
                retVal = md5.ComputeHash(fs)

            End Using

            Dim sb As String = ""
            Dim s As String
            For i = 0 To retVal.Length - 1
                s = retVal(i).ToString("X")
                ' Pads single-digit bytes, so a byte of 0x0A becomes "0A" rather than "A", which
                ' keeps every hash the same length.
                If s.Length = 1 Then s = "0" & s
                sb &= s
            Next i

            value = sb
            Return True
        Catch ex As Exception
            MsgOk(ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' One dialog instance is reused for every message, so the title, text and Cancel visibility
    ''' are set again before each ShowDialog.
    ''' </summary>
    Private frmMsg As New FormMsgBox
    ''' <summary>
    ''' Logs the message before showing it. Cancel is hidden, so the return value matters only when
    ''' the dialog reports otherwise.
    ''' </summary>
    Private Function MsgOk(ByVal info As String, Optional ByVal title As String = "") As Boolean

        frmMsg.Title = Lang("MES 警告", "MES Warning") & title & " (" & gcAppVersion & ")"
        frmMsg.Info = info
        frmMsg.CancelVisible = False
        ReportSaveLog(Lang("MES 警告信息：", "MES Warning: ") & info, True, False)

        frmMsg.ShowDialog()
        Return frmMsg.Ok

    End Function
    ''' <summary>
    ''' Logs after the dialog closes so the entry can record which button the user chose.
    ''' </summary>
    Private Function Msg(ByVal info As String) As Boolean
        frmMsg.Title = Lang("MES 警告", "MES Warning") & " (" & gcAppVersion & ")"
        frmMsg.Info = info
        frmMsg.CancelVisible = True

        frmMsg.ShowDialog()
        Dim ret As Boolean = frmMsg.Ok
        Dim userSelected As String = Lang("【取消】", "[Cancel]")
        If ret Then userSelected = Lang("【确定】", "[Ok]")
        ReportSaveLog(Lang("MES 警告信息：", "MES Warning: ") & info & Lang(" (用户选择了", ", User selected") & userSelected & Lang("操作)", ""), True, False)

        Return ret

    End Function

    ''' <summary>
    ''' Joins the information and the question with a newline and shows them through the
    ''' single-argument Msg.
    ''' </summary>
    Private Function Msg(ByVal info As String, ByVal question As String) As Boolean
        Return Msg(info & vbNewLine & question)

    End Function
    ''' <summary>
    ''' normal writes to the daily "Normal" log and mass to the daily "Mass" log; both, either or
    ''' neither may be written.
    ''' </summary>
    Private Sub ReportSaveLog(ByVal info As String, ByVal normal As Boolean, ByVal mass As Boolean)
        If normal Then SaveLogNormal(info)
        If mass Then SaveLogMass(info)

    End Sub

    '保存一下 log，方便调试
    Private Sub SaveLogNormal(ByVal logtext As String)

        ' The date parts are not zero-padded, so month 3, day 5 produce a name ending "-3-5".
        Dim curDay As String = Now.Year.ToString & "-" & Now.Month.ToString & "-" & Now.Day.ToString

        Dim logFile As String
        Dim logFilePath As String = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath)
        logFilePath &= "Up848ProLog\"
        If Strings.Right(logFilePath, 1) <> "\" Then logFilePath &= "\"
        If Not Directory.Exists(logFilePath) Then Directory.CreateDirectory(logFilePath)

        logFile = logFilePath & "Up848ProLog Normal " & curDay & ".log"

        ' Appends to the day's file, creating it on first use, with a timestamp at the start of
        ' each line.
        My.Computer.FileSystem.WriteAllText(logFile, Now.ToString & ", " & logtext & vbNewLine, True)

    End Sub

    '保存log
    Private Sub SaveLogMass(ByVal logtext As String)

        Dim curDay As String = Now.Year.ToString & "-" & Now.Month.ToString & "-" & Now.Day.ToString

        Dim logFile As String
        Dim logFilePath As String = System.IO.Directory.GetDirectoryRoot(My.Application.Info.DirectoryPath)
        logFilePath &= "Up848ProLog\"
        If Strings.Right(logFilePath, 1) <> "\" Then logFilePath &= "\"
        If Not Directory.Exists(logFilePath) Then Directory.CreateDirectory(logFilePath)

        ' Uses the same folder and naming as SaveLogNormal but a separate "Mass" file.
        logFile = logFilePath & "Up848ProLog Mass " & curDay & ".log"

        My.Computer.FileSystem.WriteAllText(logFile, Now.ToString & ", " & logtext & vbNewLine, True)

    End Sub

End Class
