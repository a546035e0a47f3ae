' Holds one employee's identity, access level, enabled flag and credentials, and orders employees
' by ID when sorted. The constructor resets every field through Clear. SetPermission copies a
' Permission's ID, level, enabled flag and credential value into the object. Every method swallows
' its own exceptions instead of raising them.
Namespace Employees
Public Class Employee
    Inherits BaseClasses.cytaVanClass
    Implements IComparable(Of Employee)

    Public ID As Integer
    Public Username As String
    Public Enabled As Boolean
    Public Level As EmployeeLevel
    Public Password As String
    Public Finger As String
    Public Badge As String

    Public Sub New()
        Try
            Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Orders only by ID. If other is Nothing, the access throws, the exception is swallowed and
    ''' res stays 0, so the pair counts as equal.
    ''' </summary>
    Public Function CompareTo(other As Employee) As Integer Implements IComparable(Of Employee).CompareTo
        Dim res As Integer
        Try
            res = ID.CompareTo(other.ID)
        Catch ex As Exception
        End Try
        Return res
    End Function

    Public Sub Clear()
        Try
            ID = 0
            Username = ""
            Enabled = False
            Level = EmployeeLevel.User
            Password = ""
            Finger = ""
            Badge = ""
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SetPermission(userPermission As Permission)
        Try
            Dim logID As String = EventLogger.EventLogType.User & "01"
            ' Identity fields are copied only from a non-Nothing permission with a non-negative
            ' ID; otherwise only the credential below can change.
            If Not IsNothing(userPermission) AndAlso userPermission.ID >= 0 Then
                BaseKit.Logger.Add("Creazione nuovo utente", ListLogType, EventLogger.EventLogLevel.StepByStep, "-01")
                ID = userPermission.ID
                Level = userPermission.Level
                Enabled = userPermission.Enabled
            Else
                BaseKit.Logger.Add("Utente già presente - aggiornamento abilitazione", ListLogType, EventLogger.EventLogLevel.StepByStep, logID & "-02")
            End If
            ' A Nothing permission throws here and the exception is swallowed. Permission types
            ' other than KeyPassword and Badge set no credential.
            Select Case userPermission.Type
                Case PermissionType.KeyPassword
                    Password = userPermission.Value
                Case PermissionType.Badge
                    Badge = userPermission.Value
            End Select
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
