Imports cytaVan.Account.Structures

Namespace AttendantDevices
    ''' <summary>
    ''' Tipi di modelli di lettore
    ''' </summary>
    Public Enum DeviceModel
        ''' <summary>
        ''' The values are explicit and not contiguous: 0, 1, then 10. Renumbering a member changes
        ''' which model any stored or transmitted number maps to.
        ''' </summary>
        Generic = 0
        R701 = 1
        Mobile = 10
    End Enum

    ''' <summary>
    ''' Implementers must provide CompareTo, which sorting calls such as List(Of IDevice).Sort use
    ''' to order devices.
    ''' </summary>
    Public Interface IDevice : Inherits IComparable(Of IDevice)
        ''' <summary>
        ''' Indice della tabella
        ''' </summary>
        Property Index As Integer
        ''' <summary>
        ''' Descrizione personalizzabile
        ''' </summary>
        Property Description As String
        ''' <summary>
        ''' Modalità di connessione del lettore al sistema
        ''' </summary>
        Property Connection As Settings.ConnectionType
        ''' <summary>
        ''' Configurazione della connessione LAN/WLAN (se applicabile per il dispositivo)
        ''' </summary>
        Property LANSettings As Settings.LANConnectionSettings
        ''' <summary>
        ''' Determina se il dispositivo è stato verificato sul database
        ''' </summary>
        Property Verified As Boolean
        ''' <summary>
        ''' Informazioni di acquisto del prodotto
        ''' </summary>
        Property PurchaseInfo As PurchaseInformation
        ''' <summary>
        ''' Licenza associata al dispositivo
        ''' </summary>
        Property License As Subscription
        ''' <summary>
        ''' Se True il dispositivo è attivo
        ''' </summary>
        Property Flag_Active As Boolean
        ''' <summary>
        ''' Numero di serie del dispositivo, identificativo univoco
        ''' </summary>
        ReadOnly Property SerialNumber As String
        ''' <summary>
        ''' Modello del terminale (in funzione delle opzioni di connessioni ammesse dallo stesso)
        ''' </summary>
        ReadOnly Property Model As DeviceModel
        ReadOnly Property HWVersion As Integer
    End Interface
End Namespace
