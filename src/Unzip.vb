' Unpacks a zip archive into a folder, overwriting files that are already there.
Imports System.IO.Compression

Public Class Unzip

    Private ReadOnly _zipFile As String
    Private ReadOnly _folder As String

    Public Sub New(zipFile As String, folder As String)
        _zipFile = zipFile
        _folder = folder
    End Sub

    Public Sub UnzipNow()
        Using archive As ZipArchive = ZipFile.OpenRead(_zipFile)
            For Each entry As ZipArchiveEntry In archive.Entries
                Dim target As String = Path.Combine(_folder, entry.FullName)
                ' An entry with an empty Name is a folder entry (its FullName ends in "/"), so
                ' only the folder is created.
                If entry.Name = "" Then
                    Directory.CreateDirectory(target)
                Else
                    ' Parent folders are created first because an archive need not list them as
                    ' entries of their own.
                    Directory.CreateDirectory(Path.GetDirectoryName(target))
                    ' True overwrites a file already at the target.
                    entry.ExtractToFile(target, True)
                End If
            Next
        End Using
    End Sub

End Class
