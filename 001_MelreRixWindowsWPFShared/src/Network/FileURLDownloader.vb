Imports System.ComponentModel
Imports System.Net
Imports System.Windows.Controls
Imports System.Windows
Imports System.IO

Namespace Network
''' <summary>
''' Template contract: the template may supply a ProgressBar named DownloadProgressBar; without it
''' downloads still run but no progress is shown.
''' </summary>
<TemplatePart(Name:="DownloadProgressBar", Type:=GetType(ProgressBar))> _
Public Class FileURLDownloader
    Inherits Control

#Region "Constructor"
    Public Sub New()

    End Sub

#End Region

#Region "Fields"
    ''' <summary>
    ''' Taken from the template in OnApplyTemplate and Nothing until then, so each use checks it
    ''' first.
    ''' </summary>
    Private WithEvents _progressBar As ProgressBar = Nothing

    ''' <summary>
    ''' Recreated for each download; WithEvents wires its completion and progress handlers below.
    ''' </summary>
    Private WithEvents _fileDownloader As System.Net.WebClient

    ''' <summary>
    ''' True from DownloadFile until completion or cancellation; exposed through IsDownloading.
    ''' </summary>
    Private _isDownloading As Boolean = False

#End Region

#Region "Events"
    ''' <summary>
    ''' Re-raised from the WebClient with this control as sender, after the template bar has been
    ''' updated.
    ''' </summary>
    Public Shadows Event DownloadProgressChanged(ByVal sender As Object, e As DownloadProgressChangedEventArgs)
    Public Shadows Event DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    ''' <summary>
    ''' Raised when ExecuteFile cannot start the downloaded file or throws; the args carry the
    ''' exception.
    ''' </summary>
    Public Event DownloadedFileExecutionFailed(ByVal sender As Object, ByVal e As DownloadedFileExecutionFailedEventArgs)
    ''' <summary>
    ''' Raised after the started process exits, or right after it starts when
    ''' IsWaitingForExecutedProcess is False.
    ''' </summary>
    Public Event DownloadedFileExecutionCompleted(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Static constructor"
    Shared Sub New()
        ' Makes WPF look up the default style keyed by this type, which is where the template and
        ' its progress bar come from.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(FileURLDownloader), New FrameworkPropertyMetadata(GetType(FileURLDownloader)))
    End Sub

#End Region

#Region "Overrides"

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()

        ' GetTemplateChild returns Nothing when the part is absent.
        Me._progressBar = Me.GetTemplateChild("DownloadProgressBar")

    End Sub

#End Region

#Region "Properties"

    Public Shared ReadOnly URLProperty As DependencyProperty = _
       DependencyProperty.Register("URL", GetType(Uri), GetType(FileURLDownloader), New FrameworkPropertyMetadata(Nothing))

    ''' <summary>
    ''' URL to download
    ''' </summary>
    <Description("URL to download")> _
    Public Property URL() As Uri
        Get
            Return CType(Me.GetValue(URLProperty), Uri)
        End Get
        Set(ByVal value As Uri)
            Me.SetValue(URLProperty, value)
        End Set
    End Property

    Public Shared ReadOnly FileNameProperty As DependencyProperty = _
       DependencyProperty.Register("FileName", GetType(String), GetType(FileURLDownloader), New FrameworkPropertyMetadata(""))

    ''' <summary>
    ''' File name saved on the local system
    ''' </summary>
    <Description("File name saved on the local system")> _
    Public Property FileName() As String
        Get
            Return CStr(Me.GetValue(FileNameProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(FileNameProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' When True, a successful, uncancelled download launches the saved file through the shell.
    ''' </summary>
    Public Shared ReadOnly IsExecutedAfterDownloadCompletedProperty As DependencyProperty = _
      DependencyProperty.Register("IsExecutedAfterDownloadCompleted", GetType(Boolean), GetType(FileURLDownloader), New FrameworkPropertyMetadata(False))
    ''' <summary>
    ''' If checked, downloaded file will be executed automatically.
    ''' </summary>
    <Description("If checked, downloaded file will be executed automatically.")> _
    Public Property IsExecutedAfterDownloadCompleted() As Boolean
        Get
            Return CBool(Me.GetValue(IsExecutedAfterDownloadCompletedProperty))
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(IsExecutedAfterDownloadCompletedProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, so the completion event waits until the launched process exits.
    ''' </summary>
    Public Shared ReadOnly IsWaitingForExecutedProcessProperty As DependencyProperty = _
      DependencyProperty.Register("IsWaitingForExecutedProcess", GetType(Boolean), GetType(FileURLDownloader), New FrameworkPropertyMetadata(True))
    Public Property IsWaitingForExecutedProcess() As Boolean
        Get
            Return CBool(Me.GetValue(IsWaitingForExecutedProcessProperty))
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(IsWaitingForExecutedProcessProperty, value)
        End Set
    End Property

    Public ReadOnly Property IsDownloading() As Boolean
        Get
            Return Me._isDownloading
        End Get
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Zeroes the bar and clears the downloading flag, both only when a template bar is present; it
    ''' does not cancel a running transfer.
    ''' </summary>
    Public Sub Reset()
        If _progressBar IsNot Nothing Then
            _progressBar.Value = 0
            _isDownloading = False

        End If

    End Sub

    ''' <summary>
    ''' Starts an asynchronous download of URL to FileName, first cancelling and disposing any
    ''' previous WebClient so only one transfer runs per control.
    ''' </summary>
    Public Sub DownloadFile()
        If _progressBar IsNot Nothing Then _progressBar.Value = 0

        Me.CancelDownload()
        If _fileDownloader IsNot Nothing Then _fileDownloader.Dispose()
        _fileDownloader = New System.Net.WebClient

        ' Returns immediately; progress and completion arrive through the handlers below, while a
        ' Nothing URL throws here to the caller.
        _fileDownloader.DownloadFileAsync(Me.URL, Me.FileName)
        _isDownloading = True

    End Sub

    ''' <summary>
    ''' Does nothing before the first download; CancelAsync makes the completion handler run with
    ''' Cancelled set.
    ''' </summary>
    Public Sub CancelDownload()
        If _fileDownloader Is Nothing Then Exit Sub
        _isDownloading = False
        _fileDownloader.CancelAsync()


    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' Every outcome raises DownloadFileCompleted exactly once; only a successful, uncancelled
    ''' download sets the bar to 100 and, if enabled, launches the file after the event.
    ''' </summary>
    Private Sub _fileDownloader_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles _fileDownloader.DownloadFileCompleted
        Me._isDownloading = False

        If e.Error Is Nothing AndAlso Not e.Cancelled Then
            If _progressBar IsNot Nothing Then _progressBar.Value = 100
            If Me.IsExecutedAfterDownloadCompleted Then
                RaiseEvent DownloadFileCompleted(Me, e)

                ExecuteFile()
            Else
                RaiseEvent DownloadFileCompleted(Me, e)
            End If
        Else
            RaiseEvent DownloadFileCompleted(Me, e)

        End If
    End Sub

    Private Sub _fileDownloader_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles _fileDownloader.DownloadProgressChanged
        ' ProgressPercentage runs 0 to 100, matching the bar's default Maximum of 100.
        If _progressBar IsNot Nothing Then _progressBar.Value = e.ProgressPercentage

        RaiseEvent DownloadProgressChanged(Me, e)
    End Sub
#End Region

#Region "Process"
    ''' <summary>
    ''' Async Sub, so the completion handler does not wait for it; exceptions inside the Try are
    ''' reported only through DownloadedFileExecutionFailed.
    ''' </summary>
    Private Async Sub ExecuteFile()
        ' When the file is missing, neither execution event is raised.
        If Not File.Exists(Me.FileName) Then Exit Sub

        Dim executedProcess As Process = Nothing

        Try
            executedProcess = New Process
            With executedProcess.StartInfo
                .FileName = Me.FileName
                ' Shell execution lets a non-executable file open in its associated program; the
                ' file's own folder becomes the working directory.
                .UseShellExecute = True
                .WorkingDirectory = Path.GetDirectoryName(Me.FileName)

            End With

            ' Start returns False when no new process was created, e.g. when the shell hands the
            ' file to an already running program.
            If executedProcess.Start Then
                ' Execution resumes only after the process exits, so the following event then
                ' signals exit rather than start.
                If Me.IsWaitingForExecutedProcess Then Await executedProcess.WaitForExitAsync()

                RaiseEvent DownloadedFileExecutionCompleted(Me, New EventArgs)
            Else
                RaiseEvent DownloadedFileExecutionFailed(Me, New DownloadedFileExecutionFailedEventArgs(New Exception("Process could not be started")))

            End If

        Catch ex As Exception
            RaiseEvent DownloadedFileExecutionFailed(Me, New DownloadedFileExecutionFailedEventArgs(ex))

        Finally
            ' Disposing the Process object releases its handle but does not end the launched
            ' program.
            If executedProcess IsNot Nothing Then executedProcess.Dispose()
        End Try

    End Sub


#End Region

End Class

''' <summary>
''' Carries the exception from a failed launch to DownloadedFileExecutionFailed handlers.
''' </summary>
Public Class DownloadedFileExecutionFailedEventArgs
    Inherits EventArgs

    Private _error As Exception = Nothing
    Public ReadOnly Property [Error]() As Exception
        Get
            Return Me._error
        End Get
    End Property

    Public Sub New(ByVal [error] As Exception)
        Me._error = [error]

    End Sub

End Class
End Namespace
