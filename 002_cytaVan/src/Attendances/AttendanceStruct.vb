' Holds the same attendance data as the Attendance class, but as a value type exposed through
' IAttendance, each property a plain wrapper over its private field. Because it is a structure,
' assigning it or passing it ByVal copies every field, and changing a copy leaves the original
' unchanged. Clear and CompareTo set the same defaults and the same ID order as the class.
Imports System.Data.Common
Imports cytaVan.Enumerations
Imports cytaVan.Structures
Imports cytaVan.WebServiceTools

Namespace Attendances

    ''' <summary>
    ''' A New or default AttendanceStruct has Username Nothing and Device 0, not the "" and -1 that
    ''' Clear gives, so call Clear first where those defaults matter.
    ''' </summary>
    Public Structure AttendanceStruct
        Implements IAttendance
        Implements IComparable(Of AttendanceStruct)

        Private _Index As Integer
        Private _ID As Integer
        Private _Username As String
        Private _CardID As Long
        Private _DateTime As Date
        Private _InOutMode As InOutType
        Private _VerifyMode As VerifyType
        Private _Device As Integer
        Private _Sended As Boolean

        ''' <summary>
        ''' The properties exist for IAttendance; when the structure is used through that interface
        ''' it is boxed, and setters then change the boxed copy, not the variable it came from.
        ''' </summary>
        Public Property Index As Integer Implements IAttendance.Index
            Get
                Return Me._Index
            End Get
            Set(ByVal value As Integer)
                Me._Index = value
            End Set
        End Property
        Public Property ID As Integer Implements IAttendance.ID
            Get
                Return Me._ID
            End Get
            Set(ByVal value As Integer)
                Me._ID = value
            End Set
        End Property
        Public Property Username As String Implements IAttendance.Username
            Get
                Return Me._Username
            End Get
            Set(ByVal value As String)
                Me._Username = value
            End Set
        End Property
        Public Property CardID As Long Implements IAttendance.CardID
            Get
                Return Me._CardID
            End Get
            Set(ByVal value As Long)
                Me._CardID = value
            End Set
        End Property
        Public Property DateTime As Date Implements IAttendance.DateTime
            Get
                Return Me._DateTime
            End Get
            Set(ByVal value As Date)
                Me._DateTime = value
            End Set
        End Property
        Public Property InOutMode As InOutType Implements IAttendance.InOutMode
            Get
                Return Me._InOutMode
            End Get
            Set(ByVal value As InOutType)
                Me._InOutMode = value
            End Set
        End Property
        Public Property VerifyMode As VerifyType Implements IAttendance.VerifyMode
            Get
                Return Me._VerifyMode
            End Get
            Set(ByVal value As VerifyType)
                Me._VerifyMode = value
            End Set
        End Property
        Public Property Device As Integer Implements IAttendance.Device
            Get
                Return Me._Device
            End Get
            Set(ByVal value As Integer)
                Me._Device = value
            End Set
        End Property
        Public Property Sended As Boolean Implements IAttendance.Sended
            Get
                Return Me._Sended
            End Get
            Set(ByVal value As Boolean)
                Me._Sended = value
            End Set
        End Property

        ''' <summary>
        ''' Sorting a List(Of AttendanceStruct) uses this ID order; List.Sort is not stable, so
        ''' records sharing an ID can come out in any order.
        ''' </summary>
        Public Function CompareTo(ByVal other As AttendanceStruct) As Integer Implements IComparable(Of AttendanceStruct).CompareTo

            Return Me.ID.CompareTo(other.ID)

        End Function

        ''' <summary>
        ''' Clear changes Me, so it affects only the variable it is called on: after item = list(0),
        ''' item.Clear() leaves list(0) as it was. CardID is not reset.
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

    End Structure

End Namespace
