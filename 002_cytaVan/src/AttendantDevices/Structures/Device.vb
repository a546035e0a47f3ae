' Value type describing one attendant device, identified by serial number, model and hardware
' version, with configuration, purchase data, license and active flag. Identity fields have only
' getters and are set through the constructors or reset by Clear. Description falls back to a
' generated name from Index, ToString builds a label from both, and CompareTo orders devices by
' Index alone.
Imports cytaVan.Account.Structures
Imports cytaVan.AttendantDevices.Settings

Namespace AttendantDevices.Structures

Public Structure Device
    Implements IDevice

    ''' <summary>
    ''' Constructors assign only identity fields. Every other member keeps its structure default
    ''' until set or until Clear runs.
    ''' </summary>
    Sub New(ByVal serialNumber As String)

        Try
            _SerialNumber = serialNumber
            _Model = DeviceModel.Generic
        Catch ex As Exception

        End Try

    End Sub
    Sub New(ByVal serialNumber As String, ByVal model As DeviceModel)

        Try
            _SerialNumber = serialNumber
            _Model = model

        Catch ex As Exception

        End Try
    End Sub

    Sub New(ByVal serialNumber As String, ByVal model As DeviceModel, HWVersion As Integer)

        Try
            _SerialNumber = serialNumber
            _Model = model
            _HWVersion = HWVersion

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Shadows hides ValueType.ToString only when the variable is typed as Device. Through Object
    ''' the inherited version runs. Example: with Index 7 and no description, the result is "[0007]
    ''' Dispositivo 0007".
    ''' </summary>
    Shadows Function ToString() As String

        Dim res As String = ""

        Try

            res = "[" & Index.ToString("0000") & "] " & Description

        Catch ex As Exception

        End Try

        Return res

    End Function

    ''' <summary>
    ''' _License is not reset here, so a cleared device keeps its previous license value.
    ''' </summary>
    Public Sub Clear()

        ' *** Identificativa
        _SerialNumber = ""
        _Model = DeviceModel.Generic
        _HWVersion = 0
        _Index = 0
        ' *** Configurazione
        _Description = ""
        _Connection = ConnectionType.NotSet
        ' Calls Clear on the field itself. Calling it through the LANSettings property would reset
        ' only a returned copy and leave the stored settings unchanged.
        _LANSettings.Clear()
        _Verified = False
        ' *** Parametri HW
        _PurchaseInfo.Clear()
        ' *** Stato
        _Flag_Active = False

    End Sub

    Private _Index As Integer
    Public Property Index() As Integer Implements IDevice.Index
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property

    Private _Description As String
    Public Property Description() As String Implements IDevice.Description
        Get
            ' An unset or whitespace-only description is replaced by a name built from Index, so
            ' the getter never returns an empty string.
            If IsNothing(_Description) OrElse _Description.Trim.Length <= 0 Then
                Return "Dispositivo " & Index.ToString("0000")
            End If
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _Connection As ConnectionType
    Public Property Connection() As ConnectionType Implements IDevice.Connection
        Get
            Return _Connection
        End Get
        Set(ByVal value As ConnectionType)
            _Connection = value
        End Set
    End Property

    Private _LANSettings As LANConnectionSettings
    ''' <summary>
    ''' Returns a copy of the structure. To change a single setting, read it, modify the copy and
    ''' assign it back.
    ''' </summary>
    Public Property LANSettings() As LANConnectionSettings Implements IDevice.LANSettings
        Get
            Return _LANSettings
        End Get
        Set(ByVal value As LANConnectionSettings)
            _LANSettings = value
        End Set
    End Property

    Private _Verified As Boolean
    Public Property Verified() As Boolean Implements IDevice.Verified
        Get
            Return _Verified
        End Get
        Set(ByVal value As Boolean)
            _Verified = value
        End Set
    End Property

    Private _PurchaseInfo As PurchaseInformation
    Public Property PurchaseInfo() As PurchaseInformation Implements IDevice.PurchaseInfo
        Get
            Return _PurchaseInfo
        End Get
        Set(ByVal value As PurchaseInformation)
            _PurchaseInfo = value
        End Set
    End Property

    Private _License As Subscription
    Public Property License As Subscription Implements IDevice.License
        Get
            Return _License
        End Get
        Set(ByVal value As Subscription)
            _License = value
        End Set
    End Property

    Private _Flag_Active As Boolean
    Public Property Flag_Active() As Boolean Implements IDevice.Flag_Active
        Get
            Return _Flag_Active
        End Get
        Set(ByVal value As Boolean)
            _Flag_Active = value
        End Set
    End Property

    Private _SerialNumber As String
    Public ReadOnly Property SerialNumber As String Implements IDevice.SerialNumber
        Get
            Return _SerialNumber
        End Get
    End Property

    Private _Model As DeviceModel
    Public ReadOnly Property Model As DeviceModel Implements IDevice.Model
        Get
            Return _Model
        End Get
    End Property

    Private _HWVersion As Integer
    Public ReadOnly Property HWVersion As Integer Implements IDevice.HWVersion
        Get
            Return _HWVersion
        End Get
    End Property

    Public Function CompareTo(other As IDevice) As Integer Implements IComparable(Of IDevice).CompareTo
        ' Only Index is compared, so devices with equal Index sort as equal whatever their serial
        ' numbers. A Nothing argument throws.
        Return Index.CompareTo(other.Index)
    End Function

End Structure
End Namespace
