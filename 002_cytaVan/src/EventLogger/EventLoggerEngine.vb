' Collects event entries in memory, filters each by level, optionally shows kept entries in a
' message box, and writes the whole list to one text file. The constructor fixes the folder and a
' timestamped file name. Both Add overloads end in Add(EventLog), which applies the level filter
' and sets the changed flag that Save checks. Save and Export rewrite the same file from the full
' list each time, and each also logs its own start and completion entries into that list.
Imports System.IO
Imports System.Windows.Forms
Imports cytaVan.Enumerations

Namespace EventLogger

    Public Class EventLoggerEngine

        ''' <summary>
        ''' Settings is a structure field, so the constructor's Me.Settings assignments change it in
        ''' place; if the log folder cannot be created it keeps its default values.
        ''' </summary>
        Public Settings As EventLoggerSettings
        Public Logs As List(Of EventLog)

        Public Event ShowMessage(ByVal log As EventLog)

        ''' <summary>
        ''' changed is set by every kept entry and cleared only by a successful Save, which skips
        ''' writing while it is False.
        ''' </summary>
        Dim logWriting As Boolean
        Dim changed As Boolean

        Public Sub New(ByVal LogFolder As String, _
                       Optional ByVal LogLevel As EventLogLevel = EventLogLevel.Info, _
                       Optional ByVal RuntimeMode As GUI.RuntimeMode = GUI.RuntimeMode.Service, _
                       Optional ByVal DebugMode As GUI.DebugMode = GUI.DebugMode.NotSet, _
                       Optional ByVal ShowFeedback As Boolean = False)

            Try

                Dim isOk As Boolean = True
                ' Creation errors are swallowed; the Finally re-checks existence, so isOk is False
                ' only when the folder is still missing, and then Settings and Logs are left
                ' unset.
                If Not IO.Directory.Exists(LogFolder) Then

                    Try

                        Directory.CreateDirectory(LogFolder)

                    Catch ex As Exception

                    Finally

                        isOk = IO.Directory.Exists(LogFolder)

                    End Try

                End If

                If isOk Then

                    Me.Settings.Directory = LogFolder
                    Me.Settings.FileName = "file_log_" & Date.Now.ToString("yyyyMMdd_HHmmssffff") & ".txt"
                    Me.Settings.LogLevel = LogLevel
                    Me.Settings.RuntimeMode = RuntimeMode
                    Me.Settings.DebugMode = DebugMode
                    Me.Settings.ShowFeedback = ShowFeedback
                    ' Feedback asked for here is shown as a pop-up for each kept entry.
                    Me.Settings.ShowMessage = ShowFeedback

                    Me.Logs = New List(Of EventLog)

                    ' This first entry is kept only if Info passes the level filter, and when kept
                    ' it sets changed, so the first Save writes even if nothing else was logged.
                    Me.Add(String.Format("EventLogger inizializzato. Percorso file {0}", LogFolder), EventLogType.Desktop, EventLogLevel.Info)

                End If

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Builds the entry with CreateEventLog and delegates to Add(EventLog), so both overloads
        ''' share one filter and one popup path.
        ''' </summary>
        Public Overloads Function Add(ByVal logDescription As String, ByVal logType As EventLogType, ByVal logLevel As EventLogLevel, Optional ByVal logID As String = "") As Structures.FunctionResponse

            Dim result As New Structures.FunctionResponse

            Try

                Dim log As EventLog = CreateEventLog(logDescription, logType, logLevel, logID)

                result = Me.Add(log)

            Catch ex As Exception

                result.Error = True
                result.Description = ex.Message

            End Try

            Return result

        End Function

        ''' <summary>
        ''' A message is shown when ShowMessage is set, or otherwise when running as UI in Debug
        ''' mode; a level outside the five cases leaves the icon at MessageBoxIcon.None.
        ''' MessageBox.Show blocks until it is closed, so the Add that called this waits too.
        ''' </summary>
        Private Sub CheckPopup(ByVal element As EventLog)

            Dim mustShow As Boolean = False

            Try

                mustShow = Me.Settings.ShowMessage

                If Not mustShow Then

                    mustShow = Me.Settings.RuntimeMode = GUI.RuntimeMode.UI And Me.Settings.DebugMode = GUI.DebugMode.Debug

                End If

            Catch ex As Exception

            End Try

            Try

                If mustShow Then

                    Dim icon As MessageBoxIcon

                    Select Case element.Level

                        Case cytaVan.EventLogger.EventLogLevel.ERROR

                            icon = MessageBoxIcon.Error

                        Case cytaVan.EventLogger.EventLogLevel.Info

                            icon = MessageBoxIcon.Information

                        Case cytaVan.EventLogger.EventLogLevel.Result

                            icon = MessageBoxIcon.Warning

                        Case cytaVan.EventLogger.EventLogLevel.Debug

                            icon = MessageBoxIcon.Warning

                        Case cytaVan.EventLogger.EventLogLevel.StepByStep

                            icon = MessageBoxIcon.Error

                    End Select

                    MessageBox.Show(element.Description, Application.ProductName, MessageBoxButtons.OK, icon)

                End If

            Catch ex As Exception

            End Try

        End Sub

        Public Overloads Function Add(ByVal newElement As EventLog) As Structures.FunctionResponse

            Dim result As New Structures.FunctionResponse

            Try

                ' Only entries whose level value is at most Settings.LogLevel are kept; a rejected
                ' entry returns Result False, is not stored, does not set changed and shows no
                ' popup.
                If newElement.Level <= Me.Settings.LogLevel Then

                    ' Logs is Nothing when the constructor's folder check failed, so the list is
                    ' created on first use.
                    If Me.Logs Is Nothing Then

                        Me.Logs = New List(Of EventLog)

                    End If

                    Me.Logs.Add(newElement)

                    result.Result = True

                    Me.changed = True

                    Me.CheckPopup(newElement)

                Else

                    result.Result = False
                    result.Description = "Livello log maggiore del richiesto"

                End If

            Catch ex As Exception

                result.Error = True
                result.Description = ex.Message

            End Try

            Return result

        End Function

        Public Function Save(Optional ByVal Description As String = "") As Structures.FunctionResponse

            Me.logWriting = True

            Dim result As New Structures.FunctionResponse

            Try

                ' A Nothing Description makes Trim throw, which ends in the Catch with Error set
                ' and nothing written.
                If Description.Trim.Length = 0 Then

                    Description = "Creazione file log completata"

                End If

                If Me.changed Then

                    If Not System.IO.Directory.Exists(Me.Settings.Directory) Then

                        System.IO.Directory.CreateDirectory(Me.Settings.Directory)

                    End If

                    ' StreamWriter with a path overwrites the file, so each Save writes the whole
                    ' list again rather than only new entries; the entry added next is written by
                    ' the loop itself when kept.
                    Using writer As New System.IO.StreamWriter(Me.Settings.FilePath)

                        Me.Add("Scrittura file log (" & Me.Settings.FilePath & ")", EventLogType.Log, EventLogLevel.Info)

                        For Each log In Me.Logs

                            writer.WriteLine(log.ToString)

                        Next

                        ' Written on its own because the loop has already finished, and only when Info
                        ' passes the filter, so that it is then the last list item.
                        If Me.Add(Description, EventLogType.Log, EventLogLevel.Info).Result Then

                            writer.WriteLine(Me.Logs.Item(Me.Logs.Count - 1).ToString)

                        End If

                    End Using

                    ' Cleared after the write, so the entries Save itself added do not make the
                    ' next Save write again.
                    Me.changed = False

                    result.Result = True
                    result.Description = Description

                Else

                    result.Result = True
                    result.Description = "Nessun nuovo log da scrivere"

                End If

            Catch ex As Exception

                result.Error = True
                result.Description = ex.Message

            End Try

            ' Reached after both success and failure, since the Catch handles every exception.
            Me.logWriting = False

            Return result

        End Function

        ''' <summary>
        ''' Unlike Save, writes whether or not changed is set, reports the fixed completion text,
        ''' and overwrites the same FilePath; it does not clear changed, so its own kept entries
        ''' make the next Save write again.
        ''' </summary>
        Public Function Export() As Structures.FunctionResponse

            Me.logWriting = True

            Dim result As New Structures.FunctionResponse

            Try

                If Not System.IO.Directory.Exists(Me.Settings.Directory) Then

                    System.IO.Directory.CreateDirectory(Me.Settings.Directory)

                End If

                Using writer As New System.IO.StreamWriter(Me.Settings.FilePath)

                    Me.Add("Scrittura file log (" & Me.Settings.FilePath & ")", EventLogType.Log, EventLogLevel.Info)

                    For Each log In Me.Logs

                        writer.WriteLine(log.ToString)

                    Next

                    If Me.Add("Creazione file log completata", EventLogType.Log, EventLogLevel.Info).Result Then

                        writer.WriteLine(Me.Logs.Item(Me.Logs.Count - 1).ToString)

                    End If

                End Using

                result.Result = True
                result.Description = "Creazione file log completata"

            Catch ex As Exception

                result.Error = True
                result.Description = ex.Message

            End Try

            Me.logWriting = False

            Return result


        End Function

        ''' <summary>
        ''' On failure a default EventLog is returned.
        ''' </summary>
        Private Function CreateEventLog(ByVal logDescription As String, ByVal logType As EventLogType, ByVal logLevel As EventLogLevel, Optional ByVal logID As String = "") As EventLog

            Dim log As New EventLog

            Try

                Dim eventID As String = ""

                Try

                    ' The ID is the type value as two digits, a letter for the level, then logID
                    ' or "9999"; a type value of 3 at ERROR with no logID gives "03x9999", and a
                    ' level outside the five cases adds no letter.
                    If IsNumeric(logType) Then

                        eventID = CInt(logType).ToString("00")

                    End If

                Catch ex As Exception

                End Try

                Select Case logLevel

                    Case Is = EventLogger.EventLogLevel.ERROR

                        eventID &= "x"

                    Case Is = EventLogger.EventLogLevel.Info

                        eventID &= "i"

                    Case Is = EventLogger.EventLogLevel.Result

                        eventID &= "r"

                    Case Is = EventLogger.EventLogLevel.Debug

                        eventID &= "d"

                    Case Is = EventLogger.EventLogLevel.StepByStep

                        eventID &= "s"

                End Select

                ' A Nothing logID throws here, and the Catch then returns the default EventLog
                ' with its fields unset.
                eventID &= If(logID.Length > 0, logID, "9999")

                log = New EventLog With {.ID = eventID, _
                                         .Description = logDescription, _
                                         .Type = logType, _
                                         .Level = logLevel, _
                                         .LogDateTime = Date.Now}

            Catch ex As Exception

            End Try

            Return log

        End Function

    End Class

End Namespace
