Namespace Settings

    Public Structure DefaultSettings

        Private Function MySettingDefaulValue(ByVal optionName As String) As Object
            Return Nothing
        End Function

        Public ReadOnly Property LastUpdate() As Date
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Program() As ProgramOption
            Get
                Dim value As ProgramOption = Nothing
                Try
                    value.Start.LoadUsers = True
                    value.Start.LoadAttendance = False
                Catch ex As Exception
                End Try
                Try
                    value.Close.SaveUsers = True
                    value.Close.SaveAttendance = False
                Catch ex As Exception
                End Try
                Return value
            End Get
        End Property

        Public ReadOnly Property ImportExport() As ImportExportOption
            Get
                Dim value As ImportExportOption = Nothing
                Try
                    value.CSV.Separator = ","
                    value.Values.VerifyMode.FingerPrint = "33"
                    value.Values.VerifyMode.Password = "34"
                    value.Values.VerifyMode.Badge = "35"
                    value.Values.InOut.IO = "0"
                    value.Values.InOut.In1 = "1"
                    value.Values.InOut.In2 = "2"
                    value.Values.InOut.In3 = "3"
                    value.Values.InOut.Out1 = "4"
                    value.Values.InOut.Out2 = "5"
                    value.Values.InOut.Out3 = "6"
                Catch ex As Exception
                End Try
                Return value
            End Get
        End Property
    End Structure
End Namespace
