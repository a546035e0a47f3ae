Namespace WebServiceTools.Utility

Partial Public Class Functions

    ''' <summary>
    ''' Writes an employee as six "⌂"-terminated fields in the order UserReadArray reads them: ID,
    ''' username, enabled flag, level, password and badge. The password is stored as given, passed
    ''' only through stringClear.
    ''' </summary>
    Public Shared Function UserCreateString(ByVal dataValue As cytaVan.Employees.EmployeeStruct) As System.String

        Dim result As String = ""

        Try

            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.ID)) & "⌂"
            result &= Functions.stringClear(dataValue.Username) & "⌂"
            result &= Functions.stringClear(Converters.FromBoolean.ToString(dataValue.Enabled)) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.Level)) & "⌂"
            result &= Functions.stringClear(dataValue.Password) & "⌂"
            result &= Functions.stringClear(dataValue.Badge) & "⌂"

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Splits on separator and parses with UserReadArray. A split failure returns a new, empty
    ''' EmployeeStruct.
    ''' </summary>
    Public Shared Function UserReadString(ByVal dataString As String, Optional ByVal separator As String = "⌂") As Employees.EmployeeStruct
        Dim result As New Employees.EmployeeStruct

        Try
            result = UserReadArray(dataString.Split(separator))
        Catch ex As Exception

        End Try

        Return result
    End Function

    Public Shared Function UserReadArray(ByVal dataArray As String()) As Employees.EmployeeStruct

        Dim result As New Employees.EmployeeStruct

        Try
            Dim indexVariable As Integer = 0

            ' The ID is converted with CInt, without stringRebuild. A non-numeric value throws
            ' here, and since this is the first read, the Catch returns the struct with every
            ' field at its default.
            If dataArray.Length > indexVariable Then result.ID = CInt(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Username = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Enabled = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Level = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Password = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Badge = Functions.stringRebuild(dataArray(indexVariable))

        Catch ex As Exception

        End Try

        Return result
    End Function

End Class

End Namespace
