Public Class ModMainTests

    <Fact>
    Public Sub MainUnpacksAndStartsThePatchProgram()
        Dim root = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim common = Path.Combine(root, "host", "Common")
        Directory.CreateDirectory(common)
        File.WriteAllText(Path.Combine(common, "Logic.VB.Main.dll"), "")
        ' Mono reads this once, when the registry is first touched.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(root, "registry"))
        Registry.SetValue("HKEY_LOCAL_MACHINE\Software\CysaVia\nxeeZee", "installpath", Path.Combine(root, "host"))

        GSTPatch.ModMain.Main()

        Dim log = Path.Combine(common, "GSTPatchEditLotRates.log")
        Dim waited = Stopwatch.StartNew()
        Do Until File.Exists(log) OrElse waited.Elapsed.TotalSeconds > 30
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(File.Exists(Path.Combine(common, "GSTPatchEditLotRates.exe")))
        Assert.Contains("GSTPatchEditLotRates started", File.ReadAllText(log))
    End Sub

End Class
