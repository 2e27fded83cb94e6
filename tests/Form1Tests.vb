''' <summary>
''' Drives Form1 as a user does: through its controls, with a timer that answers the dialogs that a
''' click or a keystroke opens.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly form As New Form1
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ' The texts of the message boxes answered so far.
    Private ReadOnly messages As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(work)
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(work, True)
    End Sub

    Private Function Control(ByVal name As String) As Control
        Return form.Controls(name)
    End Function

    ''' <summary>
    ''' Runs the action while a timer answers each message box with answer, keeping its text, and
    ''' the folder dialog with OK.
    ''' </summary>
    Private Sub Answering(ByVal answer As DialogResult, ByVal action As Action)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                        If dialog Is form OrElse dialog.DialogResult <> DialogResult.None Then Continue For
                        Dim text As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text Is Nothing Then
                            dialog.DialogResult = DialogResult.OK
                        Else
                            messages.Add(text.GetValue(dialog))
                            dialog.DialogResult = answer
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
    End Sub

    Private Sub Click(ByVal name As String, Optional ByVal answer As DialogResult = DialogResult.OK)
        Answering(answer, Sub() DirectCast(Control(name), Button).PerformClick())
    End Sub

    ' A check box toggles itself in OnClick, which a mouse click calls.
    Private Sub ClickCheckBox(ByVal name As String)
        GetType(CheckBox).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Control(name), {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub OrderNumberCheckBox_TurnsItsTextBoxOffAndOnAgain()
        ClickCheckBox("Auftragscheib")
        Assert.False(Control("Auftragsnr").Enabled)
        ClickCheckBox("Auftragscheib")
        Assert.True(Control("Auftragsnr").Enabled)
    End Sub

    <Fact>
    Public Sub Abbrechen_ClosesTheWindow()
        Click("btnCancel")
        Assert.True(form.IsDisposed)
    End Sub

End Class
