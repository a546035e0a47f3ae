' Holds one attendant device's identity (serial number, model, hardware version) and its editable
' settings, and exposes them through IDevice. The constructors only set the identity fields, and
' they log any failure through BaseKit.Logger as a Device-type error. Most editable properties go
' through the base class checkChanged and, when it returns True, store the value, set Changed and
' raise the matching event, though several setters skip some of these steps. Record copies the
' persisted fields to and from a Structures.Device in one step, and CompareTo orders devices by
' Index.
Imports System.ComponentModel
Imports cytaVan.ModulesLibrary

Namespace AttendantDevices

    Public Class Device

        Inherits BaseClasses.cytaVanClass

        Implements IDevice

        ''' <summary>
        ''' Serial number, model and hardware version have no setters, so they change only through
        ''' the constructors or the Record setter.
        ''' </summary>
        Private _SerialNumber As String
        Private _Model As DeviceModel
        Private _HWVersion As Integer
        Private _Index As Integer
        Private _Description As String
        Private _Connection As Settings.ConnectionType
        Private _LANSettings As Settings.LANConnectionSettings
        Private _Verified As Boolean
        Private _PurchaseInfo As Account.Structures.PurchaseInformation
        Private _Flag_Active As Boolean
        Private _License As Account.Structures.Subscription
        Private ListLogType As EventLogger.EventLogType = EventLogger.EventLogType.Device

        ''' <summary>
        ''' These public fields have no change tracking and are not part of Record, so a Record
        ''' round trip does not carry them.
        ''' </summary>
        Public Employees As New Employees.EmployeeList(Of Employees.Employee)
        Public CustomerService As Account.Structures.Subscription
        Public Warranty As Account.Structures.Subscription

        Public Event IndexChanged(ByVal sender As Object)
        Public Event DescriptionChanged(ByVal sender As Object)
        Public Event ConnectionChanged(ByVal sender As Object)
        Public Event LANSettingsChanged(ByVal sender As Object)
        Public Event SerialSettingsChanged(ByVal sender As Object)
        Public Event VerifiedChanged(ByVal sender As Object)
        Public Event PurchaseInfoChanged(ByVal sender As Object)
        Public Event ActiveChanged(ByVal sender As Object)

        ''' <summary>
        ''' With a null or empty serial number nothing is assigned, so the serial stays Nothing and
        ''' the model keeps its default; otherwise the model is set to DeviceModel.Generic.
        ''' </summary>
        Public Sub New(ByVal serialNumber As String, Optional ByVal deviceString As String = "")

            ' Concatenating the integer 0 with "01" gives "001", so a failure here is logged with
            ' ID "001-01".
            Dim eventID As String = 0 & "01"

            Try

                If Not String.IsNullOrEmpty(serialNumber) Then

                    _SerialNumber = serialNumber
                    _Model = DeviceModel.Generic

                End If

            Catch ex As Exception

                BaseKit.Logger.Add("Errore creazione dispositivo [" & serialNumber & "] (" & ex.Message & ")",
                           EventLogger.EventLogType.Device,
                           EventLogger.EventLogLevel.ERROR,
                           eventID & "-01")

            End Try

        End Sub

        ''' <summary>
        ''' Sets serial and model as given without checking the serial, so an empty or null serial
        ''' is accepted.
        ''' </summary>
        Public Sub New(ByVal serialNumber As String, ByVal model As DeviceModel)

            ' This gives "002", and the three-argument constructor uses the same prefix, so a
            ' failure in either is logged as "002-01".
            Dim eventID As String = 0 & "02"

            Try

                _SerialNumber = serialNumber
                _Model = model

            Catch ex As Exception

                BaseKit.Logger.Add("Errore creazione dispositivo [" & serialNumber & "] (" & ex.Message & ")",
                           EventLogger.EventLogType.Device,
                           EventLogger.EventLogLevel.ERROR,
                           eventID & "-01")

            End Try

        End Sub

        ''' <summary>
        ''' Does the same as the two-argument constructor, and also sets the hardware version that
        ''' HWVersion and Record return.
        ''' </summary>
        Public Sub New(ByVal serialNumber As String, ByVal model As DeviceModel, ByVal HWVersion As Integer)

            Dim eventID As String = 0 & "02"

            Try

                _SerialNumber = serialNumber
                _Model = model
                _HWVersion = HWVersion

            Catch ex As Exception

                BaseKit.Logger.Add("Errore creazione dispositivo [" & serialNumber & "] (" & ex.Message & ")",
                           EventLogger.EventLogType.Device,
                           EventLogger.EventLogLevel.ERROR,
                           eventID & "-01")

            End Try

        End Sub

        ''' <summary>
        ''' Declared Overloads rather than Overrides, so this version runs only when it is called
        ''' through a Device reference.
        ''' </summary>
        Public Overloads Function ToString() As String

            Dim strValue As String = ""

            ' For example, Index 7 with no description gives "[0007] Dispositivo 0007"; any
            ' exception leaves the empty string.
            Try

                strValue = "[" & Index.ToString("0000") & "] " & Description

            Catch ex As Exception

            End Try

            Return strValue

        End Function

        ''' <summary>
        ''' Gives a snapshot of every backing field as a Structures.Device.
        ''' </summary>
        Public Property Record As Structures.Device
            Get

                Dim objValue = New Structures.Device
                ' If building the structure on the next steps throws, this cleared structure is
                ' what gets returned.
                objValue.Clear()

                Try

                    objValue = New Structures.Device(_SerialNumber, _Model, _HWVersion)

                    objValue.Index = _Index
                    objValue.Description = _Description
                    objValue.Connection = _Connection
                    objValue.LANSettings = _LANSettings
                    objValue.Verified = _Verified
                    objValue.PurchaseInfo = _PurchaseInfo
                    objValue.Flag_Active = _Flag_Active
                    objValue.License = _License

                Catch ex As Exception

                End Try

                Return objValue

            End Get
            Set(ByVal value As Structures.Device)

                ' Assigns the backing fields directly and bypasses checkChanged, Changed and all
                ' change events. It also replaces the serial, model and hardware version, which
                ' have no setters of their own.
                Try

                    _SerialNumber = value.SerialNumber
                    _Model = value.Model
                    _HWVersion = value.HWVersion

                    _Index = value.Index
                    _Description = value.Description
                    _Connection = value.Connection
                    _LANSettings = value.LANSettings
                    _Verified = value.Verified
                    _PurchaseInfo = value.PurchaseInfo
                    _Flag_Active = value.Flag_Active
                    _License = value.License

                Catch ex As Exception

                End Try

            End Set
        End Property

        Public Property Index As Integer Implements IDevice.Index

            Get
                Return _Index
            End Get
            Set(value As Integer)

                ' The value is stored, Changed is set and IndexChanged is raised only when the
                ' base class checkChanged returns True for the old and new values.
                If checkChanged(_Index, value, NameOf(Index)) Then

                    _Index = value

                    Changed = True
                    RaiseEvent IndexChanged(Me)

                End If

            End Set
        End Property

        ''' <summary>
        ''' A null or blank stored description falls back to "Dispositivo " plus the index padded to
        ''' four digits, so index 12 gives "Dispositivo 0012". The setter stores the raw value, so
        ''' Record still carries the blank.
        ''' </summary>
        Public Property Description As String Implements IDevice.Description
            Get
                Return If(
                            IsNothing(_Description) OrElse
                            _Description.Trim.Length <= 0,
                            "Dispositivo " & Index.ToString("0000"),
                            _Description
                          )
            End Get
            Set(value As String)

                If checkChanged(_Description, value, NameOf(Description)) Then

                    _Description = value

                    Changed = True
                    RaiseEvent DescriptionChanged(Me)

                End If

            End Set
        End Property

        Public Property Connection As Settings.ConnectionType Implements IDevice.Connection
            Get
                Return _Connection
            End Get
            Set(value As Settings.ConnectionType)

                If checkChanged(_Connection, value, NameOf(Connection)) Then

                    _Connection = value

                    Changed = True
                    RaiseEvent ConnectionChanged(Me)

                End If

            End Set
        End Property

        Public Property LANSettings As Settings.LANConnectionSettings Implements IDevice.LANSettings
            Get
                Return _LANSettings
            End Get
            Set(value As Settings.LANConnectionSettings)

                ' This setter has no checkChanged gate, so every assignment, even of the same
                ' settings, sets Changed and raises LANSettingsChanged.
                _LANSettings = value

                Changed = True
                RaiseEvent LANSettingsChanged(Me)

            End Set
        End Property

        Public Property Verified As Boolean Implements IDevice.Verified
            Get
                Return _Verified
            End Get
            Set(value As Boolean)

                ' Unlike the other gated setters, this one raises VerifiedChanged without setting
                ' Changed.
                If checkChanged(_Verified, value, NameOf(Verified)) Then

                    _Verified = value

                    RaiseEvent VerifiedChanged(Me)

                End If

            End Set
        End Property

        Public Property PurchaseInfo As Account.Structures.PurchaseInformation Implements IDevice.PurchaseInfo
            Get
                Return _PurchaseInfo
            End Get
            Set(value As Account.Structures.PurchaseInformation)

                ' Stores the value and raises PurchaseInfoChanged on every assignment, with no
                ' checkChanged gate and without setting Changed.
                _PurchaseInfo = value

                RaiseEvent PurchaseInfoChanged(Me)

            End Set
        End Property

        ''' <summary>
        ''' This property and License only store the value; they raise no event and leave Changed
        ''' untouched.
        ''' </summary>
        Public Property Flag_Active As Boolean Implements IDevice.Flag_Active
            Get
                Return _Flag_Active
            End Get
            Set(value As Boolean)
                _Flag_Active = value
            End Set
        End Property

        Public Property License As Account.Structures.Subscription Implements IDevice.License
            Get
                Return _License
            End Get
            Set(value As Account.Structures.Subscription)
                _License = value
            End Set
        End Property

        Public ReadOnly Property SerialNumber As String Implements IDevice.SerialNumber

            Get
                Return _SerialNumber
            End Get
        End Property

        Public ReadOnly Property Model As DeviceModel Implements IDevice.Model

            Get
                Return _Model
            End Get

        End Property

        Public ReadOnly Property HWVersion As Integer Implements IDevice.HWVersion

            Get
                Return _HWVersion
            End Get

        End Property

        ''' <summary>
        ''' Orders devices by ascending Index, which is what DeviceList.Sort relies on for Device
        ''' items. other must not be Nothing, because its Index is read directly.
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As IDevice) As Integer Implements IComparable(Of IDevice).CompareTo

            Return Index.CompareTo(other.Index)

        End Function

    End Class

End Namespace
