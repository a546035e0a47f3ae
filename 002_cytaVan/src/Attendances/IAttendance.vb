Namespace Attendances
    Public Interface IAttendance

        ''' <summary>
        ''' Index and ID are two separate integers on the same record.
        ''' </summary>
        Property Index() As Integer

        Property ID() As Integer

        ''' <summary>
        ''' Username utenze
        ''' </summary>
        Property Username() As String

        ''' <summary>
        ''' Card
        ''' </summary>
        Property CardID() As Long

        ''' <summary>
        ''' Data e Ora ingresso/uscita
        ''' </summary>
        Property DateTime() As DateTime

        ''' <summary>
        ''' Tipo di timbro in ingresso
        ''' </summary>
        Property InOutMode() As InOutType

        ''' <summary>
        ''' Tipo di timbratura
        ''' </summary>
        Property VerifyMode() As VerifyType

        ''' <summary>
        ''' Numero del lettore
        ''' </summary>
        Property Device() As Integer

        Property Sended() As Boolean

    End Interface

    ''' <summary>
    ''' Definizione dei tipi di timbratura ammessi
    ''' </summary>
    Public Enum VerifyType
        ''' <summary>
        ''' NotSet is 0, so a VerifyType field that is never assigned reads as NotSet. Members are
        ''' not declared in numeric order: NFC (5) comes after MobileDevice (10).
        ''' </summary>
        NotSet = 0
        ManualCorrection = 1            ' Codice deprecato
        ManualAdded = 2                 ' Timbratura inserita manualmente
        MobileDevice = 10               ' Timbratura effettuata da un dispositivo mobile in modalità self-service (compresa geo-localizzazione)
        NFC = 5                         ' Timbratura con Gruppo NFC (Prossimità)
        ''' <summary>
        ''' 33, 34 and 35 are the same codes the default import/export settings write as strings for
        ''' fingerprint, PIN and badge.
        ''' </summary>
        FingerPrint = 33                ' Impronta Digitale
        Password = 34                   ' PIN Immesso direttamente
        Badge = 35
    End Enum

    ''' <summary>
    ''' Definizione dei tipi di punto di timbratura
    ''' </summary>
    Public Enum InOutType
        ''' <summary>
        ''' IO (0) covers both directions. In1 to In4 are 1 to 4 and Out1 to Out4 are 5 to 8.
        ''' </summary>
        IO = 0
        In1 = 1
        In2 = 2
        In3 = 3
        In4 = 4
        Out1 = 5
        Out2 = 6
        Out3 = 7
        Out4 = 8
    End Enum
End Namespace
