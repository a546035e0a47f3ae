''' <summary>
''' Checks that DatabaseConnection splits a connection string into server, database, user and
''' password, and rebuilds it with its own key names and extra settings.
''' </summary>
Public Class DatabaseConnectionTests

    <Fact>
    Public Sub SetConnectionStringThenConnectionString()
        Dim database As New WebServiceTools.DatabaseConnection
        database.Clear()
        database.SetConnectionString("Data Source=srv01;Initial Catalog=Presenze;User ID=sa;Password=segreta")
        ' The rebuilt string uses Server, Database and User Id as keys and adds the application
        ' name, MultipleActiveResultSets and the pool size, none of which were in the input.
        Assert.Equal("Server=srv01;Database=Presenze;User Id=sa;Password=segreta;Application Name=cytaVan;MultipleActiveResultSets=True;Max Pool Size=100;", database.ConnectionString)
    End Sub

    <Fact>
    Public Sub SetConnectionStringTrimsKeysAndKeepsAnEqualsSignInTheValue()
        Dim database As New WebServiceTools.DatabaseConnection
        ' The space after each ';' is trimmed from the key, and only the first '=' separates key
        ' from value, so "ab=cd" stays whole.
        database.SetConnectionString("Data Source=SRV03; Initial Catalog=DB5; User ID=u5; Password=ab=cd")
        Assert.Equal("SRV03", database.ServerName)
        Assert.Equal("DB5", database.DatabaseName)
        Assert.Equal("u5", database.UserName)
        Assert.Equal("ab=cd", database.Password)
    End Sub

End Class
