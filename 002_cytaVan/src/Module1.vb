' Declares a private module-level list of user records and the structure for each record, which
' holds an enrollment number, a name, a card ID, a numeric password, fingerprint text, and
' disabled and privilege values.
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports cytaVan.WebServiceTools
Imports cytaVan.Account
Imports System.Xml.Serialization
Imports System.Reflection
Imports cytaVan.Account.Classes

Imports cytaVan.Account.Enumerations
Imports cytaVan.Account.Structures

Module Module1
    Private users As New List(Of structureUsers)
    Public Structure structureUsers
        Public EnrollNumber As Integer 'Matricola
        Public UserName As String
        Public CardID As Integer
        ''' <summary>
        ''' Password is an Integer, so a PIN such as 0042 is kept as 42 and its leading zeros are
        ''' lost.
        ''' </summary>
        Public Password As Integer
        Public Impronta As String
        Public Disabled As Integer
        Public MachinePrivilege As Integer
        Public parStringa As String
    End Structure


End Module
