Imports cytaVan.Employees

Public Class ListsTests

    Public Sub New()
        TestLogger.Ensure()
    End Sub

    <Fact>
    Public Sub EmployeeListAddReplacesTheSameIDFindsAndSorts()
        Dim list As New EmployeeList(Of Employee)
        list.Add(New Employee With {.ID = 3, .Username = "primo"})
        list.Add(New Employee With {.ID = 1, .Username = "altro"})
        ' Adding an ID that is already present replaces the stored employee instead of appending,
        ' so the count stays at two and Find(3) returns the later one.
        list.Add(New Employee With {.ID = 3, .Username = "secondo"})

        Assert.Equal(2, list.Count)
        Assert.Equal("secondo", list.Find(3).Username)
        ' Find gives Nothing for an ID that is not in the list.
        Assert.Null(list.Find(99))
        list.Sort()
        Assert.Equal({1, 3}, list.Items.Select(Function(e) e.ID))
    End Sub

    <Fact>
    Public Sub EmployeeListAddPermissionCreatesThenUpdatesAndSelects()
        Dim list As New EmployeeList(Of Employee)
        list.Add(New Employee With {.ID = 1})
        ' A Permission whose ID is not yet in the list creates an employee for it. A second
        ' Permission with the same ID updates that employee: KeyPassword fills Password and Badge
        ' fills Badge.
        list.Add(New Permission With {.ID = 9, .Type = PermissionType.KeyPassword, .Value = "1234", .Level = EmployeeLevel.Administrator, .Enabled = True})
        list.Add(New Permission With {.ID = 9, .Type = PermissionType.Badge, .Value = "0000009009", .Level = EmployeeLevel.User, .Enabled = False})

        Assert.Equal(2, list.Count)
        Dim employee = list.Find(9)
        Assert.Equal("1234", employee.Password)
        Assert.Equal("0000009009", employee.Badge)
        ' Level and Enabled keep the values of the first permission, even though the second
        ' carried User and False. The permission Add also selects the employee it touched.
        Assert.Equal(EmployeeLevel.Administrator, employee.Level)
        Assert.True(employee.Enabled)
        Assert.Same(employee, list.SelectedItem)

        employee = New Employee
        ' On a fresh employee, SetPermission copies the ID, level, enabled flag and badge value
        ' from the permission.
        employee.SetPermission(New Permission With {.ID = 4, .Type = PermissionType.Badge, .Value = "0000004004", .Level = EmployeeLevel.Administrator, .Enabled = True})
        Assert.Equal(4, employee.ID)
        Assert.Equal(EmployeeLevel.Administrator, employee.Level)
        Assert.True(employee.Enabled)
        Assert.Equal("0000004004", employee.Badge)
    End Sub

    <Fact>
    Public Sub DeviceListFindsBySerialWithSelectionAndSortsByIndex()
        Dim list As New AttendantDevices.DeviceList(Of AttendantDevices.Device)
        Dim first As New AttendantDevices.Device("SN-A", AttendantDevices.DeviceModel.R701) With {.Index = 2}
        Dim second As New AttendantDevices.Device("SN-B", AttendantDevices.DeviceModel.Generic) With {.Index = 1}
        ' This device is given no Index, and Sort places it before the devices with Index 1 and 2.
        Dim third As New AttendantDevices.Device("SN-C")
        list.Add(first)
        list.Add(second)
        list.Add(third)

        ' With True as the second argument, the match also becomes SelectedItem; the searches
        ' after it pass no flag.
        Assert.Same(second, list.Find("SN-B", True))
        Assert.Same(second, list.SelectedItem)
        Assert.Null(list.Find("SN-Z"))
        Assert.Same(third, list.Find("SN-C"))
        list.Sort()
        Assert.Equal({"SN-C", "SN-B", "SN-A"}, list.Items.Select(Function(d) d.SerialNumber))
    End Sub

    <Fact>
    Public Sub NotifyListSortByGroup()
        Dim list As New NotifyObjects.NotifyList(Of WebServiceTools.NotifyMessage)
        For Each group In {"Licenze", "Aggiornamenti", "Manutenzione"}
            list.Add(New WebServiceTools.NotifyMessage With {.Group = group})
        Next
        ' SortByGroup orders the messages alphabetically by Group.
        list.SortByGroup()
        Assert.Equal({"Aggiornamenti", "Licenze", "Manutenzione"}, list.Items.Select(Function(n) n.Group))
    End Sub

End Class
