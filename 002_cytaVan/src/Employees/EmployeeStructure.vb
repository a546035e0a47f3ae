' Defines two value types for employee data: Permission, a plain record of ID, type, value, level
' and an enabled flag, and EmployeeStruct, which exposes identity, credentials and fingerprint
' data through IEmployee. EmployeeStruct builds a display name from its name fields and sorts by
' ID, and each type's Clear sets its own reset values.
Imports System.Data.Common
Imports cytaVan.Enumerations

Namespace Employees

    Public Structure Permission

        Public ID As Integer
        Public Type As Integer
        Public Value As String
        Public Level As Integer
        Public Enabled As Boolean

        ''' <summary>
        ''' Zeroes every field, with Value set to "" rather than the Nothing a New Permission has.
        ''' </summary>
        Public Sub Clear()

            Me.ID = 0
            Me.Type = 0
            Me.Value = ""
            Me.Level = 0
            Me.Enabled = False

        End Sub

    End Structure

    ''' <summary>
    ''' Copying this structure copies the Fingerprints reference, not the list, so two copies share
    ''' one list and both see its changes until one is cleared and gets a new list.
    ''' </summary>
    Public Structure EmployeeStruct
        Implements IEmployee
        Implements IComparable(Of EmployeeStruct)

        Private _ID As Integer
        Private _FirstName As String
        Private _LastName As String
        Private _Username As String
        Private _Enabled As Boolean
        Private _Level As EmployeeLevel
        Private _Password As String
        Private _Badge As String

        Public Property ID As Integer Implements IEmployee.ID
            Get
                Return Me._ID
            End Get
            Set(ByVal value As Integer)
                Me._ID = value
            End Set
        End Property
        Public Property FirstName As String Implements IEmployee.FirstName
            Get
                Return Me._FirstName
            End Get
            Set(ByVal value As String)
                Me._FirstName = value
            End Set
        End Property
        Public Property LastName As String Implements IEmployee.LastName
            Get
                Return Me._LastName
            End Get
            Set(ByVal value As String)
                Me._LastName = value
            End Set
        End Property
        Public Property Username As String Implements IEmployee.Username
            Get
                Return Me._Username
            End Get
            Set(ByVal value As String)
                Me._Username = value
            End Set
        End Property
        Public Property Enabled As Boolean Implements IEmployee.Enabled
            Get
                Return Me._Enabled
            End Get
            Set(ByVal value As Boolean)
                Me._Enabled = value
            End Set
        End Property
        Public Property Level As EmployeeLevel Implements IEmployee.Level
            Get
                Return Me._Level
            End Get
            Set(ByVal value As EmployeeLevel)
                Me._Level = value
            End Set
        End Property
        Public Property Password As String Implements IEmployee.Password
            Get
                Return Me._Password
            End Get
            Set(ByVal value As String)
                Me._Password = value
            End Set
        End Property
        Public Property Badge As String Implements IEmployee.Badge
            Get
                Return Me._Badge
            End Get
            Set(ByVal value As String)
                Me._Badge = value
            End Set
        End Property
        Public Fingerprint As Boolean
        Public Fingerprints As List(Of Byte())
        ''' <summary>
        ''' Builds "LastName FirstName" and trims it, so a missing first name leaves no trailing
        ''' space; when both names are empty or Nothing the trimmed result is "" and Username is
        ''' returned instead, which may itself be Nothing. On an exception the result is "".
        ''' </summary>
        Public ReadOnly Property FullName As String Implements IEmployee.FullName
            Get

                Dim fn As String = ""

                Try

                    fn = String.Format("{0} {1}", Me.LastName, Me.FirstName).Trim

                    If String.IsNullOrEmpty(fn) Then fn = Me.Username

                Catch ex As Exception

                End Try

                Return fn

            End Get
        End Property

        ''' <summary>
        ''' ID becomes -1 here, unlike the 0 in Permission.Clear; Fingerprints is replaced by a
        ''' fresh empty list, so a copy still holding the old list keeps its contents.
        ''' </summary>
        Public Sub Clear() Implements IEmployee.Clear

            ' Stringa is not reset.
            Me.ID = -1
            Me.FirstName = ""
            Me.LastName = ""
            Me.Username = ""
            Me.Enabled = False
            Me.Level = EmployeeLevel.User
            Me.Password = ""
            Me.Badge = ""

            Me.Fingerprint = False

            Me.Fingerprints = New List(Of Byte())

        End Sub

        ''' <summary>
        ''' Orders by ID alone, so a cleared employee (-1) sorts before any with ID 0 or above.
        ''' </summary>
        Public Function CompareTo(ByVal other As EmployeeStruct) As Integer Implements IComparable(Of EmployeeStruct).CompareTo

            Return ID.CompareTo(other.ID)

        End Function

        Public Stringa As Byte()


    End Structure

End Namespace
