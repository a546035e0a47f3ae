Namespace Account.Structures
    ''' <summary>
    ''' Campi sincronizzabili dell'azienda
    ''' </summary>
    Public Class SyncFieldAvailable
    End Class
End Namespace
