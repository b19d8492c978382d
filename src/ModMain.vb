' Runs a patch by unpacking an embedded archive into the installed program's Common folder and
' then starting it. A new, uniquely named folder is made under the temp directory, and the install
' path is read from the registry. Extraction only runs if the main library already exists in that
' Common folder. The zip library is itself an embedded resource, loaded at run time and driven
' through late binding. Any exception shows its message in a box before the application exits.
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

Public Module ModMain

    Public Sub Main()
        StartInstaller()
    End Sub

    Private Sub StartInstaller()
        Try
            Dim tempPath As String = Path.GetTempPath()
            ' GetTempFileName creates an empty file with a unique name; its base name is reused as
            ' the folder name, and the placeholder file is then deleted.
            Dim tempFile = Path.GetTempFileName()
            Dim extractionFolderName = Path.GetFileNameWithoutExtension(tempFile)
            File.Delete(tempFile)
            tempPath = Path.Combine(tempPath, extractionFolderName)
            If Not Directory.Exists(tempPath) Then
                Directory.CreateDirectory(tempPath)
            End If

            ' With an empty value, Path.Combine yields the relative path "Common", so the check
            ' resolves against the current directory.
            Dim installationLocation As String = CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\Software\CysaVia\nxeeZee", "installpath", ""))
            Dim commonFolderLocation As String = Path.Combine(installationLocation, "Common")
            Dim mainDll As String = Path.Combine(commonFolderLocation, "Logic.VB.Main.dll")

            If File.Exists(mainDll) = False Then
                MsgBox("Patch cannot be run. Logic installation files are missing", MsgBoxStyle.Information, "GST Patch")
                Application.Exit()
                Return
            End If

            ExtractInstallationFiles(tempPath)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
        Finally
        End Try
        Application.Exit()
    End Sub

    Private Sub ExtractInstallationFiles(folderName As String, Optional maxTime As Integer = 7)
        If Directory.Exists(folderName) = False Then
            Directory.CreateDirectory(folderName)
        End If

        Dim installationLocation As String = CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\Software\CysaVia\nxeeZee", "installpath", ""))
        Dim commonFolderLocation As String = Path.Combine(installationLocation, "Common")

        Try
            File.WriteAllBytes(Path.Combine(folderName, "C1.C1Zip.2.dll"), My.Resources.C1_C1Zip_2)
            File.WriteAllBytes(Path.Combine(folderName, "GSTPatchEditLotRates.zip"), My.Resources.GSTPatchEditLotRates)

            Dim c1ZipAsm As Assembly = Assembly.LoadFrom(Path.Combine(folderName, "C1.C1Zip.2.dll"))

            ' The type name is built as "C1.C1Zip.C1ZipFile"; if it is not found, nothing is
            ' extracted, but the launch check below still runs.
            Dim C1ZipFile = c1ZipAsm.GetType(String.Format("{0}.{1}", "C1.C1Zip", "C1ZipFile"))
            If C1ZipFile IsNot Nothing Then
                Dim c1ZipFileInstance As Object = Activator.CreateInstance(C1ZipFile)
                c1ZipFileInstance.Open(Path.Combine(folderName, "GSTPatchEditLotRates.zip"))
                ' These calls are late-bound on Object, so members are resolved only at run time.
                For Each zipEntry In c1ZipFileInstance.Entries
                    zipEntry.Extract(Path.Combine(folderName, zipEntry.FileName))
                    If File.Exists(Path.Combine(folderName, zipEntry.FileName)) Then
                        ' Every entry is copied to the same target with overwrite on, so the last
                        ' extracted entry wins.
                        File.Copy(Path.Combine(folderName, zipEntry.FileName), Path.Combine(commonFolderLocation, "GSTPatchEditLotRates.exe"), True)
                    End If
                Next
                c1ZipFileInstance.Close()
            End If

            Dim ExeCreated As String = Path.Combine(commonFolderLocation, "GSTPatchEditLotRates.exe")
            If File.Exists(ExeCreated) Then
                Process.Start(ExeCreated)
            End If
        Catch ex As Exception
            ' After this exit, control still returns to the caller, which calls Application.Exit
            ' again.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
            Application.Exit()
        End Try
        
    End Sub

End Module
