''' <summary>
''' Runs the whole install for registry setups written by SetWindows, then checks which programs the
''' StandInLines log shows were started, in which order and with which arguments, and the last line
''' of the form's log. The tests rely on the served download files under the www folder. They run
''' one at a time because they share registry keys and %Temp%.
''' </summary>
Public Class InstallTests
    <Fact>
    Public Sub Install64BitWithoutAccess()
        SetWindows("AMD64")
        ' With blnClickAgain the button is clicked again during the download, so an empty list
        ' means no message box appeared and the second click threw nothing.
        Assert.Empty(ClickGetTheApp(blnClickAgain:=True))
        Dim ran = StandInLines("obvovio.accde")
        Assert.Equal(3, ran.Length)
        ' The trailing space comes from StandIn logging the program path, a space, and its joined
        ' arguments, which are empty here.
        Assert.EndsWith("\accessruntime_4288-1001_x64_de-de.exe ", ran(0))
        Assert.EndsWith("\setup64.exe /VerySilent", ran(1))
        Assert.EndsWith("C:\Program Files\OBVOVIO\BIN\obvovio.accde ", ran(2))
        Assert.EndsWith("OBVOVIO Installation erfolgreich durchgeführt!", LogLines().Last())

        ' Access that left no class key, at an x86 path: the x86 runtime
        SetWindows("AMD64", Nothing, "C:\Program Files (x86)\Microsoft Office\root\Office16\")
        Assert.Empty(ClickGetTheApp())
        ran = StandInLines("obvovio.accde")
        Assert.Equal(3, ran.Length)
        Assert.EndsWith("\accessruntime_4288-1001_x86_de-de.exe ", ran(0))
        Assert.EndsWith("\setup32.exe /VerySilent", ran(1))
    End Sub

    <Fact>
    Public Sub Install32BitWithoutAccess()
        SetWindows("x86")
        Assert.Empty(ClickGetTheApp())
        Dim ran = StandInLines("obvovio.accde")
        Assert.Equal(3, ran.Length)
        Assert.EndsWith("\accessruntime_4288-1001_x86_de-de.exe ", ran(0))
        Assert.EndsWith("\setup32.exe /VerySilent", ran(1))
        Assert.EndsWith("C:\Program Files\OBVOVIO\BIN\obvovio.accde ", ran(2))
    End Sub

    <Fact>
    Public Sub Install64BitWith32BitAccess2016()
        SetWindows("AMD64", "Access.Application.16", "C:\Program Files (x86)\Microsoft Office\root\Office16\")
        Assert.Empty(ClickGetTheApp())
        Dim ran = StandInLines("obvovio.accde")
        ' Only two programs ran and no runtime installer, because Access is already registered;
        ' the 32-bit setup is expected for the x86 Office path.
        Assert.Equal(2, ran.Length)
        Assert.EndsWith("\setup32.exe /VerySilent", ran(0))
        Assert.Contains(LogLines(), Function(line) line.EndsWith("Access Version ist vorhanden: 2016"))
    End Sub

    <Fact>
    Public Sub UnknownArchitectureAsksForTheFaq()
        SetWindows("ARM64")
        ' ARM64 gets one box captioned Hinweis, and answering Yes starts a program with the FAQ
        ' address.
        Assert.Equal({"Hinweis"}, ClickGetTheApp("Yes"))
        Assert.EndsWith("support/faq ", StandInLines("faq").Single())
        Assert.Contains("(mit FAQ)", LogLines().Last())

        Assert.Equal({"Hinweis"}, ClickGetTheApp("No"))
        ' Without an argument StandInLines returns at once, and ClickGetTheApp has cleared %Temp%,
        ' so empty means nothing was started.
        Assert.Empty(StandInLines())
        Assert.Contains("(ohne FAQ)", LogLines().Last())
    End Sub

    <Fact>
    Public Sub OldAccessStops()
        SetWindows("AMD64", "Access.Application.14")
        ' Access.Application.14 gets one box, and No ends the run before anything is started.
        Assert.Equal({"Hinweis"}, ClickGetTheApp("No"))
        Assert.Empty(StandInLines())
        Assert.Contains("Abbruch (ohne Infos)", LogLines().Last())
    End Sub

    <Fact>
    Public Sub FailedDownloadStartsNothing()
        SetWindows("AMD64")
        Dim strServed = Environ("Temp") & "/../www/downloads/64Bit/accessruntime_4288-1001_x64_de-de.exe"
        ' Hides the served runtime so its download fails; the Finally restores it even if the
        ' assertion fails, so later tests still find it.
        File.Move(strServed, strServed & ".away")
        Try
            ' A failed download is expected to show exactly two message boxes.
            Assert.Equal(2, ClickGetTheApp().Count)
        Finally
            File.Move(strServed & ".away", strServed)
        End Try
        Assert.Empty(StandInLines())
        Assert.Contains("Fehler beim runterladen von Access 64 Bit", LogLines().Last())
    End Sub
End Class
