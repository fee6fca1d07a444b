Imports System.Drawing

Public Class FormCamTests

    ''' <summary>
    ''' Cam.DAT sits in an AUTO folder beside the test binaries. The tests write it, corrupt it and
    ''' expect the window to read it back.
    ''' </summary>
    Private Shared ReadOnly DatFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AUTO", "Cam.DAT")

    ''' <summary>
    ''' xUnit makes a fresh instance for each test, so every test starts with the folder present and
    ''' no saved file. File.Delete does nothing when the file is absent.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(DatFile))
        IO.File.Delete(DatFile)
    End Sub

    ''' <summary>
    ''' Shows the window as the program does, with the view at its designed 512x384 (Mono's font
    ''' scaling would otherwise enlarge it).
    ''' </summary>
    Private Shared Function Started() As UpCam.FormCam
        Dim frm As New UpCam.FormCam
        frm.picView.Size = New Size(512, 384)
        frm.Show()
        ' Pumping the message queue a few times lets the load and layout work queued by Show run
        ' before any assertion reads positions.
        For i As Integer = 1 To 20
            Application.DoEvents()
        Next
        Return frm
    End Function

    ''' <summary>
    ''' The argument order is left, right, top, bottom, checked against the left edges of picL and
    ''' picR and the tops of picT and picB. The side bars must also span exactly the height and
    ''' width between those edges.
    ''' </summary>
    Private Shared Sub AssertFrame(frm As UpCam.FormCam, left As Integer, right As Integer, top As Integer, bottom As Integer)
        Assert.Equal({left, right, top, bottom}, {frm.picL.Left, frm.picR.Left, frm.picT.Top, frm.picB.Top})
        Assert.Equal(bottom - top, frm.picL.Height)
        Assert.Equal(right - left, frm.picT.Width)
    End Sub

    <Fact>
    Public Sub StartShowsThePictureWithTheDefaultFrameCentred()
        Using frm As UpCam.FormCam = Started()
            Assert.NotNull(frm.picView.Image)
            Assert.Equal("128", frm.tstbCamHeigth.Text)
            Assert.Equal("168", frm.tstbCamWidth.Text)
            ' Centred in 512x384, the frame gives left = (512 - 168) / 2 = 172, right = 172 + 168
            ' = 340, top = (384 - 128) / 2 = 128 and bottom = 128 + 128 = 256.
            AssertFrame(frm, 172, 340, 128, 256)
        End Using
    End Sub

    <Fact>
    Public Sub StartRestoresTheSizeAndPlaceSavedAtTheLastClose()
        Using frm As New UpCam.FormCam
            ' The saved array is height, width, top, left, as the next start shows: 100 and 200
            ' fill the boxes and the window moves to X 40, Y 30.
            Assert.True(frm.SaveIni("Cam", {100, 200, 30, 40}))
        End Using
        Using frm As UpCam.FormCam = Started()
            Assert.Equal("100", frm.tstbCamHeigth.Text)
            Assert.Equal("200", frm.tstbCamWidth.Text)
            Assert.Equal(New Point(40, 30), frm.Location)
            ' Width 200 gives (512 - 200) / 2 = 156 and 356; height 100 gives (384 - 100) / 2 =
            ' 142 and 242.
            AssertFrame(frm, 156, 356, 142, 242)
        End Using
    End Sub

    <Fact>
    Public Sub ButtonsStepTheFrameByTwoWithinTenAndTheView()
        Using frm As UpCam.FormCam = Started()
            frm.tsbCamHA.PerformClick()
            frm.tsbCamWD.PerformClick()
            Assert.Equal("130", frm.tstbCamHeigth.Text)
            Assert.Equal("166", frm.tstbCamWidth.Text)
            ' Each click changes its box by 2 and the frame stays centred. Height 130 moves top
            ' and bottom out by one to 127 and 257, and width 166 moves the sides in by one to 173
            ' and 339.
            AssertFrame(frm, 173, 339, 127, 257)

            ' A click past a bound leaves the value as it is: 10 does not go lower and 512, the
            ' view width, does not go higher, but 512 can still step down.
            frm.tstbCamHeigth.Text = "10"
            frm.tsbCamHD.PerformClick()
            Assert.Equal("10", frm.tstbCamHeigth.Text)
            frm.tstbCamWidth.Text = "512"
            frm.tsbCamWA.PerformClick()
            Assert.Equal("512", frm.tstbCamWidth.Text)
            frm.tsbCamWD.PerformClick()
            Assert.Equal("510", frm.tstbCamWidth.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TypedNumbersRedrawTheFrameAndOtherTextLeavesIt()
        Using frm As UpCam.FormCam = Started()
            frm.tstbCamWidth.Text = "200"
            frm.tstbCamHeigth.Text = "100"
            AssertFrame(frm, 156, 356, 142, 242)
            ' Text that is not a number, or is empty, leaves the last drawn frame in place.
            frm.tstbCamWidth.Text = "abc"
            frm.tstbCamHeigth.Text = ""
            AssertFrame(frm, 156, 356, 142, 242)
        End Using
    End Sub

    <Fact>
    Public Sub CloseSavesWhatTheNextStartReads()
        ' 关闭 saves the frame as drawn, also while a box holds no number.
        Using frm As UpCam.FormCam = Started()
            frm.tstbCamWidth.Text = "200"
            frm.tstbCamHeigth.Text = ""
            ' SaveCamIni is private, so it is reached by reflection. The empty height box is saved
            ' as the 128 that is still drawn.
            GetType(UpCam.FormCam).GetMethod("SaveCamIni", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, Nothing)
            Dim saved() As Integer = Nothing
            Assert.True(frm.ReadIni("Cam", saved))
            Assert.Equal({128, 200}, saved.Take(2))
        End Using
        Using frm As New UpCam.FormCam
            ' In a round trip, SaveIni and ReadIni both return True and give back the same four
            ' values in the same order.
            Assert.True(frm.SaveIni("Cam", {1, 2, 3, 4}))
            Dim back() As Integer = Nothing
            Assert.True(frm.ReadIni("Cam", back))
            Assert.Equal({1, 2, 3, 4}, back)
        End Using
    End Sub

    <Fact>
    Public Sub ACamDatOfAnotherTypeReadsAsNoFile()
        ' Cam.DAT is filled with a serialized string array instead of the integers the window
        ' saves.
        Using fs As IO.FileStream = IO.File.Create(DatFile)
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            bf.Serialize(fs, New String() {"100", "200"})
        End Using
        Using frm As UpCam.FormCam = Started()
            Dim back() As Integer = {9}
            ' ReadIni returns False and leaves the caller's array untouched, and the window falls
            ' back to the default 128 x 168 frame.
            Assert.False(frm.ReadIni("Cam", back))
            Assert.Equal({9}, back)
            Assert.Equal("128", frm.tstbCamHeigth.Text)
            AssertFrame(frm, 172, 340, 128, 256)
        End Using
    End Sub

End Class
