' Describes one program by its code, short name, description, two registry keys and version. Clear
' resets these to 0 and empty strings.
Namespace WebServiceTools
    Public Structure ProgramInfo
        Public Codice As Byte
        Public Sigla As String
        Public Descrizione As String
        Public ChiaveRegistro As String
        Public ChiaveRegistroProgramma As String
        Public Versione As String
        Public Sub Clear()
            Codice = 0
            Sigla = ""
            Descrizione = ""
            ChiaveRegistro = ""
            ChiaveRegistroProgramma = ""
            Versione = ""
        End Sub
    End Structure
End Namespace
