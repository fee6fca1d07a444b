Imports System.Collections.Generic

''' <summary>
''' Answers the modal dialogs that the code under test opens, as a user would: a WinForms timer
''' finds each open dialog, keeps what it says, types FileName where a file name is asked for, and
''' presses the button whose text holds the next given word.
''' </summary>
Friend Class DialogAnswer
    Implements IDisposable

    Private WithEvents mTimer As New Timer With {.Interval = 50}
    Private ReadOnly mButtons As New Queue(Of String)
    Public FileName As String
    ''' <summary>What each answered dialog said, in order.</summary>
    Public ReadOnly Said As New List(Of String)
    ''' <summary>How many of them another thread than the test's opened.</summary>
    Public OffThread As Integer

    Public Sub New(ParamArray buttons() As String)
        For Each b As String In buttons
            mButtons.Enqueue(b)
        Next
        mTimer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each f As Form In Application.OpenForms
            If Not f.Modal OrElse Not f.Visible OrElse mButtons.Count = 0 Then Continue For
            Dim controls As List(Of Control) = AllControls(f)
            ' A progress window without buttons is left to finish by itself.
            If Not controls.Exists(Function(c) TypeOf c Is Button) Then Continue For
            ' Mono's MessageBox draws its text itself and keeps it in this field.
            Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If text IsNot Nothing Then Said.Add(CStr(text.GetValue(f)))
            If f.InvokeRequired Then OffThread += 1
            For Each c As Control In controls
                If TypeOf c Is Label AndAlso c.Text <> "" Then Said.Add(c.Text)
                If FileName IsNot Nothing AndAlso c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = FileName
            Next
            Dim word As String = mButtons.Dequeue()
            Dim button As Control = controls.Find(Function(c) TypeOf c Is Button AndAlso c.Enabled AndAlso c.Text.Replace(" ", "").Replace("&", "").Contains(word))
            ' A dialog without that button is closed, so that the test fails rather than waits.
            If button Is Nothing Then f.Close() Else CType(button, Button).PerformClick()
            Exit For
        Next
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub

End Class

Friend Module UiWait
    ''' <summary>Lets the UI run until done answers True, for at most ten seconds.</summary>
    Public Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim until As Date = Now.AddSeconds(10)
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return done()
    End Function
End Module
