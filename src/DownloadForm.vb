''' <summary>
''' Lets the user choose where to save the file at DownloadLink, then downloads it asynchronously
''' with one shared WebClient while a progress bar replaces the save button. Progress events fill
''' the bar; the completion event restores the button, deletes the partial file after a cancel or
''' error, and closes the form. DownloadLink must be set before the save button is clicked.
''' </summary>
Public Class DownloadForm
    Dim DownloadClient As New Net.WebClient
    Public DownloadLink As String
    Public SaveFileDialog1 As New SaveFileDialog
    Private Sub SaveFileButton_Click(sender As Object, e As EventArgs) Handles SaveFileButton.Click
        Try
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                SaveFileButton.Visible = False
                ProgressBar1.Visible = True
                AddHandler DownloadClient.DownloadProgressChanged, AddressOf DownloadClient_ProgressChanged
                AddHandler DownloadClient.DownloadFileCompleted, AddressOf DownloadClient_DownloadCompleted
                DownloadClient.DownloadFileAsync(New Uri(DownloadLink), SaveFileDialog1.FileName)
            End If
        Catch ex As Exception
            ' Restores the save button so the user can retry, for example after a malformed
            ' DownloadLink makes New Uri throw.
            MsgBox("Téléchargement impossible : " & ex.Message, MsgBoxStyle.Critical, "Téléchargement du fichier impossible")
            SaveFileButton.Visible = True
            ProgressBar1.Visible = False
        End Try
    End Sub

    Private Sub DownloadClient_ProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs)
        Dim bytesIn As Double = e.BytesReceived
        Dim totalBytes As Double = e.TotalBytesToReceive
        ' 512 of 2048 bytes gives 25. The bar is updated only when the server reported a positive
        ' total size.
        Dim percentage As Double = bytesIn / totalBytes * 100
        If totalBytes > 0 Then
            ProgressBar1.Value = CInt(Math.Truncate(percentage))
        End If
    End Sub

    Private Sub DownloadClient_DownloadCompleted(sender As Object, e As ComponentModel.AsyncCompletedEventArgs)
        ProgressBar1.Visible = False
        SaveFileButton.Visible = True
        If e.Cancelled OrElse e.Error IsNot Nothing Then
            ' Removes the partial file; a cancel deletes it silently, without a message.
            IO.File.Delete(SaveFileDialog1.FileName)
            If Not e.Cancelled Then MsgBox("Téléchargement impossible : " & e.Error.Message, MsgBoxStyle.Critical, "Téléchargement du fichier impossible")
        End If
        Me.Close()
    End Sub

    Private Sub CancelFileButton_Click(sender As Object, e As EventArgs) Handles CancelFileButton.Click
        DownloadClient.CancelAsync()
        ' While the cancel is still pending, the form is only hidden so the completion handler can
        ' still clean up and then close it.
        If DownloadClient.IsBusy Then Me.Hide() Else Me.Close()
    End Sub

End Class
