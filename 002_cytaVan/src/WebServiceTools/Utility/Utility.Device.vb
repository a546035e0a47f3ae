Namespace WebServiceTools.Utility

Partial Public Class Functions
    ''' <summary>
    ''' Serializes a device into 17 "⌂"-terminated fields. They hold identity, an always-empty field
    ''' at position 3, model and hardware version, verification, LAN settings, purchase information
    ''' and the license record. The order must match DeviceReadArray, which passes model and
    ''' hardware version from positions 4 and 5 to the constructor.
    ''' </summary>
    Public Shared Function DeviceCreateString(ByVal dataValue As cytaVan.AttendantDevices.IDevice) As String
        Dim result As String = ""

        Try
            result &= Functions.stringClear(dataValue.SerialNumber) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.Index)) & "⌂"
            result &= Functions.stringClear(dataValue.Description) & "⌂"
            ' Position 3 is written empty. DeviceReadArray skips it, so it has to stay here to
            ' keep the later positions aligned.
            result &= "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.Model)) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.HWVersion)) & "⌂"
            result &= Functions.stringClear(Converters.FromBoolean.ToString(dataValue.Verified)) & "⌂"
            'SETTINGS
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.Connection)) & "⌂"
            result &= Functions.stringClear(dataValue.LANSettings.Address) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.LANSettings.Port)) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.LANSettings.AddressType)) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.LANSettings.Protocol)) & "⌂"
            'PURCHASEINFO
            result &= Functions.stringClear(Converters.FromDate.ToString(dataValue.PurchaseInfo.Date)) & "⌂"
            result &= Functions.stringClear(dataValue.PurchaseInfo.Document) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.PurchaseInfo.Seller)) & "⌂"
            result &= Functions.stringClear(dataValue.PurchaseInfo.Reseller) & "⌂"

            ' The license is a nested Subscription record with "~" between its own fields. It is
            ' encoded again with stringClear, and DeviceReadArray decodes it before handing it to
            ' ProductsReadString.
            result &= Functions.stringClear(Functions.ProductsCreateString(dataValue.License, "~")) & "⌂"

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Splits on separator and parses with DeviceReadArray. If the split fails, result is returned
    ''' without having been assigned.
    ''' </summary>
    Public Shared Function DeviceReadString(ByVal dataString As String, Optional ByVal separator As String = "⌂") As AttendantDevices.Structures.Device
        Dim result As AttendantDevices.Structures.Device

        Try
            result = DeviceReadArray(dataString.Split(separator))
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Needs at least seven parts; with fewer, nothing is built and result is returned unassigned.
    ''' The device is constructed from serial number (position 0), model (4) and hardware version
    ''' (5), and the remaining fields are then read by position.
    ''' </summary>
    Public Shared Function DeviceReadArray(ByVal dataArray As String()) As cytaVan.AttendantDevices.Structures.Device
        Dim result As cytaVan.AttendantDevices.Structures.Device
        Try
            If dataArray.Length > 6 Then
                result = New cytaVan.AttendantDevices.Structures.Device(Functions.stringRebuild(dataArray(0)), Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(4))), Functions.stringRebuild(dataArray(5)))
                If Not IsNothing(result) Then
                    ' Position 0 is already used by the constructor, so the first increment moves
                    ' to Index at position 1.
                    Dim indexVariable As Integer = 0

                    indexVariable += 1
                    If dataArray.Length > indexVariable Then result.Index = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then result.Description = Functions.stringRebuild(dataArray(indexVariable))
                    ' These four increments jump from Description at 2 to Verified at 6. They pass
                    ' the empty field at 3 and the model and hardware version at 4 and 5 that the
                    ' constructor took.
                    indexVariable += 1
                    indexVariable += 1
                    indexVariable += 1
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then result.Verified = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then result.Connection = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
                    ' LAN settings are gathered into a separate object, cleared first so that
                    ' missing positions keep the cleared values. The object is assigned to the
                    ' device only after positions 8 to 11 have been read.
                    Dim LANSettings As New cytaVan.AttendantDevices.Settings.LANConnectionSettings
                    LANSettings.Clear()
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then LANSettings.Address = Functions.stringRebuild(dataArray(indexVariable))
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then LANSettings.Port = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then LANSettings.AddressType = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then LANSettings.Protocol = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))

                    result.LANSettings = LANSettings
                    ' Purchase information follows the same pattern over positions 12 to 15. It is
                    ' assigned before the license at position 16 is read, so a failure on the
                    ' license still leaves it set.
                    Dim PurchaseInfo As New cytaVan.Account.Structures.PurchaseInformation
                    PurchaseInfo.Clear()
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then PurchaseInfo.Date = Converters.FromString.ToDate(Functions.stringRebuild(dataArray(indexVariable)))
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then PurchaseInfo.Document = Functions.stringRebuild(dataArray(indexVariable))
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then PurchaseInfo.Seller = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then PurchaseInfo.Reseller = Functions.stringRebuild(dataArray(indexVariable))
                    result.PurchaseInfo = PurchaseInfo
                    indexVariable += 1
                    If dataArray.Length > indexVariable Then result.License = ProductsReadString(Functions.stringRebuild(dataArray(indexVariable)), "~")
                End If
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function


End Class


End Namespace
