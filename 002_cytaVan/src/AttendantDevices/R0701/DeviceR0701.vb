' Models one device of the R701 model, passing its serial number, the fixed model and the hardware
' version to the base Device, and keeping a set of Short and language settings plus a connection
' flag for IR0701. The connection flag changes only through SetConnectionStatus, which stores the
' communication handle index and derives Connected from it. The setting properties just store what
' they are given.
Imports cytaVan.Enumerations
Imports cytaVan.Structures

Namespace AttendantDevices.R0701

    Public NotInheritable Class DeviceR0701
        Inherits AttendantDevices.Device
        Implements R0701.IR0701

        Private Const License As Integer = 1263

        ''' <summary>
        ''' SetConnectionStatus does not assign this field: its parameter of the same name shadows
        ''' it, so only CommHandleIndex takes the new handle.
        ''' </summary>
        Public fnCommHandleIndex As Integer = 0
        Public CommHandleIndex As Integer = 0

        Public Event ThreadStart(ByVal Description As String, ByVal TotalStep As Integer)
        Public Event ThreadContinue(ByVal Description As String, ByVal PartialStep As Integer)
        Public Event ThreadRefresh(ByVal Description As String, ByVal PartialStep As Integer, ByVal TotalStep As Integer)
        Public Event ProcessEnd()
        Public Event NotifyEvent(ByVal EventInfo As FunctionResponse)

        ''' <summary>
        ''' Connected becomes True only when fnConnected is True and the handle is positive: (5)
        ''' gives True, (0) or (-1) gives False, and (5, False) gives False while CommHandleIndex
        ''' still becomes 5.
        ''' </summary>
        Public Sub SetConnectionStatus(ByVal fnCommHandleIndex As Integer, Optional ByVal fnConnected As Boolean = True)

            Me.CommHandleIndex = fnCommHandleIndex

            Me._Connected = If(fnConnected, Me.CommHandleIndex > 0, False)

        End Sub

        ''' <summary>
        ''' hwVersion defaults to 0 when the caller omits it; the model passed to the base is always
        ''' DeviceModel.R701 for this class.
        ''' </summary>
        Public Sub New(ByVal serialNumber As String, _
                       Optional ByVal hwVersion As Integer = 0)

            MyBase.New(serialNumber, DeviceModel.R701, hwVersion)

        End Sub

#Region "Proprietà"

        Private _Language As LanguageList
        Public Property Language As LanguageList Implements IR0701.Language
            Get

                Return Me._Language

            End Get
            Set(ByVal value As LanguageList)
                ' Each setter assigns only when the value differs, which ends the same as a plain
                ' assignment; no event is raised and nothing is sent to the device here.
                If value <> Me._Language Then

                    Me._Language = value

                End If
            End Set
        End Property

        Private _AutoSwitchOff As Short
        Public Property AutoSwitchOff As Short Implements IR0701.AutoSwitchOff
            Get

                Return Me._AutoSwitchOff

            End Get
            Set(ByVal value As Short)
                If value <> Me._AutoSwitchOff Then

                    Me._AutoSwitchOff = value

                End If
            End Set
        End Property

        Private _AutoStandBy As Short
        Public Property AutoStandBy As Short Implements IR0701.AutoStandBy
            Get

                Return Me._AutoStandBy

            End Get
            Set(ByVal value As Short)
                If value <> Me._AutoStandBy Then

                    Me._AutoStandBy = value

                End If
            End Set
        End Property

        Private _GLogWarning As Short
        Public Property GLogWarning As Short Implements IR0701.GLogWarning
            Get

                Return Me._GLogWarning

            End Get
            Set(ByVal value As Short)
                If value <> Me._GLogWarning Then

                    Me._GLogWarning = value

                End If
            End Set
        End Property

        Private _SLogWarning As Short
        Public Property SLogWarning As Short Implements IR0701.SLogWarning
            Get

                Return Me._SLogWarning

            End Get
            Set(ByVal value As Short)
                If value <> Me._SLogWarning Then

                    Me._SLogWarning = value

                End If
            End Set
        End Property

        Private _VerifyTime As Short
        Public Property VerifyTime As Short Implements IR0701.VerifyTime
            Get

                Return Me._VerifyTime

            End Get
            Set(ByVal value As Short)
                If value <> Me._VerifyTime Then

                    Me._VerifyTime = value

                End If
            End Set
        End Property

        Private _DateSeparator As Short
        Public Property DateSeparator As Short Implements IR0701.DateSeparator
            Get

                Return Me._DateSeparator

            End Get
            Set(ByVal value As Short)
                If value <> Me._DateSeparator Then

                    Me._DateSeparator = value

                End If
            End Set
        End Property

        Private _Connected As Boolean
        ''' <summary>
        ''' Read-only to callers; it holds whatever the last SetConnectionStatus call produced, and
        ''' False before any call.
        ''' </summary>
        Public ReadOnly Property Connected As Boolean Implements IR0701.Connected
            Get
                Return Me._Connected
            End Get
        End Property

#End Region

    End Class

End Namespace
