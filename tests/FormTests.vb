<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests
    <Fact>
    Public Sub StartShowsTitleFeaturesAndButton()
        Using form As New TelraLin.frmMain()
            form.Show()
            ' The expected title carries the full four-part version of the form's assembly.
            Assert.Equal("OBVOVIO Installation " & GetType(TelraLin.frmMain).Assembly.GetName().Version.ToString(), form.Text)
            ' Splitting on vbNewLine and dropping blank entries makes lines(0) the first non-empty
            ' line, with six bullet lines beginning "   - ".
            Dim lines = form.Controls("TextBox1").Text.Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal("Das ist OBVOVIO:", lines(0))
            Assert.Equal(6, lines.Count(Function(line) line.StartsWith("   - ")))
            Assert.Equal("Get the app >", form.Controls("cmdStart").Text)
        End Using
    End Sub
End Class
