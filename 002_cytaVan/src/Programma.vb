Imports cytaVan.Enumerations.GUI

Public Module Programma
    Public Structure ExecutionOption
        ''' <summary>
        ''' Modalità con cui si sta eseguendo il programma
        ''' </summary>
        Public Mode As RuntimeMode
        ''' <summary>
        ''' Modalità di debug
        ''' </summary>
        Public Debug As DebugMode
        ''' <summary>
        ''' Modalità avanzate
        ''' </summary>
        Public ModAvanzata As Boolean

        ''' <summary>
        ''' Lista file trovati
        ''' </summary>
        Public ListaInput As List(Of String)

        ''' <summary>
        ''' File Output creati
        ''' </summary>
        Public ListaOutput As List(Of String)

        Public FiltroRilevatore As Integer
        Public FiltroData As Integer
        Public DaData As DateTime
        Public AData As DateTime
        Public CloudRichiesto As Boolean

        Public Azienda As String

        ''' <summary>
        ''' A new structure leaves both lists as Nothing; call Clear before adding to them. Clear
        ''' leaves ModAvanzata and Azienda unchanged.
        ''' </summary>
        Public Sub Clear()
            Mode = RuntimeMode.UI
            Debug = DebugMode.NotSet

            ' New lists are assigned rather than emptied, so anyone still holding the old lists
            ' keeps their contents.
            ListaInput = New List(Of String)
            ListaOutput = New List(Of String)

            FiltroRilevatore = -1
            FiltroData = 0
            ' Both date bounds get the same fixed value, not DateTime.MinValue.
            DaData = New DateTime(1900, 1, 1)
            AData = New DateTime(1900, 1, 1)

            CloudRichiesto = False
        End Sub
    End Structure
End Module
