''' <summary>
''' Drives Form1 as a user does: through its controls, with a timer that answers the dialogs that a
''' click or a keystroke opens.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh window, shown in the constructor and disposed in Dispose.
    ''' </summary>
    Private ReadOnly form As New Form1
    ''' <summary>
    ''' A random folder under the temp path keeps each test's files apart from other tests.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ' The texts of the message boxes answered so far.
    Private ReadOnly messages As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(work)
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        ' The delete is recursive, so the B200 copies that the form writes under work are removed
        ' too.
        Directory.Delete(work, True)
    End Sub

    Private Function Control(ByVal name As String) As Control
        ' The string indexer searches only the form's direct children and gives Nothing when no
        ' control has that name.
        Return form.Controls(name)
    End Function

    ''' <summary>
    ''' Runs the action while a timer answers each message box with answer, keeping its text, and
    ''' the folder dialog with OK.
    ''' </summary>
    Private Sub Answering(ByVal answer As DialogResult, ByVal action As Action)
        ' The timer ticks on the UI thread, and its ticks still fire while a modal dialog runs its
        ' message loop, which is how a box opened inside action gets answered.
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    ' ToArray takes a copy first, because setting DialogResult closes the dialog
                    ' and changes Application.OpenForms during the loop.
                    For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                        ' The form and any dialog already answered are skipped, so a box that is
                        ' still closing on a later tick is not added to messages twice.
                        If dialog Is form OrElse dialog.DialogResult <> DialogResult.None Then Continue For
                        ' Only a message box carries the private msgbox_text field; any other open
                        ' dialog is treated as the folder dialog and accepted with OK.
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
            ' The action runs synchronously and returns only after every dialog it opened has been
            ' answered.
            action()
        End Using
    End Sub

    Private Sub Click(ByVal name As String, Optional ByVal answer As DialogResult = DialogResult.OK)
        ' PerformClick raises Click as a mouse click would, so the form's handlers and their
        ' message boxes run inside Answering.
        Answering(answer, Sub() DirectCast(Control(name), Button).PerformClick())
    End Sub

    Private Sub Type(ByVal name As String, ByVal text As String)
        ' Setting Text raises the form's text handlers, which may show a box; the Suchen test
        ' expects "Pfad wählen" from one of them.
        Answering(DialogResult.OK, Sub() Control(name).Text = text)
    End Sub

    ' Suchen..., with the folder picked in the dialog.
    Private Sub ChooseFolder(ByVal folder As String)
        ' The dialog is read from a non-public property so that SelectedPath can be preset before
        ' the button opens it.
        Dim dialog As FolderBrowserDialog = GetType(Form1).GetProperty("dlgFolderBrowser", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
        dialog.SelectedPath = folder
        Click("btnBrowse")
    End Sub

    Private Function Full(ByVal relativePath As String) As String
        ' GetFullPath normalizes the path, so it compares equal to the full paths that Open and
        ' the document reader build.
        Return Path.GetFullPath(Path.Combine(work, relativePath))
    End Function

    Private Sub Write(ByVal relativePath As String, ByVal ParamArray lines() As String)
        Directory.CreateDirectory(Path.GetDirectoryName(Full(relativePath)))
        File.WriteAllLines(Full(relativePath), lines)
    End Sub

    Private Function Read(ByVal relativePath As String) As String()
        Return File.ReadAllLines(Full(relativePath))
    End Function

    ' Every file under work with its text.
    Private Function Snapshot() As Dictionary(Of String, String)
        ' Keys are full paths, so the OK test can drop the B200 entries by prefix and compare the
        ' rest.
        Return Directory.GetFiles(work, "*", SearchOption.AllDirectories).ToDictionary(Function(name) name, Function(name) File.ReadAllText(name))
    End Function

    ''' <summary>
    ''' A100/ holds a drawing in a subfolder; it references an assembly, which references a part
    ''' named with A100, one whose name lacks it and one outside A100, in the sibling folder
    ''' A100_Norm. A100/OldVersions holds an old drawing. Then the window is filled in for
    ''' A100 -> B200 with order number 4711.
    ''' </summary>
    Private Sub MakeDesignAndFillIn()
        Write("A100_Norm/N1.ipt", "Part Number=N1", "Project=P1")
        Write("A100/A100-02.ipt", "Part Number=A100-02", "Project=P1")
        Write("A100/Teile/Schraube.ipt", "Part Number=Schraube", "Project=P1")
        ' The last reference is absolute and the others are relative to A100; the reader resolves
        ' all of them to full paths.
        Write("A100/A100-01.iam", "Part Number=A100-01", "Project=P1", "A100-02.ipt", "Teile/Schraube.ipt", Full("A100_Norm/N1.ipt"))
        Write("A100/A100-Zeichnungen/A100-01.idw", "Part Number=A100-01", "Project=P1", "../A100-01.iam")
        ' B200 ends up holding only 4 files, so this old drawing is not copied.
        Write("A100/OldVersions/A100-00.idw", "Part Number=A100-00", "Project=P1", "../A100-01.iam")
        ChooseFolder(Full("A100"))
        Type("txtOldStrg", "A100")
        Type("txtNewName", "B200")
        Type("Auftragsnr", "4711")
    End Sub

    ' A check box toggles itself in OnClick, which a mouse click calls.
    Private Sub ClickCheckBox(ByVal name As String)
        ' OnClick is protected, which is why reflection is used to call it.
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

    <Theory>
    <InlineData("A100", "B200_Frame")>
    <InlineData("X9", "B200")>
    Public Sub Zielpfad_IsTheParentFolderPlusTheRenamedFolderName(ByVal oldText As String, ByVal newFolderName As String)
        ' With A100_Frame picked, the fragment A100 gives the sibling folder B200_Frame; X9 does
        ' not occur in the name, so the whole folder name becomes B200.
        Directory.CreateDirectory(Full("A100_Frame"))
        ChooseFolder(Full("A100_Frame"))
        Type("txtOldStrg", oldText)
        Type("txtNewName", "B200")
        Assert.Equal(Full(newFolderName), Control("lblNewDesignPath").Text)
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub Suchen_PutsThePickedFolderInThePathBox_AfterFragmentsTypedWithoutOneAskedForIt()
        Type("txtOldStrg", "A100")
        ' When a fragment is typed before any folder is picked, the form asks for a path once and
        ' leaves the target label empty.
        Assert.Equal({"Pfad wählen"}, messages)
        Assert.Equal("", Control("lblNewDesignPath").Text)
        Type("txtNewName", "B200")
        ' The earlier prompt is cleared, so the final Empty check covers only picking the folder.
        messages.Clear()
        Directory.CreateDirectory(Full("A100"))
        ChooseFolder(Full("A100"))
        Assert.Equal(Full("A100"), Control("txtDirectoryPath").Text)
        Assert.Equal(Full("B200"), Control("lblNewDesignPath").Text)
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub OK_CopiesTheDesignRenamed_WithNewPartNumbersAndTheOrderNumber()
        MakeDesignAndFillIn()
        Dim originals As Dictionary(Of String, String) = Snapshot()
        Click("btnOK")
        Assert.Equal({"Kopieren erfolgreich beendet."}, messages)
        ' The drawing's ../A100-01.iam reference now points at the full path of the copied
        ' assembly, because that assembly was part of the same save.
        Assert.Equal({"Part Number=B200-01", "Project=4711", Full("B200/B200-01.iam")}, Read("B200/B200-Zeichnungen/B200-01.idw"))
        ' Schraube keeps its name but moves with its folder, while N1 lies outside A100 and stays
        ' referenced at its original path.
        Assert.Equal({"Part Number=B200-01", "Project=4711", Full("B200/B200-02.ipt"), Full("B200/Teile/Schraube.ipt"), Full("A100_Norm/N1.ipt")}, Read("B200/B200-01.iam"))
        Assert.Equal({"Part Number=B200-02", "Project=4711"}, Read("B200/B200-02.ipt"))
        ' Unlike the parts named with A100, Schraube keeps both of its properties.
        Assert.Equal({"Part Number=Schraube", "Project=P1"}, Read("B200/Teile/Schraube.ipt"))
        Assert.Equal(4, Directory.GetFiles(Full("B200"), "*", SearchOption.AllDirectories).Length)
        ' Every file outside B200 keeps its original text.
        Assert.Equal(originals, Snapshot().Where(Function(entry) Not entry.Key.StartsWith(Full("B200") & Path.DirectorySeparatorChar)))
    End Sub

    <Theory>
    <InlineData("BTschreiben", "Part Number=A100-02")>
    <InlineData("Auftragscheib", "Part Number=B200-02")>
    Public Sub OK_WithACheckBoxOff_KeepsThePropertiesItGuards(ByVal checkBox As String, ByVal partNumber As String)
        MakeDesignAndFillIn()
        ClickCheckBox(checkBox)
        Click("btnOK")
        ' With BTschreiben off, neither property of the part changes; with Auftragscheib off, only
        ' the order number is left out.
        Assert.Equal({partNumber, "Project=P1"}, Read("B200/B200-02.ipt"))
    End Sub

    <Fact>
    Public Sub OK_WithAnEmptyFragment_AsksForItAndWritesNothing()
        MakeDesignAndFillIn()
        Type("txtOldStrg", "")
        Click("btnOK")
        Assert.Equal({"Bitte Felder ausfüllen (mindestens 1 Zeichen von oben nach unten)"}, messages)
        Assert.False(Directory.Exists(Full("B200")))
    End Sub

    <Fact>
    Public Sub OK_WhenTheSourceFolderIsGone_SaysSo()
        MakeDesignAndFillIn()
        Directory.Delete(Full("A100"), True)
        Click("btnOK")
        Assert.Equal({"Der angegebene Pfad zur bestehenden Baugruppe existiert nicht!"}, messages)
        Assert.False(Directory.Exists(Full("B200")))
    End Sub

    <Fact>
    Public Sub OK_WhenTheTargetExists_AnsweredNo_WritesNothing()
        MakeDesignAndFillIn()
        Directory.CreateDirectory(Full("B200"))
        ' The overwrite question is answered No, so the existing target folder stays empty.
        Click("btnOK", DialogResult.No)
        Assert.Equal({"Der Zielpfad existiert bereits. Alle bestehenden Dateien werden überschrieben. Fortfahren?"}, messages)
        Assert.Empty(Directory.GetFileSystemEntries(Full("B200")))
    End Sub

End Class
