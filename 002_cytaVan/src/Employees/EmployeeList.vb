' Keeps a list of employees keyed by ID: IndexOf and Find match on ID, and Add replaces an entry
' with the same ID instead of adding a duplicate. The Permission overload of Add looks up or
' creates the employee and applies the permission's credential. It then hands the employee to the
' item overload, which also selects it. Sort orders by ID through Employee.CompareTo, and every
' method logs its steps and catches its own exceptions.
Namespace Employees
Public Class EmployeeList(Of T As Employee)
    Inherits BaseClasses.cytaVanList(Of T)

    Private ListLogType As EventLogger.EventLogType = EventLogger.EventLogType.User

    ''' <summary>
    ''' Upserts by ID: when IndexOf finds an entry with the same ID, that slot is overwritten and
    ''' list order is kept; otherwise the item is appended. With selectResult, SelectedIndex points
    ''' to the slot just written, for example 2 after appending to a list of 3.
    ''' </summary>
    Public Overloads Sub Add(item As T, Optional selectResult As Boolean = False)
        Dim logID As String = EventLogger.EventLogType.User & "01"
        Try
            BaseKit.Logger.Add("Tentativo aggiunta elemento (" & item.ID & ")", ListLogType, EventLogger.EventLogLevel.Debug, logID & "-01")
            If Not IsNothing(item) Then
                Dim tIndex As Integer = IndexOf(item)
                If tIndex >= 0 Then
                    Items(tIndex) = item
                    If selectResult Then SelectedIndex = tIndex
                Else
                    Items.Add(item)
                    If selectResult Then SelectedIndex = Items.Count - 1
                End If
                BaseKit.Logger.Add("Aggiunto elemento (" & item.ID & ")", ListLogType, EventLogger.EventLogLevel.Info, logID & "-02")
            Else
                BaseKit.Logger.Add("Aggiunto elemento non riuscita. Elemento non valido.", ListLogType, EventLogger.EventLogLevel.ERROR, logID & "-03")
            End If
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, logID & "-01")
        End Try
    End Sub

    Public Overloads Sub Add(userPermission As Permission)
        Dim logID As String = EventLogger.EventLogType.User & "02"
        Try
            BaseKit.Logger.Add("Tentativo aggiunta elemento (" & userPermission.ID & ")", ListLogType, EventLogger.EventLogLevel.Debug, logID & "-01")
            ' Find returns Nothing when no entry has this ID, and that leads to a new instance
            ' below.
            Dim targetUser As T = Find(userPermission.ID)
            BaseKit.Logger.Add("Verifica pre-inserimento", ListLogType, EventLogger.EventLogLevel.StepByStep, logID & "-01")
            If IsNothing(targetUser) OrElse targetUser.ID < 0 Then
                BaseKit.Logger.Add("Creazione nuovo utente", ListLogType, EventLogger.EventLogLevel.StepByStep, logID & "-01")
                ' Activator.CreateInstance needs a public parameterless constructor on T; for
                ' Employee that constructor runs Clear, so unset fields start empty.
                If IsNothing(targetUser) Then
                    targetUser = Activator.CreateInstance(Of T)()
                End If
                targetUser.ID = userPermission.ID
                targetUser.Level = userPermission.Level
                targetUser.Enabled = userPermission.Enabled
            Else
                ' An existing employee keeps its current level and enabled flag; only the
                ' credential below is updated.
                BaseKit.Logger.Add("Utente già presente - aggiornamento abilitazione", ListLogType, EventLogger.EventLogLevel.StepByStep, logID & "-02")
            End If
            Select Case userPermission.Type
                Case PermissionType.KeyPassword
                    targetUser.Password = userPermission.Value
                Case PermissionType.Badge
                    targetUser.Badge = userPermission.Value
            End Select

            BaseKit.Logger.Add("Tentativo aggiunta elemento (" & userPermission.ID & ")", ListLogType, EventLogger.EventLogLevel.Debug, logID & "-02")
            ' Passing True selects the result. Because targetUser already carries the permission's
            ' ID, an existing entry is overwritten in place. For example, a Badge permission with
            ' ID 5 on a list that holds ID 5 updates that entry's Badge and selects its index.
            Add(targetUser, True)
            BaseKit.Logger.Add("Aggiunto elemento (" & userPermission.ID & ")", ListLogType, EventLogger.EventLogLevel.Info, logID & "-03")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, logID & "-04")
        End Try
    End Sub

    Public Overrides Function IndexOf(item As T) As Integer
        Dim logID As String = 2 & "01"
        Dim index As Integer = -1
        Try
            BaseKit.Logger.Add("Tentativo lettura elemento (" & item.ToString & ")", ListLogType, EventLogger.EventLogLevel.Debug, logID & "-01")
            ' Linear scan that returns the first slot with a matching ID, or -1 when none matches
            ' or an exception is caught.
            For n = 0 To Items.Count - 1
                If Items(n).ID = item.ID Then
                    index = n
                    Exit For
                End If
            Next
            BaseKit.Logger.Add("Lettura elemento completata", ListLogType, EventLogger.EventLogLevel.Info, logID & "-02")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, logID & "-01")
        End Try
        Return index
    End Function

    Overloads Sub Sort()
        Try
            ' Relies on Employee.CompareTo, so entries end up in ascending ID order.
            Items.Sort()
        Catch ex As Exception
        End Try
    End Sub

    Public Overloads Function Find(targetID As Integer) As T
        Dim logID As String = 2 & "01"
        Try
            BaseKit.Logger.Add("Ricerca utente (ID " & targetID.ToString & ")", EventLogger.EventLogType.User, EventLogger.EventLogLevel.Debug, logID & "-01")
            If Not IsNothing(Items) Then
                For Each employee As T In Items
                    If employee.ID = targetID Then
                        ' Assigns the implicit return variable. If nothing matches, the function
                        ' returns Nothing, and the log line below uses that to choose its message.
                        Find = employee
                        Exit For
                    End If
                Next
            End If
            BaseKit.Logger.Add(If(IsNothing(Find), "Utente non trovato (ID: " & targetID & ")", "Utente trovato (" & targetID & " - " & Find.Username & ")"), EventLogger.EventLogType.User, EventLogger.EventLogLevel.StepByStep, logID & "-02")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, EventLogger.EventLogType.User, EventLogger.EventLogLevel.ERROR, logID & "-03")
        End Try
    End Function

End Class
End Namespace
