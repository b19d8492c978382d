' Stand-in for the outside zip library C1.C1Zip.2.dll: only the members that ModMain calls late-bound,
' unzipping for real through System.IO.Compression.
Public Class C1ZipFile

    Private archive As ZipArchive
    Public ReadOnly Entries As New List(Of C1ZipEntry)

    Public Sub Open(fileName As String)
        archive = ZipFile.OpenRead(fileName)
        Entries.Clear()
        For Each entry In archive.Entries
            Entries.Add(New C1ZipEntry(entry))
        Next
    End Sub

    Public Sub Close()
        archive.Dispose()
    End Sub

End Class

Public Class C1ZipEntry

    Private ReadOnly entry As ZipArchiveEntry
    Public ReadOnly FileName As String

    Friend Sub New(entry As ZipArchiveEntry)
        Me.entry = entry
        FileName = entry.FullName
    End Sub

    Public Sub Extract(destFileName As String)
        entry.ExtractToFile(destFileName, True)
    End Sub

End Class
