Imports System.IO

''' <summary>
''' 印刷 through the default print controller to the default printer: the README's cups-pdf printer,
''' which writes each job as a PDF file under $HOME/PDF.
''' </summary>
Public Class PrintTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    ''' <summary>The first PDF written after since, once the printer has finished it.</summary>
    Private Function PrintedFile(ByVal since As DateTime) As String
        Dim folder = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        For i = 1 To 60
            Threading.Thread.Sleep(500)
            If Directory.Exists(folder) Then
                Dim done = New DirectoryInfo(folder).GetFiles("*.pdf").FirstOrDefault(
                    Function(f) f.LastWriteTimeUtc >= since AndAlso f.LastWriteTimeUtc < DateTime.UtcNow.AddSeconds(-1))
                If done IsNot Nothing Then Return done.FullName
            End If
        Next i
        Return Nothing
    End Function

    <Fact>
    Public Sub PrintWritesOnePageWithTheColourMap()
        Dim since = DateTime.UtcNow.AddSeconds(-1)
        OpenSample().Button4.PerformClick()
        Dim pdf = PrintedFile(since)
        Assert.NotNull(pdf)

        Dim pages = Path.Combine(Path.GetTempPath(), "elecon2-page")
        Process.Start("pdftoppm", $"-png -r 40 ""{pdf}"" ""{pages}""").WaitForExit()
        Dim png = Directory.GetFiles(Path.GetTempPath(), "elecon2-page*.png")
        Try
            Assert.Single(png)
            Dim colours As New HashSet(Of Integer)
            Using page As New Bitmap(png(0))
                For px = 0 To page.Width - 1
                    For py = 0 To page.Height - 1
                        colours.Add(page.GetPixel(px, py).ToArgb())
                    Next py
                Next px
            End Using
            ' The three fields of the sample, as ColorSet gives them for levels 0, 256 and 511.
            Assert.Contains(Color.FromArgb(0, 0, 127).ToArgb(), colours)
            Assert.Contains(Color.FromArgb(0, 255, 0).ToArgb(), colours)
            Assert.Contains(Color.FromArgb(255, 1, 0).ToArgb(), colours)
        Finally
            Array.ForEach(png, AddressOf File.Delete)
        End Try
    End Sub
End Class
