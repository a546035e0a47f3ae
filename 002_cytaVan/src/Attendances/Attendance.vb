' Holds one attendance record as a class with public fields: who (ID, Username, CardID), when, the
' in/out and verify modes, the device, and whether it was sent. Each new instance starts from the
' values Clear sets, and instances sort by ID.
Imports System.Data.Common
Imports cytaVan.BaseClasses.cytaVanClass
Imports cytaVan.Enumerations
Imports cytaVan.Structures
Imports cytaVan.WebServiceTools

Namespace Attendances

    Public Class Attendance
        Inherits BaseClasses.cytaVanClass
        Implements IEnumerable
        Implements IComparable(Of Attendance)

        Public Index As Integer
        Public ID As Integer
        Public Username As String
        Public CardID As Long
        Public DateTime As Date
        Public InOutMode As InOutType
        Public VerifyMode As VerifyType
        Public Device As Integer
        Public Sended As Boolean

        Private Sub _New()

            Me.Clear()

        End Sub

        Public Sub New()

            Me._New()

        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator

            Return Nothing

        End Function

        ''' <summary>
        ''' Orders by ID only; other must not be Nothing, since other.ID is read directly.
        ''' </summary>
        Public Function CompareTo(ByVal other As Attendance) As Integer Implements IComparable(Of Attendance).CompareTo

            Return Me.ID.CompareTo(other.ID)

        End Function

        ''' <summary>
        ''' DateTime = Nothing gives Date.MinValue, and Device becomes -1 rather than 0; CardID
        ''' keeps its value.
        ''' </summary>
        Public Sub Clear()

            Me.Index = 0
            Me.DateTime = Nothing
            Me.ID = 0
            Me.Username = ""
            Me.InOutMode = InOutType.IO
            Me.VerifyMode = VerifyType.ManualAdded
            Me.Device = -1
            Me.Sended = False

        End Sub

    End Class

End Namespace
