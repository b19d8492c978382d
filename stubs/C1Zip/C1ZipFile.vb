' Stand-in for the outside zip library C1.C1Zip.2.dll: only the members that ModMain calls late-bound,
' unzipping for real through System.IO.Compression.
Public Class C1ZipFile

    Public ReadOnly Entries As New List(Of C1ZipEntry)

    Public Sub Open(fileName As String)
        Entries.Clear()
        Using archive = ZipFile.OpenRead(fileName)
            For Each entry In archive.Entries
                Entries.Add(New C1ZipEntry(fileName, entry.FullName))
            Next
        End Using
    End Sub

End Class

Public Class C1ZipEntry

    Private ReadOnly zipFileName As String
    Public ReadOnly FileName As String

    Friend Sub New(zipFileName As String, fileName As String)
        Me.zipFileName = zipFileName
        Me.FileName = fileName
    End Sub

    Public Sub Extract(destFileName As String)
        Using archive = ZipFile.OpenRead(zipFileName)
            archive.GetEntry(FileName).ExtractToFile(destFileName, True)
        End Using
    End Sub

End Class
