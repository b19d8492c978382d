''' <summary>
''' Each test first calls InstallHost, which builds a temp host folder with an empty
''' Logic.VB.Main.dll in Common and registers it as installpath. One test checks that Main leaves
''' GSTPatchEditLotRates.exe in Common and that the program logs its start; the other blocks the
''' copy with a same-named folder and expects an Error window.
''' </summary>
Public Class ModMainTests

    ' Mono reads MONO_REGISTRY_PATH once, when the registry is first touched.
    Private Shared Function InstallHost() As String
        Dim root = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim common = Path.Combine(root, "host", "Common")
        Directory.CreateDirectory(common)
        File.WriteAllText(Path.Combine(common, "Logic.VB.Main.dll"), "")
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(root, "registry"))
        Registry.SetValue("HKEY_LOCAL_MACHINE\Software\CysaVia\nxeeZee", "installpath", Path.Combine(root, "host"))
        Return common
    End Function

    <Fact>
    Public Sub MainUnpacksAndStartsThePatchProgram()
        Dim common = InstallHost()

        GSTPatch.ModMain.Main()

        Dim log = Path.Combine(common, "GSTPatchEditLotRates.log")
        Assert.True(File.Exists(Path.Combine(common, "GSTPatchEditLotRates.exe")))
        ' The started program writes the log itself, possibly after Main returns, so this polls
        ' for up to 30 seconds.
        Assert.True(SpinWait.SpinUntil(Function() File.Exists(log) AndAlso File.ReadAllText(log).Contains("GSTPatchEditLotRates started"), 30000))
    End Sub

    <Fact>
    Public Sub MainShowsWhyThePatchCouldNotBeCopied()
        ' Mono copies into the outer folder, as cp does.
        Directory.CreateDirectory(Path.Combine(InstallHost(), "GSTPatchEditLotRates.exe", "GSTPatchEditLotRates.exe"))
        ' Main runs on its own thread because the error window holds it until closed.
        Dim run As New Thread(AddressOf GSTPatch.ModMain.Main)
        run.Start()
        SpinWait.SpinUntil(Function() Application.OpenForms.Count > 0 OrElse Not run.IsAlive)
        Dim box = Application.OpenForms(0)
        Assert.Equal("Error", box.Text)
        ' Closing is marshalled to the form's thread, which lets Main return for Join.
        box.Invoke(New MethodInvoker(AddressOf box.Close))
        run.Join()
    End Sub

End Class
