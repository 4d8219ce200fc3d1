' Clicks "Get the app >" in the world that stubs/run.sh lays out, and reads the logs it leaves in %Temp%
Module Install
    ReadOnly strTempPath As String = Environ("Temp")

    Sub SetWindows(ByVal strArchitecture As String, Optional ByVal strAccessClass As String = Nothing, Optional ByVal strAccessPath As String = Nothing)
        Dim environment = Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\Session Manager\Environment")
        environment.SetValue("PROCESSOR_ARCHITECTURE", strArchitecture)
        ' Writes it out now for the stand-in setup, which reads it too
        environment.Flush()
        Registry.ClassesRoot.DeleteSubKeyTree("Access.Application", False)
        If strAccessClass IsNot Nothing Then Registry.ClassesRoot.CreateSubKey("Access.Application\CurVer").SetValue("", strAccessClass)
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE", False)
        If strAccessPath IsNot Nothing Then Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE").SetValue("Path", strAccessPath)
    End Sub

    ' Answers each message box with the button strAnswer and returns the boxes' captions;
    ' blnClickAgain clicks the button once more while the first download runs, and returns what that throws too
    Function ClickGetTheApp(Optional ByVal strAnswer As String = "OK", Optional ByVal blnClickAgain As Boolean = False) As List(Of String)
        For Each strFile In Directory.GetFiles(strTempPath)
            File.Delete(strFile)
        Next
        Dim captions As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Using form As New TelraLin.frmMain(), timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot form AndAlso answered.Add(f)).ToList()
                                           captions.Add(box.Text)
                                           box.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = strAnswer).PerformClick()
                                       Next
                                   End Sub
            form.Show()
            timer.Start()
            If blnClickAgain Then form.BeginInvoke(Sub()
                                                       Try
                                                           DirectCast(form.Controls("cmdStart"), Button).PerformClick()
                                                       Catch ex As Exception
                                                           captions.Add(ex.Message)
                                                       End Try
                                                   End Sub)
            form.cmdStart_Click(form, EventArgs.Empty)
            ' Takes the quit that Application.Exit leaves, else it ends the next message box at once
            Application.DoEvents()
        End Using
        Return captions
    End Function

    Function LogLines() As String()
        Return File.ReadAllLines(strTempPath & "/Obvovio_Log.txt")
    End Function

    ' What the stand-ins ran, waiting up to 20 s for a last line that ends with strLast
    Function StandInLines(Optional ByVal strLast As String = Nothing) As String()
        Dim strLog = strTempPath & "/standin.log"
        For i = 1 To 100
            If strLast Is Nothing OrElse (File.Exists(strLog) AndAlso File.ReadAllText(strLog).TrimEnd().EndsWith(strLast)) Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Return If(File.Exists(strLog), File.ReadAllLines(strLog), {})
    End Function
End Module
