' Stand-in for the host product's patch program GSTPatchEditLotRates.exe: when started it appends one line
' to GSTPatchEditLotRates.log beside itself, so that its start can be seen.
Module Program

    Sub Main()
        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GSTPatchEditLotRates.log"),
                              "GSTPatchEditLotRates started " & Date.Now.ToString("s") & Environment.NewLine)
    End Sub

End Module
