''' <summary>
''' Runs WebFileDownloader against the server in SETUP_SERVER, compares the saved file with the copy
''' in the served www folder, and checks the order of the raised events. xUnit builds a new instance
''' for each test, so the fields and the handlers added to downloader do not carry over between
''' tests.
''' </summary>
Public Class WebFileDownloaderTests
    ReadOnly strLocation As String = Environ("Temp") & "/download.exe"
    ReadOnly downloader As New TelraLin.WebFileDownloader()

    <Fact>
    Public Sub DownloadLeavesTheServedBytes()
        Dim events As New List(Of String)
        AddHandler downloader.FileDownloadSizeObtained, Sub(iFileSize) events.Add("size " & iFileSize)
        AddHandler downloader.AmountDownloadedChanged, Sub(iNewProgress) events.Add("progress " & iNewProgress)
        AddHandler downloader.FileDownloadComplete, Sub() events.Add("complete")
        downloader.DownloadFileWithProgress(Environ("SETUP_SERVER") & "/downloads/32Bit/setup32.exe", strLocation)

        Dim served = File.ReadAllBytes(Environ("Temp") & "/../www/downloads/32Bit/setup32.exe")
        Assert.Equal(served, File.ReadAllBytes(strLocation))
        Assert.Equal("size " & served.Length, events.First())
        ' Take(Count - 3) after Skip(1) leaves out the size event and the last two, so with 5
        ' events the 2 middle ones must be progress.
        Assert.All(events.Skip(1).Take(events.Count - 3), Sub(e) Assert.StartsWith("progress ", e))
        ' The last progress equals the file length, which shows the total is cumulative, and
        ' completion follows it.
        Assert.Equal({"progress " & served.Length, "complete"}, events.Skip(events.Count - 2))
    End Sub

    <Fact>
    Public Sub MissingFileFailsAndThrows()
        Dim failure As Exception = Nothing
        AddHandler downloader.FileDownloadFailed, Sub(ex) failure = ex
        Dim thrown = Assert.ThrowsAny(Of Exception)(Sub() downloader.DownloadFileWithProgress(Environ("SETUP_SERVER") & "/downloads/none.exe", strLocation))
        ' The same instance shows that the rethrow passes on exactly the exception given to
        ' FileDownloadFailed.
        Assert.Same(thrown, failure)
    End Sub
End Class
