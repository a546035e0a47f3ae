' Value type holding the address, port, timeout, protocol and numeric password for a LAN or Wi-Fi
' connection. Address is the only member with a setter that filters input: text goes through
' FromString.ToIPAddress, and empty or failing input stores "". Clear sets the defaults, and the =
' and <> operators compare all six settings.
Imports cytaVan.Converters

Namespace AttendantDevices.Settings
''' <summary>
''' Definisce la struttura delle impostazioni di connessione in tipologia LAN / WI-FI
''' </summary>
Public Structure LANConnectionSettings

    Private _Address As String
    Public Property Address As String
        Get
            Return _Address
        End Get
        Set(value As String)
            ' A Nothing value throws on Trim and lands in the Catch, so Nothing, blank,
            ' whitespace-only and unconvertible input all end up as "".
            Try
                If value.Trim.Length > 0 Then
                    _Address = FromString.ToIPAddress(value)
                Else
                    _Address = ""
                End If
            Catch ex As Exception
                _Address = ""
            End Try
        End Set
    End Property
    Public AddressType As AddressProtocol
    Public Port As Integer
    Public TimeOut As Integer
    Public Protocol As LANProtocol
    Public Password As Integer

    Public Sub Clear()
        Address = ""
        AddressType = AddressProtocol.IP
        Port = 0
        TimeOut = 5000
        Protocol = LANProtocol.TCP
        Password = 0
    End Sub

    ''' <summary>
    ''' Checks Address, AddressType, Port, TimeOut, Protocol and Password in that order and stops at
    ''' the first difference. Because VB string = treats Nothing and "" as equal, a never-cleared
    ''' instance and a cleared one can match on Address.
    ''' </summary>
    Public Shared Operator =(left As LANConnectionSettings, right As LANConnectionSettings) As Boolean
        Dim res As Boolean = False
        Try
            res = (left.Address = right.Address)
            If res Then res = (left.AddressType = right.AddressType)
            If res Then res = (left.Port = right.Port)
            If res Then res = (left.TimeOut = right.TimeOut)
            If res Then res = (left.Protocol = right.Protocol)
            If res Then res = (left.Password = right.Password)
        Catch ex As Exception

        End Try
        Return res
    End Operator

    ''' <summary>
    ''' Defined as the negation of =, so the two operators always agree.
    ''' </summary>
    Public Shared Operator <>(left As LANConnectionSettings, right As LANConnectionSettings) As Boolean
        Return Not (left = right)
    End Operator

End Structure
End Namespace
