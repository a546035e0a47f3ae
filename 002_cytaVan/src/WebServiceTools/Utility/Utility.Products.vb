Namespace WebServiceTools.Utility

Partial Public Class Functions

    ''' <summary>
    ''' Writes a subscription as 12 fields in the order ProductsReadArray reads them, each followed
    ''' by separator, including the last. Account and device records nest it with "~", while
    ''' ProductListCreateString uses the default "⌂".
    ''' </summary>
    Public Shared Function ProductsCreateString(ByVal dataValue As cytaVan.Account.Structures.Subscription,
                                                 Optional ByVal separator As String = "⌂") As String
        Dim result As String = ""

        Try
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.ID)) & separator
            result &= Functions.stringClear(dataValue.Company) & separator
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.Product)) & separator
            result &= Functions.stringClear(dataValue.SerialNumber) & separator
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.MaxUser)) & separator
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.AssignedUser)) & separator
            result &= Functions.stringClear(Converters.FromDate.ToString(dataValue.StartDate)) & separator
            result &= Functions.stringClear(Converters.FromDate.ToString(dataValue.ExpireDate)) & separator
            result &= Functions.stringClear(dataValue.LicenseKey) & separator
            result &= Functions.stringClear(dataValue.LicenseHash) & separator
            result &= Functions.stringClear(Converters.FromBoolean.ToString(dataValue.NFR)) & separator
            result &= Functions.stringClear(Converters.FromBoolean.ToString(dataValue.Active)) & separator

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Splits on separator and parses with ProductsReadArray. If the split fails, result is
    ''' returned unassigned.
    ''' </summary>
    Public Shared Function ProductsReadString(ByVal dataString As String,
                                              Optional ByVal separator As String = "⌂") As cytaVan.Account.Structures.Subscription
        Dim result As cytaVan.Account.Structures.Subscription

        Try
            result = ProductsReadArray(dataString.Split(separator))
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Clears the subscription, then reads by position, each field only if present. Numeric, date
    ''' and Boolean fields are decoded with stringRebuild and parsed. Company, SerialNumber,
    ''' LicenseKey and LicenseHash are stored as received, so on a direct call those four keep any
    ''' stringClear substitutions.
    ''' </summary>
    Public Shared Function ProductsReadArray(ByVal dataArray As String()) As cytaVan.Account.Structures.Subscription
        Dim result As New cytaVan.Account.Structures.Subscription

        Try
            result.Clear()
            Dim indexVariable As Integer = 0

            If dataArray.Length > indexVariable Then result.ID = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            ' Taken without stringRebuild; AccountReadArray and DeviceReadArray decode the whole
            ' nested record before calling here.
            If dataArray.Length > indexVariable Then result.Company = dataArray(indexVariable)
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Product = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.SerialNumber = dataArray(indexVariable)
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.MaxUser = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.AssignedUser = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.StartDate = Converters.FromString.ToDate(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.ExpireDate = Converters.FromString.ToDate(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.LicenseKey = dataArray(indexVariable)
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.LicenseHash = dataArray(indexVariable)
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.NFR = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Joins subscriptions with separator, each written by ProductsCreateString with its default
    ''' "⌂" field separator, so "§" must not appear inside any field. An empty list gives "".
    ''' </summary>
    Public Shared Function ProductListCreateString(ByVal dataValues As IList(Of cytaVan.Account.Structures.Subscription),
                                                   Optional ByVal separator As String = "§") As String
        Dim result As String = ""

        Try
            For counter As Integer = 0 To dataValues.Count - 1
                ' The separator goes only between items, so n subscriptions produce n-1
                ' separators.
                If counter > 0 Then result &= separator
                result &= ProductsCreateString(dataValues.Item(counter))

            Next

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Splits on separator and parses every row with ProductsReadString using "⌂". String.Split
    ''' returns one empty part for an empty string, so "" yields a list holding one subscription
    ''' read from an empty row, not an empty list.
    ''' </summary>
    Public Shared Function ProductListReadString(ByVal dataString As String, Optional ByVal separator As String = "§") As List(Of cytaVan.Account.Structures.Subscription)
        Dim result As New List(Of cytaVan.Account.Structures.Subscription)

        Try
            Dim rows() As String = dataString.Split(separator)
            For counter As Integer = 0 To rows.Length - 1
                result.Add(ProductsReadString(rows(counter)))
            Next
        Catch ex As Exception

        End Try

        Return result
    End Function

End Class


End Namespace
