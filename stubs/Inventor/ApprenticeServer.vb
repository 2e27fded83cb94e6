' Stands in for Inventor's Apprentice Server, the COM server of a CAD system that these machines
' lack. It holds only the members that Form1 calls and works on plain text files: in a document
' (.idw, .iam, .ipt) each line "Name=Value" is a property of its one property set, in file order,
' and each other non-empty line is the path of a referenced document, relative to the document's
' own folder or absolute.
Public Class ApprenticeServerComponent

    Private ReadOnly openDocuments As New Dictionary(Of String, ApprenticeServerDocument)

    ''' <summary>
    ''' Reads the document once; until Close, a file reached again gives the same object.
    ''' </summary>
    Public Function Open(ByVal fullFileName As String) As ApprenticeServerDocument
        Dim fullName As String = Path.GetFullPath(fullFileName)
        If Not openDocuments.ContainsKey(fullName) Then openDocuments(fullName) = New ApprenticeServerDocument(Me, fullName)
        Return openDocuments(fullName)
    End Function

    Public ReadOnly Property FileSaveAs As FileSaveAs
        Get
            Return New FileSaveAs
        End Get
    End Property

    Public Sub Close()
        openDocuments.Clear()
    End Sub

End Class

Public Class ApprenticeServerDocument

    Private ReadOnly component As ApprenticeServerComponent
    Friend ReadOnly Properties As New PropertySet
    Friend ReadOnly ReferencePaths As New List(Of String)

    Friend Sub New(ByVal component As ApprenticeServerComponent, ByVal fullFileName As String)
        Me.component = component
        Me.FullFileName = fullFileName
        For Each line As String In File.ReadAllLines(fullFileName)
            Dim separator As Integer = line.IndexOf("=")
            If separator >= 0 Then
                Properties.Items.Add(New [Property](line.Substring(0, separator), line.Substring(separator + 1)))
            ElseIf line.Trim() <> "" Then
                ReferencePaths.Add(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(fullFileName), line.Trim())))
            End If
        Next
    End Sub

    Public ReadOnly Property FullFileName As String

    Public ReadOnly Property PropertySets As PropertySets
        Get
            Return New PropertySets From {Properties}
        End Get
    End Property

    ''' <summary>
    ''' Every document referenced directly or through others, once each.
    ''' </summary>
    Public ReadOnly Property AllReferencedDocuments As ApprenticeServerDocuments
        Get
            Dim found As New ApprenticeServerDocuments
            AddReferences(found)
            Return found
        End Get
    End Property

    Private Sub AddReferences(ByVal found As ApprenticeServerDocuments)
        For Each referencePath As String In ReferencePaths
            Dim document As ApprenticeServerDocument = component.Open(referencePath)
            If document IsNot Me AndAlso Not found.Contains(document) Then
                found.Add(document)
                document.AddReferences(found)
            End If
        Next
    End Sub

End Class

Public Class ApprenticeServerDocuments
    Inherits List(Of ApprenticeServerDocument)
End Class

Public Class PropertySets
    Inherits List(Of PropertySet)
End Class

Public Class PropertySet

    Friend ReadOnly Items As New List(Of [Property])

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    ''' <summary>
    ''' Counted from 1.
    ''' </summary>
    Public ReadOnly Property Item(ByVal index As Integer) As [Property]
        Get
            Return Items(index - 1)
        End Get
    End Property

End Class

Public Class [Property]

    Friend Sub New(ByVal name As String, ByVal value As Object)
        Me.Name = name
        Me.Value = value
    End Sub

    Public ReadOnly Property Name As String

    ''' <summary>
    ''' A new value lives in memory until a copy is saved.
    ''' </summary>
    Public Property Value As Object

End Class

Public Class FileSaveAs

    Private ReadOnly newFullFileNames As New Dictionary(Of ApprenticeServerDocument, String)

    Public Sub AddFileToSave(ByVal document As ApprenticeServerDocument, ByVal newFullFileName As String)
        newFullFileNames(document) = newFullFileName
    End Sub

    ''' <summary>
    ''' Writes each added document to its new name with its current property values. A reference
    ''' to a document of the same save points at that document's copy, any other at the file it
    ''' named. The originals are not touched.
    ''' </summary>
    Public Sub ExecuteSaveCopyAs()
        Dim newNamesByOldName As New Dictionary(Of String, String)
        For Each entry As KeyValuePair(Of ApprenticeServerDocument, String) In newFullFileNames
            newNamesByOldName(entry.Key.FullFileName) = entry.Value
        Next
        For Each entry As KeyValuePair(Of ApprenticeServerDocument, String) In newFullFileNames
            Dim lines As New List(Of String)
            For Each documentProperty As [Property] In entry.Key.Properties.Items
                lines.Add(documentProperty.Name & "=" & documentProperty.Value)
            Next
            For Each referencePath As String In entry.Key.ReferencePaths
                lines.Add(If(newNamesByOldName.ContainsKey(referencePath), newNamesByOldName(referencePath), referencePath))
            Next
            File.WriteAllLines(entry.Value, lines)
        Next
    End Sub

End Class
