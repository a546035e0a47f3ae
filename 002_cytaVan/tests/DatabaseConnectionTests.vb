Public Class DatabaseConnectionTests

    <Fact>
    Public Sub SetConnectionStringThenConnectionString()
        Dim database As New WebServiceTools.DatabaseConnection
        database.Clear()
        database.SetConnectionString("Data Source=srv01;Initial Catalog=Presenze;User ID=sa;Password=segreta")
        Assert.Equal("Server=srv01;Database=Presenze;User Id=sa;Password=segreta;Application Name=cytaVan;MultipleActiveResultSets=True;Max Pool Size=100;", database.ConnectionString)
    End Sub

End Class
