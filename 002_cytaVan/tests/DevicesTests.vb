Imports cytaVan.AttendantDevices

Public Class DevicesTests

    Public Sub New()
        TestLogger.Ensure()
    End Sub

    <Fact>
    Public Sub SettersMarkChangedAndRaiseOnlyWhenTheValueChanges()
        Dim device As New Device("SN-1", DeviceModel.R701)
        Dim raised As New List(Of String)
        AddHandler device.IndexChanged, Sub(sender) raised.Add("Index")
        AddHandler device.DescriptionChanged, Sub(sender) raised.Add("Description")
        AddHandler device.ConnectionChanged, Sub(sender) raised.Add("Connection")

        device.Index = 3
        device.Description = "Ingresso"
        device.Connection = AttendantDevices.Settings.ConnectionType.LAN
        Assert.True(device.Changed)
        Assert.Equal({"Index", "Description", "Connection"}, raised)

        device.Changed = False
        raised.Clear()
        device.Index = 3
        device.Description = "Ingresso"
        device.Connection = AttendantDevices.Settings.ConnectionType.LAN
        Assert.False(device.Changed)
        Assert.Empty(raised)
    End Sub

    <Fact>
    Public Sub RecordGivesAndTakesAllFields()
        Dim lan As New AttendantDevices.Settings.LANConnectionSettings
        lan.Clear()
        lan.Address = "10.1.1.9"
        lan.Port = 5005
        Dim source As New AttendantDevices.Structures.Device("SN-9", DeviceModel.R701, 4) With {
            .Index = 6, .Description = "Magazzino", .Connection = AttendantDevices.Settings.ConnectionType.LAN, .LANSettings = lan, .Verified = True,
            .PurchaseInfo = New PurchaseInformation With {.Document = "DDT 7"}, .Flag_Active = True, .License = New Subscription With {.SerialNumber = "LIC-9"}}

        Dim device As New Device("", DeviceModel.Generic)
        device.Record = source
        Dim result = device.Record

        Assert.Equal("SN-9", result.SerialNumber)
        Assert.Equal(DeviceModel.R701, result.Model)
        Assert.Equal(4, result.HWVersion)
        Assert.Equal(6, result.Index)
        Assert.Equal("Magazzino", result.Description)
        Assert.Equal(AttendantDevices.Settings.ConnectionType.LAN, result.Connection)
        Assert.True(result.LANSettings = lan)
        Assert.True(result.Verified)
        Assert.Equal("DDT 7", result.PurchaseInfo.Document)
        Assert.True(result.Flag_Active)
        Assert.Equal("LIC-9", result.License.SerialNumber)
    End Sub

    <Fact>
    Public Sub R0701SetConnectionStatus()
        Dim device As New R0701.DeviceR0701("SN-R", 2)
        device.SetConnectionStatus(0)
        Assert.False(device.Connected)
        device.SetConnectionStatus(7)
        Assert.True(device.Connected)
        Assert.Equal(7, device.CommHandleIndex)
        device.SetConnectionStatus(7, False)
        Assert.False(device.Connected)
        Assert.Equal(DeviceModel.R701, device.Model)
    End Sub

End Class
