Imports System
Imports System.IO
Imports System.Text
Imports System.Windows.Controls
Imports System.Windows
''' <summary>
'''  Class ClientAppLogger
''' </summary>
Public Class ClientAppLogger
    ''' <summary>
    ''' Severity passed to AddLog; it picks the event-log entry type, the text-file label and the UI
    ''' prefix.
    ''' </summary>
    Public Enum EnumLogType
        Normal
        [Error]
        Warning
    End Enum


    ''' <summary>
    ''' Used as the event source name in WriteToEventLog; an empty value is not checked here.
    ''' </summary>
    Public Shared Property AppName() As String = ""

    ''' <summary>
    ''' Full path of the text log; a blank or whitespace value turns text-file logging off in
    ''' AddLog, and a missing folder is created on first write.
    ''' </summary>
    Public Shared Property LogFileName() As String = ""

    ''' <summary>
    ''' Custom event log that the source is registered under; a blank or whitespace value turns
    ''' event logging off.
    ''' </summary>
    Public Shared Property EventLogName() As String = ""


    ''' <summary>
    ''' TextBox that receives UI log lines through its Dispatcher, so AddLog may be called from any
    ''' thread; Nothing turns UI logging off.
    ''' </summary>
    Public Shared Property UILogTarget() As TextBox = Nothing


#Region "Bool Properties"
    ''' <summary>
    ''' Each flag gates its channel together with the matching target above, and both must be set
    ''' for output.
    ''' </summary>
    Public Shared Property TextFileLogEnabled() As Boolean = True
    Public Shared Property EventLogEnabled() As Boolean = True
    Public Shared Property UILogEnabled() As Boolean = True


#End Region


#Region "Log Methods"
#Region "AddLog"
    ''' <summary>
    ''' Logs with Normal severity, which every channel treats like Information.
    ''' </summary>
    Public Overloads Shared Sub AddLog(ByVal msg As String)
        AddLog(msg, EnumLogType.Normal)

    End Sub

    ''' <summary>
    ''' Writes one message to up to three channels in turn: event log, text file, then UI box. Any
    ''' exception lands in the outer Catch, so a failure in an earlier channel skips the later ones
    ''' and the caller never sees an error.
    ''' </summary>
    Public Overloads Shared Sub AddLog(ByVal msg As String, ByVal logType As EnumLogType)
        Try
            If ClientAppLogger.EventLogEnabled AndAlso Not String.IsNullOrWhiteSpace(ClientAppLogger.EventLogName) Then
                Select Case logType
                    Case EnumLogType.Error
                        WriteToEventLog(msg, EventLogEntryType.Error)
                    Case EnumLogType.Warning
                        WriteToEventLog(msg, EventLogEntryType.Warning)
                    Case Else
                        WriteToEventLog(msg, EventLogEntryType.Information)
                End Select
            End If

            If ClientAppLogger.TextFileLogEnabled AndAlso Not String.IsNullOrWhiteSpace(ClientAppLogger.LogFileName) Then
                ' The file line format is "timestamp; label; message", with labels padded so
                ' messages line up, e.g. "...; Error;       disk full".
                Dim logText As String = String.Concat(DateAndTime.Now.ToString(), "; ")
                Select Case logType
                    Case EnumLogType.Warning
                        logText += "Warning;     "
                    Case EnumLogType.Error
                        logText += "Error;       "
                    Case Else
                        logText += "Information; "
                End Select
                logText += msg

                ' CR-LF pairs become spaces so each entry stays on one file line; a lone LF or CR
                ' is not replaced.
                WriteTextLog(logText.Replace(vbCrLf, " "))

            End If


            If ClientAppLogger.UILogEnabled AndAlso ClientAppLogger.UILogTarget IsNot Nothing Then
                ' UI lines use a tab after the timestamp and add a prefix only for Warning and
                ' Error; Normal messages get none.
                Dim text As String = String.Concat(DateAndTime.Now.ToString(), vbTab)

                Select Case logType
                    Case EnumLogType.Warning
                        text = String.Concat(text, "Warning - ")
                    Case EnumLogType.Error
                        text = String.Concat(text, "Error - ")
                End Select

                text = String.Concat(text, msg)

                ' Invoke blocks the caller until the UI thread has appended the text and run the
                ' line-count check.
                ClientAppLogger.UILogTarget.Dispatcher.Invoke(
                    Sub()
                        ClientAppLogger.UILogTarget.AppendText(text)
                        ClientAppLogger.UILogTarget.AppendText(vbCrLf)
                        ' Past 1000 lines the whole box is cleared, including the line just
                        ' appended, rather than trimmed.
                        If ClientAppLogger.UILogTarget.LineCount > 1000 Then
                            ClientAppLogger.UILogTarget.Clear()
                        End If
                        ClientAppLogger.UILogTarget.ScrollToEnd()
                    End Sub)

            End If
        Catch

        End Try
    End Sub

#End Region


#Region "Subs"


    ''' <summary>
    ''' Appends one line to LogFileName in UTF-8, opening and closing the file on each call.
    ''' </summary>
    Private Shared Sub WriteTextLog(ByVal msg As String)
        Try
            ' Errors creating the folder are ignored; if it is still missing, the StreamWriter
            ' throws and AddLog's Catch absorbs it.
            If Not Directory.Exists(Path.GetDirectoryName(ClientAppLogger.LogFileName)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(ClientAppLogger.LogFileName))
            End If
        Catch
        End Try
        Using sw As New StreamWriter(ClientAppLogger.LogFileName, True, Encoding.UTF8)
            sw.WriteLine(msg)
            sw.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Writes an entry under source AppName, first registering it in EventLogName; if registration
    ''' fails (creating a source needs administrative rights), it retries with the standard
    ''' Application log.
    ''' </summary>
    Private Shared Sub WriteToEventLog(ByVal message As String, Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information)
        Dim objEventLog As System.Diagnostics.EventLog = Nothing

        Try
            objEventLog = New System.Diagnostics.EventLog

            'Register the App as an Event Source
            Dim sSource As String
            sSource = ClientAppLogger.AppName
            Try
                If Not (System.Diagnostics.EventLog.SourceExists(sSource)) Then
                    System.Diagnostics.EventLog.CreateEventSource(sSource, ClientAppLogger.EventLogName)
                End If
                objEventLog.Source = sSource
            Catch
                Try
                    objEventLog.Dispose()
                    ' If this fallback also throws, Source stays unset, and WriteEntry's exception
                    ' is then swallowed by the outer Catch.
                    objEventLog = New System.Diagnostics.EventLog("Application")

                    If Not (System.Diagnostics.EventLog.SourceExists(sSource)) Then
                        System.Diagnostics.EventLog.CreateEventSource(sSource, "Application")
                    End If
                    objEventLog.Source = sSource
                Catch
                End Try
            End Try

            objEventLog.WriteEntry(message, EventType)
        Catch
        Finally
            ' Runs on every path, so whichever EventLog instance is current at the end is
            ' disposed.
            If objEventLog IsNot Nothing Then objEventLog.Dispose()
        End Try

    End Sub

#End Region
#End Region

End Class
