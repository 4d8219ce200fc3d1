''' <summary>
''' Installs the program in one click: it detects whether Windows is 32 or 64 bit and which Access
''' version the registry reports. If no Access version is found, it downloads and runs the matching
''' Access runtime; it aborts for unlisted versions. It then downloads and silently runs the
''' matching setup and opens the installed database. All files are downloaded from SetupServer into
''' the user's temp folder. One shared WithEvents downloader drives the progress bar, and every step
''' is appended to a log file in that folder. The bitness chosen for Access sets which setup is
''' fetched and which install folder is opened.
''' </summary>
Public Class frmMain
    ' The setting SETUP_SERVER replaces the setup server
    Private Shared ReadOnly SetupServer As String = If(Environ("SETUP_SERVER"), "https://setup-server.example")
    ''' <summary>
    ''' The download URLs are built once, when the class is first used, so a SETUP_SERVER value set
    ''' after start-up has no effect.
    ''' </summary>
    Private Shared ReadOnly URLAccessRuntime32 As String = SetupServer & "/downloads/32Bit/accessruntime_4288-1001_x86_de-de.exe"
    Private Shared ReadOnly URLAccessRuntime64 As String = SetupServer & "/downloads/64Bit/accessruntime_4288-1001_x64_de-de.exe"

    Private Shared ReadOnly URL_SETUP_32 As String = SetupServer & "/downloads/32Bit/setup32.exe"
    Private Shared ReadOnly URL_SETUP_64 As String = SetupServer & "/downloads/64Bit/setup64.exe"


    Dim strTempPath = Environ("Temp")
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below stay attached; each time a new
    ''' WebFileDownloader is assigned, the handlers move to the new instance.
    ''' </summary>
    Dim WithEvents _Downloader As WebFileDownloader


    ''' <summary>
    ''' Application.Run blocks until the form closes, and only then does Application.Exit run.
    ''' </summary>
    Public Shared Sub Main()
        Application.EnableVisualStyles()

        Application.DoEvents()
        Application.Run(New frmMain())
        Application.Exit()


    End Sub

    ''' <summary>
    ''' The start button is shown here, so the user starts the install only once the form has
    ''' loaded.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "OBVOVIO Installation " + My.Application.Info.Version.ToString
        TextBox1.Text = "Das ist OBVOVIO:" & vbNewLine & vbNewLine
        TextBox1.Text = TextBox1.Text & "   - Schnell Protokolle schreiben." & vbNewLine
        TextBox1.Text = TextBox1.Text & "   - Keine Formatierungen." & vbNewLine
        TextBox1.Text = TextBox1.Text & "   - Schnelle Recherche über alle Beschlüsse." & vbNewLine
        TextBox1.Text = TextBox1.Text & "   - Aufgaben festhalten und überwachen." & vbNewLine
        TextBox1.Text = TextBox1.Text & "   - Ideen und Aufgabenpool." & vbNewLine
        TextBox1.Text = TextBox1.Text & "   - und vieles mehr..." & vbNewLine

        cmdStart.Show()
    End Sub

    ''' <summary>
    ''' The result carries a leading backslash so it can be appended straight to the temp path, e.g.
    ''' ".../64Bit/setup64.exe" gives "\setup64.exe" and then "&lt;Temp&gt;\setup64.exe". With no
    ''' slash it returns an empty string, which leaves only the temp folder path.
    ''' </summary>
    Private Function GetFileNameFromURL(ByVal URL As String) As String

        ' If the url contains no '/' then we will return an empty string
        If URL.IndexOf("/"c) = -1 Then Return String.Empty

        ' Otherwise we return whats after the last '/' charachter,
        ' this is very basic and currently it does not check for
        ' any special characters that cannot be used in a filename
        ' These invalid charachters are \ : / * ? " < > |
        Return "\" & URL.Substring(URL.LastIndexOf("/"c) + 1)

    End Function

    ''' <summary>
    ''' A size above Int32.MaxValue (about 2 GB) makes Convert.ToInt32 throw an OverflowException,
    ''' so the bar only supports files below that size.
    ''' </summary>
    Private Sub _Downloader_FileDownloadSizeObtained(ByVal iFileSize As Long) Handles _Downloader.FileDownloadSizeObtained
        ' Reset the progress bar to 0
        ProgBar.Value = 0
        ' Set the maximum value of the progress bar
        ' Convert.ToInt32 is used because .Maximum is an Integer value, not Int64
        ProgBar.Maximum = Convert.ToInt32(iFileSize)
    End Sub

    ''' <summary>
    ''' Setting Value to Maximum fills the bar even if the last progress event reported less than
    ''' the full size.
    ''' </summary>
    Private Sub _Downloader_FileDownloadComplete() Handles _Downloader.FileDownloadComplete
        ' Download has finished, set the progress bar to its maximum value
        ProgBar.Value = ProgBar.Maximum
    End Sub

    ''' <summary>
    ''' Failures reported through this event are only shown to the user and are not written to the
    ''' install log.
    ''' </summary>
    Private Sub _Downloader_FileDownloadFailed(ByVal ex As System.Exception) Handles _Downloader.FileDownloadFailed
        ' An error has occured, inform the user
        MessageBox.Show("An error has occured during download: " + ex.Message)
    End Sub

    ''' <summary>
    ''' The value must lie between 0 and Maximum, or the progress bar throws. That holds only if
    ''' FileDownloadSizeObtained has already set Maximum to the file size.
    ''' </summary>
    Private Sub _Downloader_AmountDownloadedChanged(ByVal iNewProgress As Long) Handles _Downloader.AmountDownloadedChanged
        ProgBar.Value = Convert.ToInt32(iNewProgress)
        ' Let the form redraw itslef so the download progress bar gets updated
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Reads the machine-wide PROCESSOR_ARCHITECTURE variable from the registry and returns "64",
    ''' "32" or "0" for any other value. If the key cannot be opened, the exception goes up to the
    ''' caller.
    ''' </summary>
    Private Function Check32_64_Bit() As String

        ' Check 32-64 Bit Version
        Dim key_Value As String = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Session Manager\Environment", False).GetValue("PROCESSOR_ARCHITECTURE"))

        ' The match is exact and case-sensitive, so "amd64" or "ARM64" both fall through to "0".
        Select Case key_Value
            Case ("AMD64") ' This is 64-bit
                Return ("64")

            Case ("x86") ' This is 32-bit
                Return ("32")

            Case Else
                Return ("0")

        End Select

    End Function

    ''' <summary>
    ''' Any exception from the registry lookup or the number parsing ends as "unknown". The caller
    ''' treats "unknown" as "no Access installed" and downloads the runtime.
    ''' </summary>
    Public Shared Function GetAccessVersionNiceName() As String
        Try
            Dim className = GetAccessClassName()
            Dim versionNumber = GetAccessVersionNumber(className)
            Select Case versionNumber
                Case 8
                    Return "97"
                Case 9
                    Return "2000"
                Case 10
                    Return "XP"
                Case 11
                    Return "2003"
                Case 12
                    Return "2007"
                Case 13
                    Return "2010"
                Case 14
                    Return "2010"
                Case 15
                    Return "2013"
                Case 16
                    Return "2016"
                Case Else
                    Return "unknown"
            End Select
        Catch ex As Exception
            Return "unknown"
        End Try
    End Function

    ''' <summary>
    ''' Reads the default value of the CurVer key, e.g. "Access.Application.16". A missing key
    ''' throws, which GetAccessVersionNiceName turns into "unknown".
    ''' </summary>
    Private Shared Function GetAccessClassName() As String
        Dim key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Access.Application\CurVer")
        If key Is Nothing Then Throw New ApplicationException("Can not find MS Access version number in registry")
        Return CStr(key.GetValue(""))
    End Function

    Public Shared Function GetAccessVersionNumber(ByVal ClassName As String) As Integer
        ' Trim up to and incl. last "."
        Dim tmp = ClassName
        ' Drops everything up to each dot in turn, e.g. "Access.Application.16" becomes
        ' "Application.16", then "16", and CInt gives 16. With no dot the whole name is parsed; a
        ' non-numeric rest makes CInt throw.
        While tmp.IndexOf(".") > -1
            tmp = tmp.Substring(tmp.IndexOf(".") + 1)
        End While
        Return CInt(tmp.Trim())
    End Function

    ''' <summary>
    ''' Runs the whole install on the UI thread in this order: log file, Windows bitness, Access
    ''' check or runtime install, setup download, silent setup, then opening the database. Every
    ''' abort closes the log and calls Application.Exit before leaving.
    ''' </summary>
    Sub cmdStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStart.Click

        Dim OS_Bit As String
        Dim OS_Bit_Access As String = "unknown"

        ' This local hides the field of the same name; both read the same Temp variable.
        Dim strTempPath As String = Environ("Temp")
        ProgBar.Visible = True
        cmdStart.Enabled = False

        'Logdatei anlegen und öffnen
        Dim objLogWriter As System.IO.StreamWriter = _
        My.Computer.FileSystem.OpenTextFileWriter(strTempPath & "\" & "Obvovio_Log.txt", True)
        ' The log is opened in append mode, so repeated runs add to the same file instead of
        ' replacing it.
        TextBox2.Text = "Log-Datei anlegen: " & strTempPath & "\" & "Obvovio_Log.txt"

        objLogWriter.WriteLine(Now & " " & "Start der Installation: ")

        ' Check 32-64 Bit Version
        TextBox2.Text = TextBox2.Text & vbNewLine & "Teste auf Betriebssystem..."

        OS_Bit = Check32_64_Bit()

        ' OS_Bit is a string here, so it is converted for the numeric comparison with 0. Only the
        ' "0" result from Check32_64_Bit gets in, and both answers end the program.
        If OS_Bit = 0 Then
            If MsgBox("Es konnte nicht festgestellt werden, ob Du ein 32 oder 64 Bit Betriebssystem auf Deinem Rechner installiert hast." & vbNewLine &
                      "Deshalb kann die Installation nicht fortgesetzt werden." & _
                      "Möchtest Du mehr Information bekommen, dann klicke auf 'Ja', mit 'nein' wird das Programm beendet.",
                      MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Hinweis") = MsgBoxResult.Yes Then
                Process.Start("https://www.setup-server.example/support/faq")
                objLogWriter.WriteLine(Now & " Kein gültiges Betriebssystem gefunden (mit FAQ): " & OS_Bit)
                objLogWriter.Close()
                Application.Exit()
                Exit Sub
            Else
                objLogWriter.WriteLine(Now & " Kein gültiges Betriebssystem gefunden (ohne FAQ): " & OS_Bit)
                objLogWriter.Close()
                Application.Exit()
                Exit Sub
            End If

        Else
            TextBox2.Text = TextBox2.Text & vbNewLine & "Windows ist als " & OS_Bit & " Bit Version installiert."
            objLogWriter.WriteLine(Now & " " & "Windows ist als " & OS_Bit & " Bit Version installiert.")
        End If

        ' Check MS Access installed
        Dim ms_access_ver As String

        TextBox2.Text = TextBox2.Text & vbNewLine & "Teste ob MS-Access auf dem Rechner installiert ist...."

        ' The nice name picks one of three paths: "unknown" installs the runtime, "2013" or "2016"
        ' keep the present Access, and any other name aborts.
        ms_access_ver = GetAccessVersionNiceName()
        objLogWriter.WriteLine(Now & " " & "Ergebnis Access-Version suche: " & ms_access_ver)

        TextBox2.Text = TextBox2.Text & "Ergbnis: " & ms_access_ver


        If ms_access_ver = "unknown" Then
            If OS_Bit = "32" Then
                Try

                    objLogWriter.WriteLine(Now & " " & "Download Access 32 Bit Runtime")
                    OS_Bit_Access = "32"
                    _Downloader = New WebFileDownloader()
                    _Downloader.DownloadFileWithProgress(URLAccessRuntime32, strTempPath & GetFileNameFromURL(URLAccessRuntime32))
                Catch ex As Exception
                    objLogWriter.WriteLine(Now & " " & "Fehler beim runterladen von Access 32 Bit: " & ex.Message)
                    MessageBox.Show("Error: " + ex.Message)
                    objLogWriter.Close()
                    Application.Exit()
                    Exit Sub
                End Try

            ElseIf OS_Bit = "64" Then
                ' The App Paths entry gives the folder of the installed Access. Here it is checked
                ' because a 32-bit Access may sit on 64-bit Windows from an earlier install.
                Dim regval = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE", "Path", Nothing)
                ' Any "86" in the path, e.g. from "Program Files (x86)", is taken to mean a 32-bit
                ' Access. In that case the 32-bit runtime is fetched even on 64-bit Windows.
                If InStr(regval, "86") <> 0 Then
                    objLogWriter.WriteLine(Now & " " & "32 Bit Access auf 64 Bit Windows gefunden!!!")
                    OS_Bit_Access = "32"
                    Try
                        _Downloader = New WebFileDownloader()
                        _Downloader.DownloadFileWithProgress(URLAccessRuntime32, strTempPath & GetFileNameFromURL(URLAccessRuntime32))
                    Catch ex As Exception
                        objLogWriter.WriteLine(Now & " " & "Fehler beim runterladen von Access 32 Bit: " & ex.Message)
                        objLogWriter.Close()
                        MessageBox.Show("Error: " + ex.Message)
                        Application.Exit()
                        Exit Sub
                    End Try
                Else
                    objLogWriter.WriteLine(Now & " " & "64 Bit Access herunterladen...")
                    OS_Bit_Access = "64"
                    Try
                        _Downloader = New WebFileDownloader()
                        _Downloader.DownloadFileWithProgress(URLAccessRuntime64, strTempPath & GetFileNameFromURL(URLAccessRuntime64))


                    Catch ex As Exception
                        objLogWriter.WriteLine(Now & " " & "Fehler beim runterladen von Access 64 Bit:" & ex.Message)
                        objLogWriter.Close()
                        MessageBox.Show("Error: " + ex.Message)
                        Application.Exit()
                        Exit Sub
                    End Try
                End If


            Else
                ' This branch only shows a message. OS_Bit_Access stays "unknown", so the code
                ' below goes on to the 64-bit runtime.
                MsgBox("Fehler: kein OS gefunden! :" & OS_Bit)
            End If

            'Start Installation of Access
            Dim setupACCESSv15 As Process
            ' Process.Start expects the runtime file at the same temp path the download was given,
            ' so this path must be built the same way.
            If OS_Bit_Access = "32" Then
                objLogWriter.WriteLine(Now & " " & "Start Installation Access Runtime 32 Bit")
                setupACCESSv15 = Process.Start(strTempPath & GetFileNameFromURL(URLAccessRuntime32))
            Else

                objLogWriter.WriteLine(Now & " " & "Start Installation Access Runtime 64 Bit")
                setupACCESSv15 = Process.Start(strTempPath & GetFileNameFromURL(URLAccessRuntime64))
            End If
            ' Blocks the UI thread until the runtime installer exits. The setup download therefore
            ' only begins after Access is in place.
            setupACCESSv15.WaitForExit()
            objLogWriter.WriteLine(Now & " " & "Installation Access Runtime abgeschlossen: ")

        ElseIf (ms_access_ver = "2016") Or (ms_access_ver = "2013") Or (ms_access_ver = "2019") Then
            objLogWriter.WriteLine(Now & " " & "Access Version ist vorhanden: " & ms_access_ver)
            ' On 64-bit Windows the registry path decides the Access bitness, with the same "86"
            ' rule as above. On 32-bit Windows the bitness can only be 32.
            If OS_Bit = "64" Then
                Dim regval = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE", "Path", Nothing)
                objLogWriter.WriteLine(Now & " " & "Registry Value ist: " & regval)
                If InStr(regval, "86") <> 0 Then
                    objLogWriter.WriteLine(Now & " " & "32 Bit Access auf 64 Bit Windows gefunden!!!")
                    OS_Bit_Access = "32"
                Else
                    objLogWriter.WriteLine(Now & " " & "64 Bit Access auf 64 Bit Windows gefunden!!!")
                    OS_Bit_Access = "64"
                End If
            ElseIf OS_Bit = "32" Then
                OS_Bit_Access = "32"
            End If
        Else
            If MsgBox("MS-Access konnte nicht installiert werden, " & vbNewLine &
                      "weil wahrschein eine alte MS-Access Version auf dem Rechner gefunden wurde." & _
                      "Deshalb kann die Installation nicht fortgesetzt werden." & _
                      "Möchtest Du mehr Information bekommen, dann klicke auf 'Ja', mit 'nein' wird das Propgramm beendet.",
                      MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Hinweis") = MsgBoxResult.Yes Then
                objLogWriter.WriteLine(Now & " " & "Abbruch (mit Infos)  weil Access nicht installiert werden konnte! ")
                objLogWriter.Close()
                Process.Start("https://www.setup-server.example/support/faq")
                Application.Exit()
                Exit Sub
            Else
                objLogWriter.WriteLine(Now & " " & "Abbruch (ohne Infos)  weil Access nicht installiert werden konnte! ")

                objLogWriter.Close()
                Application.Exit()
                Exit Sub
            End If
        End If

        'Download Telralin.exe from internet

        If OS_Bit = "32" Then
            ' On 32-bit Windows the 32-bit setup is always used, and OS_Bit_Access is forced to
            ' "32" for the launch step below.
            objLogWriter.WriteLine(Now & " " & "Lade die Setup-Routine von Obvovio in 32 Bit herunter...")
            TextBox2.Text = TextBox2.Text & vbNewLine & "Lade Setup-Rountine für 32 Bit..."
            OS_Bit_Access = "32"
            Try
                _Downloader = New WebFileDownloader()
                _Downloader.DownloadFileWithProgress(URL_SETUP_32, strTempPath & GetFileNameFromURL(URL_SETUP_32))
            Catch ex As Exception
                objLogWriter.WriteLine(Now & " " & "Fehler beim Download TelraLin.exe (32 Bit) :" & ex.Message)
                objLogWriter.Close()
                MessageBox.Show("Error: " + ex.Message)
                Application.Exit()
                Exit Sub
            End Try
        ElseIf OS_Bit_Access = "32" Then
            ' This branch covers 32-bit Access on 64-bit Windows, which also needs the 32-bit
            ' setup.
            objLogWriter.WriteLine(Now & " " & "Lade die Setup-Routine von Obvovio in 32 Bit herunter...")
            TextBox2.Text = TextBox2.Text & vbNewLine & "Lade Setup-Rountine für 32 Bit..."
            Try
                _Downloader = New WebFileDownloader()
                _Downloader.DownloadFileWithProgress(URL_SETUP_32, strTempPath & GetFileNameFromURL(URL_SETUP_32))
            Catch ex As Exception
                objLogWriter.WriteLine(Now & " " & "Fehler beim Download TelraLin.exe (32 Bit) :" & ex.Message)
                objLogWriter.Close()
                MessageBox.Show("Error: " + ex.Message)
                Application.Exit()
                Exit Sub
            End Try

        ElseIf OS_Bit_Access = "64" Then
            objLogWriter.WriteLine(Now & " " & "Lade die Setup-Routine von TelraLin in 64 Bit herunter...")
            TextBox2.Text = TextBox2.Text & vbNewLine & "Lade Setup-Rountine für 64 Bit..."

            Try
                _Downloader = New WebFileDownloader()
                _Downloader.DownloadFileWithProgress(URL_SETUP_64, strTempPath & GetFileNameFromURL(URL_SETUP_64))
            Catch ex As Exception
                objLogWriter.WriteLine(Now & " " & "Fehler beim Download von TelraLin 64 Bit:" & ex.Message)
                objLogWriter.Close()
                MessageBox.Show("Error: " + ex.Message)
                Application.Exit()
                Exit Sub
            End Try
        Else
            ' An unexpected value is only reported here. No setup is downloaded, but the launch
            ' step below still runs with the 64-bit path.
            MsgBox("Fehler! : " & OS_Bit_Access)
        End If
        'Start executable
        Dim SETUP As System.Diagnostics.Process
        Dim SetupFile As String

        ' The setup file matches the chosen Access bitness, and the " /VerySilent" argument is
        ' passed to the setup process.
        If OS_Bit_Access = "32" Then
            objLogWriter.WriteLine(Now & " " & "TelraLin 32 Bit durchführen...")
            TextBox2.Text = TextBox2.Text & vbNewLine & "Starte die Programm-Installation 32 Bit..."

            SetupFile = strTempPath & GetFileNameFromURL(URL_SETUP_32)
            SETUP = Process.Start(SetupFile, " /VerySilent")
        Else
            objLogWriter.WriteLine(Now & " " & "TelraLin 64 Bit durchführen...")
            TextBox2.Text = TextBox2.Text & vbNewLine & "Starte die Programm-Installation 64 Bit..."

            SetupFile = strTempPath & GetFileNameFromURL(URL_SETUP_64)
            SETUP = Process.Start(SetupFile, " /VerySilent")
        End If
        ' The log is closed only after the setup exits, so its success line is written after the
        ' wait.
        SETUP.WaitForExit()
        objLogWriter.WriteLine(Now & " " & "OBVOVIO Installation erfolgreich durchgeführt!")
        objLogWriter.Close()

        ' The form is hidden so that only the opened database remains visible before the program
        ' exits.
        Me.Visible = False

        'Start Obvovio.accde
        If OS_Bit_Access = "64" Or OS_Bit = "32" Then
            ' A 64-bit Access, or any install on 32-bit Windows, uses the plain Program Files
            ' folder. A 32-bit Access on 64-bit Windows uses the "(x86)" folder.
            SetupFile = "C:\Program Files\OBVOVIO\BIN\obvovio.accde"
        Else
            SetupFile = "C:\Program Files (x86)\OBVOVIO\BIN\obvovio.accde"
        End If
        ' Opens the .accde file through its file association, so whichever Access is registered
        ' for that type opens it.
        SETUP = Process.Start(SetupFile)
        Application.Exit()

    End Sub
End Class
