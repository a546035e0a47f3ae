''' <summary>
''' Checks that a list of subscriptions comes back intact after being written to a record string and
''' read again, and that Active follows the start and expiry dates around today. NewSubscription
''' builds every case from a cleared Subscription, so the lists and reset dates are in place before
''' the chosen fields are set.
''' </summary>
Public Class ProductsTests

    Private Shared Function NewSubscription(id As Integer, serial As String, startDate As Date, expireDate As Date, nfr As Boolean) As Subscription
        Dim result As New Subscription
        ' Clear comes first so the two lists are not Nothing and every date left unset holds the
        ' 1900 reset value.
        result.Clear()
        result.ID = id
        result.Company = "C001"
        result.Product = cytaVan.Account.Enumerations.ProductType.ipsaST
        result.SerialNumber = serial
        result.StartDate = startDate
        result.ExpireDate = expireDate
        result.NFR = nfr
        Return result
    End Function

    <Fact>
    Public Sub ProductListRoundTrip()
        Dim items As New List(Of Subscription) From {
            NewSubscription(1, "SN-001", New Date(2025, 1, 1), New Date(2025, 12, 31), False),
            NewSubscription(2, "SN-002", New Date(2026, 2, 1), New Date(2027, 1, 31), True)
        }
        ' The round trip writes the list and reads it back. The loop compares ID, product, serial,
        ' both dates and NFR, in the original order, but not Company.
        Dim result = Functions.ProductListReadString(Functions.ProductListCreateString(items))

        Assert.Equal(2, result.Count)
        For counter = 0 To 1
            Assert.Equal(items(counter).ID, result(counter).ID)
            Assert.Equal(items(counter).Product, result(counter).Product)
            Assert.Equal(items(counter).SerialNumber, result(counter).SerialNumber)
            Assert.Equal(items(counter).StartDate, result(counter).StartDate)
            Assert.Equal(items(counter).ExpireDate, result(counter).ExpireDate)
            Assert.Equal(items(counter).NFR, result(counter).NFR)
        Next
    End Sub

    <Fact>
    Public Sub SubscriptionActiveOnlyBetweenItsDates()
        Assert.True(NewSubscription(1, "A", Date.Today.AddDays(-1), Date.Today.AddDays(1), False).Active)
        ' A start date after today, or an expiry before today, makes Active False.
        Assert.False(NewSubscription(2, "B", Date.Today.AddDays(1), Date.Today.AddDays(30), False).Active)
        Assert.False(NewSubscription(3, "C", Date.Today.AddDays(-30), Date.Today.AddDays(-1), False).Active)
    End Sub

End Class
