' Stand-in for the Windows programs that frmMain starts: the Access Runtime installers,
' the OBVOVIO setup (setup32.exe, setup64.exe) and MS Access opening obvovio.accde.
' One program, copied under each name.
Module StandIn
    Sub Main(ByVal args() As String)
        Dim strStartedAs As String = Environment.GetCommandLineArgs()(0)
        System.IO.File.AppendAllText(Environ("Temp") & "/standin.log", strStartedAs & " " & String.Join(" ", args) & vbLf)

        ' The setup installs OBVOVIO: here that is this program as obvovio.accde,
        ' setup32 on a 64-bit Windows in Program Files (x86)
        Dim strName As String = strStartedAs.Substring(strStartedAs.LastIndexOfAny({"/"c, "\"c}) + 1)
        If strName.StartsWith("setup") Then
            Dim strArchitecture = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Session Manager\Environment").GetValue("PROCESSOR_ARCHITECTURE")
            Dim strBin As String = If(strName.StartsWith("setup64") OrElse strArchitecture = "x86", "/Program Files/OBVOVIO/BIN", "/Program Files (x86)/OBVOVIO/BIN")
            System.IO.Directory.CreateDirectory(strBin)
            System.IO.File.Copy(Reflection.Assembly.GetEntryAssembly().Location, strBin & "/obvovio.accde", True)
        End If
    End Sub
End Module
