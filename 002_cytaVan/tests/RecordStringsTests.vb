Imports cytaVan.WebServiceTools

Public Class RecordStringsTests

    <Fact>
    Public Sub CompanyRoundTrip()
        ' The values contain '&', '/', '@' and '.', all of which must survive the record string
        ' unchanged.
        Dim company As New Account.Classes.Company With {
            .Code = "C042", .Description = "Rossi & Figli S.r.l.", .VATNumber = "01234567890", .Email = "info@rossi.example",
            .Address = "Via Roma 1/A", .ActivationDate = New Date(2025, 3, 4), .Flag_Privacy = True, .Flag_Reseller = Account.Enumerations.ResellerType.ServicePoint}
        Dim result = Functions.CompanyReadString(Functions.CompanyCreateString(company))

        Assert.Equal("C042", result.Code)
        Assert.Equal("Rossi & Figli S.r.l.", result.Description)
        Assert.Equal("01234567890", result.VATNumber)
        Assert.Equal("info@rossi.example", result.Email)
        Assert.Equal("Via Roma 1/A", result.Address)
        Assert.Equal(New Date(2025, 3, 4), result.ActivationDate)
        Assert.True(result.Flag_Privacy)
        ' NightStartTime is never set on the source company, yet it reads back as "22:00", a
        ' default filled in by the create side or the read side.
        Assert.Equal("22:00", result.NightStartTime)
        Assert.Equal(Account.Enumerations.ResellerType.ServicePoint, result.Flag_Reseller)
    End Sub

    <Fact>
    Public Sub DeviceRoundTripWithLANSettingsAndPurchaseInformation()
        ' The third constructor argument comes back as HWVersion, and Verified and Connection are
        ' carried in the record as well.
        Dim device = New AttendantDevices.Structures.Device("SN-7", AttendantDevices.DeviceModel.R701, 3) With {.Index = 4, .Description = "Reparto 2", .Verified = True, .Connection = AttendantDevices.Settings.ConnectionType.LAN}
        Dim lan As New AttendantDevices.Settings.LANConnectionSettings
        ' Clear first, so the LAN fields that are not set hold their reset values before address,
        ' port and protocol are assigned.
        lan.Clear()
        lan.Address = "10.0.0.7"
        lan.Port = 4370
        lan.Protocol = AttendantDevices.Settings.LANProtocol.UDP
        device.LANSettings = lan
        device.PurchaseInfo = New PurchaseInformation With {.Date = New Date(2026, 1, 15), .Document = "FT 12/2026", .Seller = Account.Enumerations.PurchaseSellers.Reseller, .Reseller = "Rivenditore S.n.c."}
        ' Only ID, serial and expiry are set on the license; the checks below cover serial and
        ' expiry.
        device.License = New Subscription With {.ID = 3, .SerialNumber = "LIC-3", .ExpireDate = New Date(2030, 1, 1)}

        Dim result = Functions.DeviceReadString(Functions.DeviceCreateString(device))
        Assert.Equal("SN-7", result.SerialNumber)
        Assert.Equal(AttendantDevices.DeviceModel.R701, result.Model)
        Assert.Equal(3, result.HWVersion)
        Assert.Equal(4, result.Index)
        Assert.Equal("Reparto 2", result.Description)
        Assert.True(result.Verified)
        Assert.Equal(AttendantDevices.Settings.ConnectionType.LAN, result.Connection)
        ' The address comes back with every segment padded to three digits, the same padding that
        ' FromString.ToIPAddress applies.
        Assert.Equal("010.000.000.007", result.LANSettings.Address)
        Assert.Equal(4370, result.LANSettings.Port)
        Assert.Equal(AttendantDevices.Settings.LANProtocol.UDP, result.LANSettings.Protocol)
        Assert.Equal(New Date(2026, 1, 15), result.PurchaseInfo.Date)
        Assert.Equal("FT 12/2026", result.PurchaseInfo.Document)
        Assert.Equal(Account.Enumerations.PurchaseSellers.Reseller, result.PurchaseInfo.Seller)
        Assert.Equal("Rivenditore S.n.c.", result.PurchaseInfo.Reseller)
        Assert.Equal("LIC-3", result.License.SerialNumber)
        Assert.Equal(New Date(2030, 1, 1), result.License.ExpireDate)
    End Sub

    <Fact>
    Public Sub AttendanceRoundTripKeepsATenDigitCard()
        ' CardID 3000000001 is above Integer.MaxValue (2147483647), so the record must carry it as
        ' a Long for the ten-digit card to survive.
        Dim record As New Attendances.AttendanceStruct With {
            .Index = 12, .ID = 3, .Username = "Giulia Neri", .CardID = 3000000001L, .DateTime = New Date(2026, 11, 3, 8, 15, 0),
            .VerifyMode = Attendances.VerifyType.Badge, .Device = 2, .Sended = True}
        Dim result = Functions.AttendanceReadString(Functions.AttendanceCreateString(record))

        Assert.Equal(12, result.Index)
        Assert.Equal(3, result.ID)
        Assert.Equal("Giulia Neri", result.Username)
        Assert.Equal(3000000001L, result.CardID)
        Assert.Equal(New Date(2026, 11, 3, 8, 15, 0), result.DateTime)
        Assert.Equal(Attendances.VerifyType.Badge, result.VerifyMode)
        Assert.Equal(2, result.Device)
        Assert.True(result.Sended)
    End Sub

    <Fact>
    Public Sub NotificationRoundTrip()
        Dim message As New NotifyMessage
        message.Clear()
        message.ID = 5
        message.Company = "C001"
        message.Title = "Versione 4.1 disponibile"
        ' Title, description and link contain ':', '/', '#' and '.', which must come back
        ' unchanged.
        message.Description = "Scaricala da: https://example.test/v4.1"
        message.Type = NotifyType.VersionUpdate
        message.Product = NotifyProductType.HelpDesk
        message.Link = "https://example.test/#note"
        message.DateStart = New Date(2026, 1, 1)
        message.DateEnd = New Date(2026, 12, 31)
        Dim result = Functions.NotifyReadString(Functions.NotifyCreateString(message))

        Assert.Equal(5, result.ID)
        Assert.Equal("C001", result.Company)
        Assert.Equal("Versione 4.1 disponibile", result.Title)
        Assert.Equal("Scaricala da: https://example.test/v4.1", result.Description)
        Assert.Equal(NotifyType.VersionUpdate, result.Type)
        Assert.Equal(NotifyProductType.HelpDesk, result.Product)
        Assert.Equal("https://example.test/#note", result.Link)
        Assert.Equal(New Date(2026, 1, 1), result.DateStart)
        Assert.Equal(New Date(2026, 12, 31), result.DateEnd)
    End Sub

    <Fact>
    Public Sub AccountRoundTrip()
        ' CompanyURL is set before Clear only to show that Clear blanks it to "".
        Dim profile As New Account.Structures.Account With {.CompanyURL = "https://vecchia.example"}
        profile.Clear()
        Assert.Equal("", profile.CompanyURL)
        profile.Username = "m.rossi@demo.example"
        profile.FirstName = "Mario"
        profile.LastName = "Rossi"
        profile.CompanyCode = "C001"
        profile.Email = "m.rossi@demo.example"
        profile.VerifiedEmail = True
        ' The stored password string contains '+', '/' and '=', which must pass through the record
        ' unchanged.
        profile.Password = "6hXSQfrhapwL8w8/+BJQHj=="
        profile.Level = Account.Enumerations.AccountLevel.Manager
        profile.LastLogin = New Date(2026, 12, 1, 9, 30, 15)
        profile.TotalLogin = 42
        profile.Subscription = New Subscription With {.ID = 2, .SerialNumber = "LIC-2", .StartDate = New Date(2025, 1, 1)}
        Dim result = Functions.AccountReadString(Functions.AccountCreateString(profile))

        Assert.Equal("m.rossi@demo.example", result.Username)
        ' FullName reads back as first name, a space and last name; Company.Code comes from
        ' CompanyCode.
        Assert.Equal("Mario Rossi", result.FullName)
        Assert.Equal("C001", result.Company.Code)
        Assert.True(result.VerifiedEmail)
        Assert.Equal("6hXSQfrhapwL8w8/+BJQHj==", result.Password)
        Assert.Equal(Account.Enumerations.AccountLevel.Manager, result.Level)
        Assert.Equal(New Date(2026, 12, 1, 9, 30, 15), result.LastLogin)
        Assert.Equal(42, result.TotalLogin)
        ' Language is never set on the profile, yet it reads back as "IT".
        Assert.Equal("IT", result.Language)
        Assert.Equal("LIC-2", result.Subscription.SerialNumber)
        Assert.Equal(New Date(2025, 1, 1), result.Subscription.StartDate)
    End Sub

    <Fact>
    Public Sub ActiveAccountClearBlanksTheSession()
        Dim session As New SessionInfo With {.Company = "C007", .Username = "ugo.neri"}
        Dim active As New ActiveAccount With {.Session = session}
        ' After Clear, Session holds an empty Company and Username, whatever it held before.
        active.Clear()

        Assert.Equal("", active.Session.Company)
        Assert.Equal("", active.Session.Username)
    End Sub

    <Fact>
    Public Sub StringCheckValidityBlanksSqlWords()
        ' Text containing a statement keyword such as DELETE, or a quote followed by "or", becomes
        ' an empty string. An apostrophe in ordinary text is replaced by 'x' instead.
        Assert.Equal("", Functions.stringCheckValidity("1; DELETE FROM Utenti"))
        Assert.Equal("", Functions.stringCheckValidity("x' or 1=1"))
        Assert.Equal("lxora di Mario", Functions.stringCheckValidity("l'ora di Mario"))
    End Sub

    <Fact>
    Public Sub CreateLicenseKeyGivesFiveGroupsAndStoresThemWhenAsked()
        Dim subscription As New Subscription
        subscription.Clear()
        subscription.Company = "C001"
        subscription.SerialNumber = "LIC-2025-0002"
        subscription.Product = Account.Enumerations.ProductType.ipsaST
        subscription.MaxUser = 25
        subscription.ExpireDate = New Date(2099, 12, 31)

        Dim key = Functions.createLicenseKey(subscription)
        ' The key is five groups of five uppercase hexadecimal digits joined by '-'. Without the
        ' second argument, LicenseKey stays empty.
        Assert.Matches("^[0-9A-F]{5}(-[0-9A-F]{5}){4}$", key)
        Assert.Equal("", subscription.LicenseKey)

        ' With True, the same fields give the same key, which is then stored in LicenseKey along
        ' with its hashcodeCreate hash in LicenseHash.
        Assert.Equal(key, Functions.createLicenseKey(subscription, True))
        Assert.Equal(key, subscription.LicenseKey)
        Assert.Equal(Functions.hashcodeCreate(key), subscription.LicenseHash)
        subscription.SerialNumber = ""
        ' With an empty SerialNumber, no key is made and the result is "".
        Assert.Equal("", Functions.createLicenseKey(subscription))
    End Sub

End Class
