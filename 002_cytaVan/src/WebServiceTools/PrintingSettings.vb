Namespace WebServiceTools
    ''' <summary>
    ''' Carries the choices for one report print request as a value type; Param01 through Param05
    ''' are free text slots passed along with NomeReport.
    ''' </summary>
    Public Structure PrintingSettings
        Public Tipodocumento As Integer
        Public NumDocumento As Long
        Public ParteDocumento As String
        Public Anteprima_WindowMax As Byte
        Public RemoteDatabase As Byte
        Public DestinazioneReport As Byte
        Public NomeReport As String
        Public Param01 As String
        Public Param02 As String
        Public Param03 As String
        Public Param04 As String
        Public Param05 As String
        ''' <summary>
        ''' Numeric selectors go back to 0 and text fields to empty strings, not Nothing.
        ''' </summary>
        Public Sub Clear()
            ' Every field is set without checks, so clearing twice gives the same result as
            ' clearing once.
            Tipodocumento = 0
            NumDocumento = 0
            ParteDocumento = ""
            Anteprima_WindowMax = 0
            RemoteDatabase = 0
            DestinazioneReport = 0
            NomeReport = ""
            Param01 = ""
            Param02 = ""
            Param03 = ""
            Param04 = ""
            Param05 = ""
        End Sub
    End Structure
End Namespace
