''' <summary>
''' A modal-style prompt: the caller sets Info, Title and CancelVisible, shows the form, then reads
''' Ok after it closes. Values are stored in fields and copied into the caption, label and Cancel
''' button only when Shown fires. Ok is reset on Load and set only by the OK button. Either button
''' drops topmost, clears the stored info and closes the form.
''' </summary>
Public Class FormMsgBox

    Private mInfo As String, mTitle As String, mOk As Boolean
    Public WriteOnly Property Info() As String
        Set(ByVal value As String)
            mInfo = value
        End Set
    End Property
    Public WriteOnly Property Title() As String
        Set(ByVal value As String)
            mTitle = value
        End Set
    End Property
    Public ReadOnly Property Ok() As Boolean
        Get
            Return mOk
        End Get
    End Property
    ''' <summary>
    ''' Starts True, so Cancel stays usable unless a caller passes False; the value drives the
    ''' button's Enabled state.
    ''' </summary>
    Private mCancelVisible As Boolean = True    '取消按键可视
    Public WriteOnly Property CancelVisible() As Boolean
        Set(ByVal value As Boolean)
            mCancelVisible = value
        End Set
    End Property
    Private Sub FormMsgBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Ok reads False unless OK is clicked, even when the form is closed another way.
        mOk = False

    End Sub
    Private Sub FormMsgBox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated fires whenever the form regains focus, so topmost is set again each time.
        Me.TopMost = True
        MyBase.Show()
    End Sub

    Private Sub FormMsgBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Shown fires once, so later changes to Info or Title do not reach the display.
        Me.Text = "  " & mTitle
        LabelInfo.Text = mInfo
        ButtonCancel.Enabled = mCancelVisible
        TopMost = True
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Me.TopMost = False
        mOk = True
        mInfo = ""
        Me.Close()

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.TopMost = False
        mInfo = ""
        Me.Close()
    End Sub

End Class
