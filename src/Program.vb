''' <summary>
''' Shows the download prompt for the first command-line argument, appending its file name, address
''' and extension to the labels, then runs it.
''' </summary>
Module Program
    Sub Main(args As String())
        Dim link As String = args.FirstOrDefault()
        Dim form As New DownloadForm With {.DownloadLink = link}
        form.FileNameLabel.Text &= IO.Path.GetFileName(link)
        form.FileURLLabel.Text &= link
        form.FileTypeLabel.Text &= IO.Path.GetExtension(link)
        Application.Run(form)
    End Sub
End Module
