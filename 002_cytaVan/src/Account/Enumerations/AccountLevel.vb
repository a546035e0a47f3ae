Namespace Account.Enumerations
    ''' <summary>
    ''' Enumerazione dei possibili stati account
    ''' </summary>
    Public Enum AccountLevel
        ''' <summary>
        ''' Service and the tech-support level sit at 254 and 255, which leaves 4 to 253 free for
        ''' new levels.
        ''' </summary>
        User = 0
        Administrator = 1       ' Amministratore Locale
        Manager = 2             ' Configuratore dell'intera Azienda
        DepartmentChief = 3     ' Responsabile di Reparto
        [Service] = 254         ' Account di servizio
        GARVAREN = 255               ' Membro del supporto tecnico
    End Enum
End Namespace
