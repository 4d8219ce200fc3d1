''' <summary>
''' Streams a web response into a file in 8 KB chunks and reports through events: the size first,
''' the running byte total after each chunk, then completion. On any exception it raises the failure
''' event and rethrows the same exception.
''' </summary>
Public Class WebFileDownloader
    Public Event FileDownloadSizeObtained(ByVal iFileSize As Long)
    Public Event AmountDownloadedChanged(ByVal iNewProgress As Long)
    Public Event FileDownloadComplete()
    Public Event FileDownloadFailed(ByVal ex As Exception)

    ' Downloads URL to Location and returns when the file is complete,
    ' on failure the exception is reported and then passed on to the caller
    Public Sub DownloadFileWithProgress(ByVal URL As String, ByVal Location As String)
        Try
            Using response = System.Net.WebRequest.Create(URL).GetResponse()
                ' ContentLength is passed on as the server sent it, which can be -1 when the
                ' length is unknown, and before the target file is created.
                RaiseEvent FileDownloadSizeObtained(response.ContentLength)
                Using input = response.GetResponseStream(), output = New System.IO.FileStream(Location, System.IO.FileMode.Create)
                    Dim buffer(8191) As Byte
                    Dim iDownloaded As Long = 0
                    Dim iRead = input.Read(buffer, 0, buffer.Length)
                    While iRead > 0
                        output.Write(buffer, 0, iRead)
                        iDownloaded += iRead
                        ' Reports the cumulative total, not the chunk size: reads of 8192 and then
                        ' 1000 bytes raise 8192, then 9192.
                        RaiseEvent AmountDownloadedChanged(iDownloaded)
                        iRead = input.Read(buffer, 0, buffer.Length)
                    End While
                End Using
            End Using
            ' Raised only after both Using blocks have closed the stream and the file, so handlers
            ' find the whole file on disk.
            RaiseEvent FileDownloadComplete()
        Catch ex As Exception
            RaiseEvent FileDownloadFailed(ex)
            Throw
        End Try
    End Sub
End Class
