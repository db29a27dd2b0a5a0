Imports System.ComponentModel
Imports System.IO
Imports System.Windows

Class MainWindow

    Public Sub New()
        InitializeComponent()

        ' InitializeComponent must run first because it creates txtLog; log lines then go to that
        ' text box and to a file in the user's temp folder.
        ClientAppLogger.UILogTarget = Me.txtLog
        ClientAppLogger.LogFileName = Path.Combine(Path.GetTempPath(), "MelreRixWindowsWPFShared.Example.log")
    End Sub

    Private Sub btnDownload_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnDownload.Click
        ' New Uri throws on text that is not a well-formed absolute URI, before either downloader
        ' property is set.
        Me.downloader.URL = New Uri(Me.txtURL.Text)
        Me.downloader.FileName = Me.txtFileName.Text
        ' URL and FileName are set first, and the outcome comes back through the
        ' DownloadFileCompleted handler below.
        Me.downloader.DownloadFile()
    End Sub

    Private Sub downloader_DownloadFileCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs) Handles downloader.DownloadFileCompleted
        Dim message As String
        ' A non-Nothing e.Error marks a failed download, which is logged with the Error type; a
        ' success is logged without a type argument.
        If e.Error IsNot Nothing Then
            message = "Download failed: " & e.Error.Message
            ClientAppLogger.AddLog(message, ClientAppLogger.EnumLogType.Error)
        Else
            message = "Downloaded " & Me.downloader.FileName
            ClientAppLogger.AddLog(message)
        End If

        ' Setting Owner keeps the dialog above this window, and ShowDialog blocks until the user
        ' closes it.
        Dim box As New ConfirmMessageBox(message, Me.Title) With {.Owner = Me}
        box.ShowDialog()
    End Sub

End Class
