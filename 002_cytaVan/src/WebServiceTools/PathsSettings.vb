' Groups the folder paths that a program uses: the default, temporary, user and program folders
' plus four report locations. Clear empties them all.
Namespace WebServiceTools
    Public Structure PathsSettings
        Public DefaultFolder As String
        Public TempFolder As String
        Public UserFolder As String
        Public ProgramFolder As String
        Public ReportCustom As String
        Public ReportStandard As String
        Public ReportSpool As String
        Public ReportPreview As String
        ''' <summary>
        ''' Each path becomes an empty string, not Nothing, so string methods called on them after
        ''' Clear don't throw.
        ''' </summary>
        Public Sub Clear()
            Try
                DefaultFolder = ""
                TempFolder = ""
                UserFolder = ""
                ProgramFolder = ""
                ReportCustom = ""
                ReportStandard = ""
                ReportSpool = ""
                ReportPreview = ""
            Catch ex As Exception

            End Try
        End Sub
    End Structure
End Namespace
