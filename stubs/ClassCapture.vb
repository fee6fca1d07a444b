' Stand-in for UpCam's camera capture class: there is no camera (avicap32) here. It shows a plain
' picture of the requested size in the given control and takes it away on Dispose.
Public Class ClassCapture
    Implements IDisposable

    Private mView As PictureBox

    Public Sub New(ByVal device As Integer, ByVal width As Integer, ByVal height As Integer, ByVal rate As Integer, ByVal view As PictureBox, ByVal flags As Integer)
        mView = view
        Dim pic As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(pic)
            g.Clear(Color.DimGray)
        End Using
        mView.SizeMode = PictureBoxSizeMode.StretchImage
        mView.Image = pic
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mView Is Nothing Then Exit Sub
        Dim pic As Image = mView.Image
        mView.Image = Nothing
        If pic IsNot Nothing Then pic.Dispose()
        mView = Nothing
    End Sub
End Class
