Imports System.IO
Imports Inventor

Public Class Form1

    ' Set once "Pfad wählen" has been shown, so that it isn't shown again on every keystroke.
    Private pathAsked As Boolean

    ''' <summary>
    ''' The path box is disabled in the designer, so this dialog is the only way to set the source
    ''' folder.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        dlgFolderBrowser.Description = "Select path of existing files."
        dlgFolderBrowser.ShowDialog()
        Dim selectedDir As String
        selectedDir = dlgFolderBrowser.SelectedPath
        If selectedDir <> "" Then
            txtDirectoryPath.Text = selectedDir
            UpdateNewProjectName()
        End If

    End Sub

    Private Sub txtDirectoryPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDirectoryPath.TextChanged
        UpdateNewProjectName()
    End Sub


    Private Sub txtNewName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNewName.TextChanged
        UpdateNewProjectName()
    End Sub


    Private Sub txtOldStrg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOldStrg.TextChanged
        UpdateNewProjectName()
    End Sub

    Private Sub UpdateNewProjectName()
        ' The new name of the project.
        Dim BaseDir As String = txtDirectoryPath.Text
        ' This is the parent folder with its trailing path separator, e.g. "C:\Proj\A100" gives
        ' "C:\Proj\". It is empty when the text has no path separator.
        BaseDir = BaseDir.Substring(0, BaseDir.LastIndexOf(Path.DirectorySeparatorChar) + 1)


        If BaseDir <> "" Then
            Dim directory As String = ""
            directory = txtDirectoryPath.Text.Substring(txtDirectoryPath.Text.LastIndexOf(Path.DirectorySeparatorChar) + 1)
            Dim newDirectory As String

            ' Remove the existing project name (obtained from directory).

            newDirectory = directory
            If txtNewName.Text <> "" And txtOldStrg.Text <> "" Then
                newDirectory = newDirectory.Replace(txtOldStrg.Text, txtNewName.Text)
                ' If the fragment isn't in the folder name, the new text replaces the whole name.
                ' For example, "A100_Frame" with old "A100" and new "B200" gives "B200_Frame", but
                ' with old "X9" it gives "B200".
                If newDirectory = directory Then newDirectory = txtNewName.Text ' keine zeichenfolge vorhanden Ursprungsname
            Else
                newDirectory = txtNewName.Text

            End If

            ' btnOK checks and creates this label's text as the target folder. The same rule is
            ' repeated there for NewDesign, so both must stay in step.
            lblNewDesignPath.Text = BaseDir + newDirectory

        ElseIf Not pathAsked Then

            pathAsked = True
            MsgBox("Pfad wählen")
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' The buttons stay disabled while copying so a second click can't start another run. Every
    ''' exit path below turns them back on.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        btnOK.Enabled = False
        btnCancel.Enabled = False
        If txtNewName.Text <> "" And txtOldStrg.Text <> "" Then
            'Inventor
            Dim oApprComp As ApprenticeServerComponent = Nothing
            Try

                ' Get information of existing design.
                If Not Directory.Exists(txtDirectoryPath.Text) Then
                    MsgBox("Der angegebene Pfad zur bestehenden Baugruppe existiert nicht!")
                    btnOK.Enabled = True
                    btnCancel.Enabled = True
                    Return
                End If

                ' Verify the destination folder doesn't already exist.
                If Directory.Exists(lblNewDesignPath.Text) Then
                    ' When the user confirms, files with the same target names are overwritten.
                    If MsgBox("Der Zielpfad existiert bereits. Alle bestehenden Dateien werden überschrieben. Fortfahren?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        btnOK.Enabled = True
                        btnCancel.Enabled = True
                        Return
                    End If
                Else
                    Try
                        Directory.CreateDirectory(lblNewDesignPath.Text)
                    Catch ex As Exception
                        MsgBox("Erstellung des neuen Pfades ist nicht möglich: """ & lblNewDesignPath.Text & """")
                        btnOK.Enabled = True
                        btnCancel.Enabled = True
                        Return
                    End Try

                End If

                ' Get the search path and project name.

                Dim OldBaseDir As String
                OldBaseDir = txtDirectoryPath.Text
                Dim OldDesign As String
                OldDesign = OldBaseDir.Substring(OldBaseDir.LastIndexOf(Path.DirectorySeparatorChar) + 1) ' Enthält keine zeichenfolge altname vorhanden
                Dim NewDesign As String
                NewDesign = OldDesign.Replace(txtOldStrg.Text, txtNewName.Text)
                ' This is the same fallback as in UpdateNewProjectName, so that BaseDir +
                ' NewDesign matches the target folder shown in the label.
                If NewDesign = OldDesign Then NewDesign = txtNewName.Text
                Dim BaseDir As String
                BaseDir = OldBaseDir.Substring(0, OldBaseDir.LastIndexOf(Path.DirectorySeparatorChar) + 1)

                Dim DrawFiles() As String
                Dim file As String
                ' Drawings are collected from every subfolder of the source folder.
                DrawFiles = Directory.GetFiles(BaseDir + OldDesign, "*.idw", SearchOption.AllDirectories)


                ' Create the component object as an apprentice server in invisible mode.
                oApprComp = New ApprenticeServerComponent

                For Each file In DrawFiles
                    ' Any path containing "OldVersions" is skipped. The match is case-sensitive.
                    If file.IndexOf("OldVersions") = -1 Then

                        Dim oDrawDoc As ApprenticeServerDocument
                        oDrawDoc = oApprComp.Open(file)

                        ' Determine the files path.
                        Dim CurrentFilePath As String
                        CurrentFilePath = oDrawDoc.FullFileName

                        ' The path is relative to the source folder and starts with a path separator,
                        ' e.g. "C:\Proj\A100\Sub\A100-01.idw" gives "\Sub\A100-01.idw".
                        Dim FileLocation As String = CurrentFilePath.Substring(txtDirectoryPath.Text.Length)

                        ' Determine the location of the file, relative to the main project.
                        Dim SubLocation As String
                        ' Every occurrence of the fragment is replaced, in subfolder names as well
                        ' as in the file name.
                        SubLocation = FileLocation.Replace(txtOldStrg.Text, txtNewName.Text) ' zeichen ersetzen
                        Dim FileName As String
                        FileName = SubLocation.Substring(SubLocation.LastIndexOf(Path.DirectorySeparatorChar) + 1)

                        If BTschreiben.Checked Then

                            Dim oDrawPropSets As PropertySets
                            oDrawPropSets = oDrawDoc.PropertySets

                            Dim oDrawPropSet As PropertySet
                            For Each oDrawPropSet In oDrawPropSets
                                For i As Integer = 1 To oDrawPropSet.Count
                                    ' Dropping four characters removes a three-letter extension,
                                    ' e.g. "B200-01.idw" gives "B200-01". Properties are set
                                    ' before the save so that the copy carries them.
                                    If oDrawPropSet.Item(i).Name = "Part Number" Then oDrawPropSet.Item(i).Value = FileName.Substring(0, FileName.Length - 4)
                                    If oDrawPropSet.Item(i).Name = "Project" And Auftragscheib.Checked Then oDrawPropSet.Item(i).Value = Auftragsnr.Text
                                Next
                            Next

                        End If

                        ' Create a file saveas object.
                        Dim oDrawFileSaveAs As FileSaveAs
                        oDrawFileSaveAs = oApprComp.FileSaveAs

                        ' Determine the location of the file, this works only for sub files though as this location is not changed as only the main folder will be renamed (same as main project file)
                        ' The target path is the parent folder, the new design folder and the
                        ' renamed relative path, e.g. "C:\Proj\" + "B200" + "\Sub\B200-01.idw".
                        CurrentFilePath = BaseDir + NewDesign + SubLocation ' entnimmt eigentlich nur das namensschema, damit er künstlich die searchpath verändern kann

                        ' Add the file to the file save as object.
                        oDrawFileSaveAs.AddFileToSave(oDrawDoc, CurrentFilePath)


                        ' Get the list of parts in the sub-project.
                        ' Update for each refered document in the current document add it to be renamed
                        Dim oSubReferencedDocs As ApprenticeServerDocuments
                        oSubReferencedDocs = oDrawDoc.AllReferencedDocuments

                        ' Ensure the file is located under the main project folder.
                        If Directory.Exists(CurrentFilePath.Substring(0, CurrentFilePath.LastIndexOf(Path.DirectorySeparatorChar) + 1)) = False Then
                            Try

                                Directory.CreateDirectory(CurrentFilePath.Substring(0, CurrentFilePath.LastIndexOf(Path.DirectorySeparatorChar) + 1))
                            Catch ex As Exception
                                MsgBox("Erstellung des neuen Pfades für die Datei ist nicht möglich: """ & CurrentFilePath & """")
                                btnOK.Enabled = True
                                btnCancel.Enabled = True
                                ' Leaving here keeps the drawings already copied in earlier
                                ' passes.
                                Return
                            End Try

                        End If


                        For Each oReferencedDoc As ApprenticeServerDocument In oSubReferencedDocs
                            ' Determine the files path.
                            Dim CurrentRefFilePath As String
                            CurrentRefFilePath = oReferencedDoc.FullFileName


                            ' Only references inside the source folder are added to the save.
                            ' Files outside it are not copied.
                            If CurrentRefFilePath.StartsWith(txtDirectoryPath.Text & Path.DirectorySeparatorChar) Then
                                Dim RefFileLocation As String = CurrentRefFilePath.Substring(txtDirectoryPath.Text.Length)
                                Dim NewRefFileLocation As String = RefFileLocation.Replace(txtOldStrg.Text, txtNewName.Text)
                                'Namen speichern
                                Dim RefFileName As String
                                RefFileName = NewRefFileLocation.Substring(NewRefFileLocation.LastIndexOf(Path.DirectorySeparatorChar) + 1)

                                ' Unlike the drawing, a referenced file only gets new properties
                                ' when its relative path contains the fragment.
                                If NewRefFileLocation <> RefFileLocation And BTschreiben.Checked Then
                                    Dim oRefDocPropSets As PropertySets
                                    oRefDocPropSets = oReferencedDoc.PropertySets

                                    Dim oRefDocPropSet As PropertySet
                                    For Each oRefDocPropSet In oRefDocPropSets
                                        For i As Integer = 1 To oRefDocPropSet.Count ' Whiledurchlauf mit allen Parametern (Includer sind enthalten)
                                            ' This assumes a four-character extension such as
                                            ' ".ipt" or ".iam".
                                            If oRefDocPropSet.Item(i).Name = "Part Number" Then oRefDocPropSet.Item(i).Value = RefFileName.Substring(0, RefFileName.Length - 4)
                                            If oRefDocPropSet.Item(i).Name = "Project" And Auftragscheib.Checked Then oRefDocPropSet.Item(i).Value = Auftragsnr.Text
                                        Next
                                    Next
                                End If

                                ' Determine the location of the file, relative to the main project.
                                CurrentRefFilePath = BaseDir + NewDesign + NewRefFileLocation ' entnimmt eigentlich nur das namensschema, damit er künstlich die searchpath verändern kann

                                ' Ensure the file is located under the main project folder.
                                If Directory.Exists(CurrentRefFilePath.Substring(0, CurrentRefFilePath.LastIndexOf(Path.DirectorySeparatorChar) + 1)) = False Then
                                    Try

                                        Directory.CreateDirectory(CurrentRefFilePath.Substring(0, CurrentRefFilePath.LastIndexOf(Path.DirectorySeparatorChar) + 1))
                                    Catch ex As Exception
                                        MsgBox("Erstellung des neuen Pfades für die Datei ist nicht möglich: """ & CurrentRefFilePath & """")
                                        btnOK.Enabled = True
                                        btnCancel.Enabled = True
                                        Return
                                    End Try

                                End If

                                ' Add the file to the file save as object.
                                oDrawFileSaveAs.AddFileToSave(oReferencedDoc, CurrentRefFilePath)
                            End If
                        Next


                        ' Save the files to the new project location.
                        oDrawFileSaveAs.ExecuteSaveCopyAs()
                        ' Close all open documents.
                        oApprComp.Close()
                    End If
                Next

                MsgBox("Kopieren erfolgreich beendet.")
            Catch ex As Exception
                ' Any failure ends the whole run. Copies already written stay in the target
                ' folder.
                MsgBox("Es ist ein unerwarteter Fehler aufgetreten.")
            Finally
                ' A run that ends early also closes the documents it left open.
                If oApprComp IsNot Nothing Then oApprComp.Close()
            End Try
        Else
            MsgBox("Bitte Felder ausfüllen (mindestens 1 Zeichen von oben nach unten)")
        End If
        btnOK.Enabled = True
        btnCancel.Enabled = True

    End Sub

    ''' <summary>
    ''' The order number box is editable only while its checkbox is checked.
    ''' </summary>
    Private Sub Auftragscheib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Auftragscheib.Click
        If Auftragscheib.Checked = False Then
            Auftragsnr.Enabled = False
        Else
            Auftragsnr.Enabled = True
        End If

    End Sub
End Class
