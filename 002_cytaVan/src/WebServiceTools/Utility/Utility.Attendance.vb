Namespace WebServiceTools.Utility

Partial Public Class Functions

    ''' <summary>
    ''' Writes one attendance as nine fields joined by separator, with date and time in separate
    ''' fields. An exception appends its message to whatever was built, so a caller can receive a
    ''' partial record that ends in error text.
    ''' </summary>
    Public Shared Function AttendanceCreateString(ByVal dataValue As cytaVan.Attendances.AttendanceStruct, Optional ByVal separator As String = "⌂") As String
        Dim result As String = ""

        Try
            ' Index, ID and device use format "0", plain integers with no padding. CardID is
            ' padded to ten digits, so card 123 travels as "0000000123".
            result = Functions.stringClear(dataValue.Index.ToString("0")) & separator              'Index (numeric 12)
            result &= Functions.stringClear(dataValue.ID.ToString()) & separator                   'ID (numeric 3)
            result &= Functions.stringClear(dataValue.Username) & separator                        'Username (text 50)
            result &= Functions.stringClear(dataValue.CardID.ToString("0000000000")) & separator   'CardID (numeric 10)
            result &= Functions.stringClear(dataValue.DateTime.ToString("yyyy-MM-dd")) & separator ' yyyy - MM - dd
            ' In a "HH:mm" format the colon stands for the culture's time separator, so a culture
            ' that uses a period gives "14.30". The Replace forces "14:30", which stringClear then
            ' encodes as "14}30".
            result &= Functions.stringClear(dataValue.DateTime.ToString("HH:mm").Replace(".", ":")) & separator
            result &= Functions.stringClear(CInt(dataValue.VerifyMode).ToString("0")) & separator     'VerifyMode (numeric 2)
            result &= Functions.stringClear(dataValue.Device.ToString("0")) & separator            'DeviceIndex (numeric 3)
            result &= Functions.stringClear(Converters.FromBoolean.ToStringInt(dataValue.Sended))  'Sended (0 - 1)

        Catch ex As Exception
            result &= ex.Message
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Splits on separator and parses with AttendanceReadArray. A split failure returns a new,
    ''' empty AttendanceStruct.
    ''' </summary>
    Public Shared Function AttendanceReadString(ByVal dataString As String, Optional ByVal separator As String = "⌂") As Attendances.AttendanceStruct
        Dim result As New Attendances.AttendanceStruct

        Try
            result = AttendanceReadArray(dataString.Split(separator))
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Reads fields by position, each only if present. A failure stops at that field and returns
    ''' what was filled.
    ''' </summary>
    Public Shared Function AttendanceReadArray(ByVal dataArray As String()) As Attendances.AttendanceStruct

        Dim result As New Attendances.AttendanceStruct

        Try
            Dim indexVariable As Integer = 0
            Dim time As String = ""

            If dataArray.Length > indexVariable Then result.Index = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.ID = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Username = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.CardID = Converters.FromString.ToLong(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            ' Position 4 supplies the day. The hours and minutes from the next field are then
            ' added on top of this value.
            If dataArray.Length > indexVariable Then result.DateTime = Converters.FromString.ToDateTime(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then
                ' After decoding, the time is expected as "HH:mm": characters 0-1 are hours and
                ' 3-4 are minutes, so "14:30" adds 14 hours and 30 minutes. A shorter or
                ' non-numeric value throws and leaves VerifyMode, Device and Sended unread.
                time = Functions.stringRebuild((dataArray(indexVariable)))
                result.DateTime = DateAdd(DateInterval.Hour, CInt(time.Substring(0, 2)), result.DateTime)
                result.DateTime = DateAdd(DateInterval.Minute, CInt(time.Substring(3, 2)), result.DateTime)
            End If
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.VerifyMode = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Device = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Sended = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))

        Catch ex As Exception

        End Try

        Return result
    End Function


End Class

End Namespace
