' Numeric command identifiers grouped by range: 1000 is the service check, the 1100s cover company
' and account, the 1200s device, the 1300s users, the 1400s records and the 1500s notifications.
Namespace WebServiceTools
    Public Enum CommandType
        CheckService = 1000

        CompanyRegister = 1100
        CompanyRead = 1101
        ''' <summary>
        ''' 1113 breaks the 1100 to 1101 run, and account codes go on from 1151.
        ''' </summary>
        CompanyReadLicense = 1113

        AccountRegister = 1151
        AccountConfirm = 1152
        AccountLogin = 1153
        AccountLoginStored = 1154
        AccountResetPassword = 1155
        AccountConvert = 1156
        AccountCheckConvert = 1157

        DeviceRegister = 1200
        DeviceConfirm = 1201
        DeviceSave = 1202
        DeviceRead = 1203
        DeviceConvert = 1204

        UsersSave = 1302
        UsersRead = 1303

        RecordsSave = 1402
        RecordsSaveSingle = 1403
        RecordsElabData = 1410

        NotifyRead = 1501
    End Enum

End Namespace
