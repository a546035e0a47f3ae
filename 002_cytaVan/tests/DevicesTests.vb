Imports cytaVan.AttendantDevices

Public Class DevicesTests

    Public Sub New()
        ' Ensure sets the shared logger only when none is set yet, so BaseKit.Logger is filled
        ' whichever test class runs first.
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
        ' Assigning the values a second time must leave Changed False and raise no event, so
        ' handlers hear only of real changes.
        device.Index = 3
        device.Description = "Ingresso"
        device.Connection = AttendantDevices.Settings.ConnectionType.LAN
        Assert.False(device.Changed)
        Assert.Empty(raised)
    End Sub

    <Fact>
    Public Sub R0701SetConnectionStatus()
        Dim device As New R0701.DeviceR0701("SN-R", 2)
        ' A handle of 0 means not connected. A nonzero handle connects and is kept in
        ' CommHandleIndex. Passing False as the second argument disconnects even with a nonzero
        ' handle.
        device.SetConnectionStatus(0)
        Assert.False(device.Connected)
        device.SetConnectionStatus(7)
        Assert.True(device.Connected)
        Assert.Equal(7, device.CommHandleIndex)
        device.SetConnectionStatus(7, False)
        Assert.False(device.Connected)
        ' DeviceR0701 reports model R701 without the model being passed to its constructor.
        Assert.Equal(DeviceModel.R701, device.Model)
    End Sub

End Class
