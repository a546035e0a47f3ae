' Assigns fixed numeric codes to command kinds, grouped by range: 1000 checks the service, 11xx
' company and account, 12xx devices, 13xx users, 14xx records.
Namespace Account.Enumerations
    Public Enum CommandType
        CheckService = 1000
        CompanyRegister = 1100
        CompanyReadLicense = 1113
        AccountRegister = 1151
        AccountConfirm = 1152
        AccountLogin = 1153
        AccountLoginStored = 1154
        AccountResetPassword = 1155
        AccountConvert = 1156
        DeviceRegister = 1200
        DeviceConfirm = 1201
        DeviceSave = 1202
        DeviceRead = 1203
        DeviceConvert = 1204
        UsersSave = 1302
        UsersRead = 1303
        RecordsSave = 1402
    End Enum
End Namespace
