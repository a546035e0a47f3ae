' A typed list of IDevice items built on cytaVanList that adds an in-place sort and a lookup by
' serial number. Sort uses the items' own comparison, which for Device is by Index. Find scans
' Items in order, can move SelectedIndex to the match, and logs each search through
' BaseKit.Logger.
Namespace AttendantDevices
    ''' <summary>
    ''' Collection di attendant
    ''' </summary>
    Public Class DeviceList(Of T As IDevice)

        Inherits BaseClasses.cytaVanList(Of T)

        ''' <summary>
        ''' Collection di dispositivi
        ''' </summary>
        Public Sub New()

        End Sub

        Public Overloads Sub Sort()

            Try

                ' Uses the items' default ordering, and any exception, for example from items that
                ' cannot be compared, is swallowed, so callers get no sign of failure.
                Me.Items.Sort()

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Ricerca un dispositivo attraverso il numero seriale
        ''' </summary>
        Public Overloads Function Find(ByVal targetSN As String, Optional ByVal selectResult As Boolean = False) As T

            ' "2" & "01" gives "201", and the three log entries below append "-01", "-02" and
            ' "-03".
            Dim eventID As String = 2 & "01"

            Dim objValue As T = Nothing

            Try

                ' A null targetSN makes ToString throw here, so the search ends in the Catch, logs
                ' "201-03" and returns Nothing.
                BaseKit.Logger.Add("Ricerca dispositivo (numero seriale " & targetSN.ToString & ")",
                                   EventLogger.EventLogType.Device,
                                   EventLogger.EventLogLevel.Debug,
                                   eventID & "-01")

                If Not IsNothing(Items) Then

                    ' Counts the items before the match; with no match nothing is selected (-1).
                    Dim intIndex As Integer = 0

                    ' Stops at the first item whose SerialNumber equals targetSN; with serials A,
                    ' B, C and target B, the loop exits with intIndex 1.
                    For Each objDevice In Items

                        If objDevice.SerialNumber = targetSN Then
                            objValue = objDevice
                            Exit For
                        End If
                        intIndex += 1

                    Next

                    If selectResult Then
                        ' The selection changes only when selectResult is True, and a miss then
                        ' sets it to -1 instead of keeping the old selection.
                        SelectedIndex = If(IsNothing(objValue), -1, intIndex)
                    End If

                End If

                ' If evaluates only the branch it chooses, so objValue.Description is never read
                ' when nothing was found.
                BaseKit.Logger.Add(If(IsNothing(objValue), String.Format("Dispositivo non trovato (numero seriale: {0})", targetSN), String.Format("Dispositivo trovato ({0} - {1})", targetSN, objValue.Description)),
                                   EventLogger.EventLogType.Device,
                                   EventLogger.EventLogLevel.StepByStep,
                                   eventID & "-02")

            Catch ex As Exception

                BaseKit.Logger.Add(ex.Message,
                                   EventLogger.EventLogType.Device,
                                   EventLogger.EventLogLevel.ERROR,
                                   eventID & "-03")

            End Try

            Return objValue

        End Function

    End Class

End Namespace
