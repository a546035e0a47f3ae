Namespace WebServiceTools.Utility

Partial Public Class Functions

    ''' <summary>
    ''' Serializes a notification into 13 "⌂"-terminated fields in the order NotifyReadArray uses.
    ''' Position 6 is always written empty and must stay, to keep Link and the later fields aligned.
    ''' </summary>
    Public Shared Function NotifyCreateString(ByVal dataValue As INotifyMessage) As String
        Dim result As String = ""

        Try
            result &= stringClear(Converters.FromInteger.ToString(dataValue.ID)) & "⌂"
            result &= stringClear(dataValue.Company) & "⌂"
            result &= stringClear(dataValue.Title) & "⌂"
            result &= stringClear(dataValue.Description) & "⌂"
            result &= stringClear(Converters.FromInteger.ToString(dataValue.Type)) & "⌂"
            result &= stringClear(Converters.FromInteger.ToString(dataValue.Product)) & "⌂"
            ' Empty placeholder at position 6, between Product and Link.
            result &= "⌂"
            result &= stringClear(dataValue.Link) & "⌂"
            result &= stringClear(dataValue.DetailTitle) & "⌂"
            result &= stringClear(dataValue.DetailLink) & "⌂"
            result &= stringClear(Converters.FromDate.ToString(dataValue.DateStart)) & "⌂"
            result &= stringClear(Converters.FromDate.ToString(dataValue.DateEnd)) & "⌂"
            result &= stringClear(Converters.FromBoolean.ToString(dataValue.Active)) & "⌂"

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Splits on separator and parses with NotifyReadArray. result starts as a new NotifyMessage,
    ''' so a split failure returns an empty message.
    ''' </summary>
    Public Shared Function NotifyReadString(ByVal dataString As String, Optional ByVal separator As String = "⌂") As INotifyMessage
        Dim result As New NotifyMessage

        Try
            result = NotifyReadArray(dataString.Split(separator))

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Reads fields by position, each only if the array reaches it. An exception stops at that
    ''' field, and the fields already filled are kept.
    ''' </summary>
    Public Shared Function NotifyReadArray(ByVal dataArray As String()) As INotifyMessage
        Dim result As New NotifyMessage

        Try
            Dim indexVariable As Integer = 0

            ' Unlike the other fields, the ID is parsed from the raw part without stringRebuild.
            If dataArray.Length > indexVariable Then result.ID = Converters.FromString.ToInteger(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Company = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Title = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Description = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Type = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Product = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            ' This extra increment skips the empty field at position 6, so Link is read from
            ' position 7.
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Link = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.DetailTitle = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.DetailLink = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            ' DateStart and DateEnd sit at positions 10 and 11.
            If dataArray.Length > indexVariable Then result.DateStart = Converters.FromString.ToDate(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.DateEnd = Converters.FromString.ToDate(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1

        Catch ex As Exception

        End Try

        Return result
    End Function

End Class


End Namespace
