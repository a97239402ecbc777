' Shows the release notes, ReleaseNotes.txt next to the program, in a read-only text box.
Public Class ReleaseNotes
    Inherits Form

    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance

    Public Sub New()
        Dim notes As New TextBox With {
            .Multiline = True,
            .ReadOnly = True,
            .ScrollBars = ScrollBars.Vertical,
            .Dock = DockStyle.Fill
        }
        ' Looked up in the program's own folder. A missing file leaves the box empty and raises no
        ' error.
        Dim notesFile As String = Path.Combine(Application.StartupPath, "ReleaseNotes.txt")
        If File.Exists(notesFile) Then notes.Text = File.ReadAllText(notesFile)
        Text = "Release Notes - " & _utilities.SThisApplicationName
        Size = New Size(640, 480)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(notes)
    End Sub

End Class
