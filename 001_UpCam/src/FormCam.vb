Public Class FormCam
    ''' <summary>
    ''' Frame size in pixels. The step buttons change it by 2, the text boxes set it directly, and
    ''' ReadCamIni loads it from Cam.DAT.
    ''' </summary>
    Dim picWidth As Integer ''对位框宽度
    Dim picHeight As Integer ''对位框高度
    ''' <summary>
    ''' Created in InitCam after the frame is laid out, and disposed in tsbExit_Click.
    ''' </summary>
    Dim cam As ClassCapture

    ''' <summary>
    ''' The order of height, width, top and left must match the order ReadCamIni reads them back.
    ''' </summary>
    Private Sub SaveCamIni()
        Dim iC(3) As Integer
        iC(0) = picHeight
        iC(1) = picWidth
        iC(2) = Me.Top
        iC(3) = Me.Left
        Call SaveIni("Cam", iC)
    End Sub
    ''' <summary>
    ''' Centres a frame made of 1-pixel-thick controls in picView using integer division. For
    ''' example, with picView 640x480 and a 168x128 frame: the top edge is at 240-64=176 and the
    ''' bottom at 304; the left edge is at 320-84=236 and the right at 404; picS and picH add the
    ''' centre cross at x=320 and y=240.
    ''' </summary>
    Private Sub DisplayCam()
        picL.Width = 1
        picL.Height = picHeight
        picL.Top = (picView.Height \ 2) - (picHeight \ 2)
        picL.Left = (picView.Width \ 2) - (picWidth \ 2)

        picR.Width = 1
        picR.Height = picHeight
        picR.Top = (picView.Height \ 2) - (picHeight \ 2)
        picR.Left = (picView.Width \ 2) + (picWidth \ 2)

        picS.Width = 1
        picS.Height = picHeight
        picS.Top = (picView.Height \ 2) - (picHeight \ 2)
        picS.Left = (picView.Width \ 2)

        picT.Width = picWidth
        picT.Height = 1
        picT.Top = (picView.Height \ 2) - (picHeight \ 2)
        picT.Left = (picView.Width \ 2) - (picWidth \ 2)

        picB.Width = picWidth
        picB.Height = 1
        picB.Top = (picView.Height \ 2) + (picHeight \ 2)
        picB.Left = (picView.Width \ 2) - (picWidth \ 2)

        picH.Width = picWidth
        picH.Height = 1
        picH.Top = (picView.Height \ 2)
        picH.Left = (picView.Width \ 2) - (picWidth \ 2)
    End Sub
    Private Sub tsbCamHA_Click(sender As Object, e As EventArgs) Handles tsbCamHA.Click
        ' Grows only while still smaller than the view.
        If picHeight < picView.Height Then
            picHeight += 2
            ' Only the text boxes are updated here; their TextChanged handlers copy the value back
            ' and call DisplayCam, which redraws the frame.
            UpdatetscbCamWH()
        End If
    End Sub
    Private Sub tsbCamHD_Click(sender As Object, e As EventArgs) Handles tsbCamHD.Click
        ' The frame is never shrunk by the buttons below 10 pixels.
        If picHeight > 10 Then
            picHeight -= 2
            UpdatetscbCamWH()
        End If
    End Sub
    Private Sub tsbCamWA_Click(sender As Object, e As EventArgs) Handles tsbCamWA.Click
        If picWidth < picView.Width Then
            picWidth += 2
            UpdatetscbCamWH()
        End If
    End Sub
    Private Sub tsbCamWD_Click(sender As Object, e As EventArgs) Handles tsbCamWD.Click
        If picWidth > 10 Then
            picWidth -= 2
            UpdatetscbCamWH()
        End If
    End Sub
    Private Sub UpdatetscbCamWH()
        tstbCamWidth.Text = picWidth.ToString
        tstbCamHeigth.Text = picHeight.ToString
    End Sub
    Private Sub InitCam()
        DisplayCam()
        picView.Show()
        ' The frame must already be laid out and picView shown before capture starts on it.
        cam = New ClassCapture(0, 640, 480, 0, picView, 0)
    End Sub
    Private Sub ReadCamIni()
        Dim iC(3) As Integer
        If ReadIni("Cam", iC) Then
            ' Pads a shorter stored array to four elements with zeros, or drops extra elements, so
            ' the indexes below stay valid.
            ReDim Preserve iC(3)
            Me.picHeight = iC(0)
            ' Setting the text also fires TextChanged, which redraws the frame.
            tstbCamHeigth.Text = Me.picHeight.ToString
            Me.picWidth = iC(1)
            tstbCamWidth.Text = Me.picWidth.ToString
            Me.Top = iC(2)
            Me.Left = iC(3)
        Else
            ' Defaults used when the file is absent or cannot be read.
            Me.picHeight = 128
            Me.picWidth = 168
            UpdatetscbCamWH()
        End If
    End Sub
    Public Function SaveIni(ByVal filename As String, ByVal ini() As Integer) As Boolean
        Dim strPath As String
        ' InStr returns 0 when not found, so data goes to AUTO under the program folder unless the
        ' program runs beneath that fixed folder.
        If InStr(UCase(My.Application.Info.DirectoryPath), "E:\UP848\VB") <= 0 Then
            strPath = My.Application.Info.DirectoryPath
        Else
            strPath = "E:\UP848\VB\BIN"
        End If
        Dim strFile As String = strPath & "\AUTO\" & filename & ".DAT"

        Dim file As New System.IO.FileInfo(strFile)
        ' The AUTO folder must already exist, or OpenWrite throws.
        Dim fileStream As System.IO.FileStream = file.OpenWrite() ''新建文件流对象
        Dim binaryFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter ''二进制格式
        binaryFormatter.Serialize(fileStream, ini) ''以二进制格式序列化
        fileStream.Close()
        Return True
    End Function
    Public Function ReadIni(ByVal filename As String, ByRef ini() As Integer) As Boolean
        Dim strPath As String
        If InStr(UCase(My.Application.Info.DirectoryPath), "E:\UP848\VB") <= 0 Then
            strPath = My.Application.Info.DirectoryPath
        Else
            strPath = "E:\UP848\VB\BIN"
        End If
        Dim strFile As String = strPath & "\AUTO\" & filename & ".DAT"
        If Not System.IO.File.Exists(strFile) Then ''该文件不存在
            Return False
        End If
        Dim file As New System.IO.FileInfo(strFile)
        Dim fileStream As System.IO.FileStream = file.OpenRead() ''打开文件流
        Try
            Dim binaryFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter ''二进制格式
            ' Restricts deserialization to an Integer array; any other type makes BindToType
            ' throw, which is caught below.
            binaryFormatter.Binder = New IntArrayBinder()
            ini = CType(binaryFormatter.Deserialize(fileStream), Integer()) ''将序列化之后的对象逆序列化
            fileStream.Close()
            Return True
        Catch ex As Exception '关闭文件
            fileStream.Close()
            Return False
        End Try
    End Function

    Private Class IntArrayBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            ' Only the type name is checked; assemblyName is ignored.
            If typeName = GetType(Integer()).FullName Then
                Return GetType(Integer())
            End If
            Throw New System.Runtime.Serialization.SerializationException(typeName)
        End Function
    End Class

    Private Sub FormCam_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Lets the form finish showing. Settings are then read before InitCam, so the frame uses
        ' the loaded size and position.
        My.Application.DoEvents()
        ReadCamIni()
        InitCam()
        Me.TopMost = True


    End Sub

    Private Sub tstbCamHeigth_Click(sender As Object, e As EventArgs) Handles tstbCamHeigth.Click

    End Sub

    Private Sub tstbCamHeigth_TextChanged(sender As Object, e As EventArgs) Handles tstbCamHeigth.TextChanged
        Dim value As Integer
        ' Non-numeric text is ignored and the last valid size stays. Unlike the buttons, no range
        ' is enforced here.
        If Integer.TryParse(tstbCamHeigth.Text, value) Then
            picHeight = value
            DisplayCam()
        End If
    End Sub

    Private Sub tstbCamWidth_TextChanged(sender As Object, e As EventArgs) Handles tstbCamWidth.TextChanged
        Dim value As Integer
        If Integer.TryParse(tstbCamWidth.Text, value) Then
            picWidth = value
            DisplayCam()
        End If
    End Sub

    Private Sub tsbExit_Click(sender As Object, e As EventArgs) Handles tsbExit.Click
        ' Settings, including window position, are saved first. The preview is then hidden and the
        ' capture disposed before End stops the program.
        SaveCamIni()
        picView.Hide()
        My.Application.DoEvents()
        cam.Dispose()
        cam = Nothing
        End

    End Sub

    Private Sub FormCam_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
