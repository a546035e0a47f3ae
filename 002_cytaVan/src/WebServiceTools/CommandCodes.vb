' Fixed request codes for the web service, each a tilde followed by three letters; as Const
' members of a structure, they are read through the type name and need no instance.
Namespace WebServiceTools
    Public Structure CommandCodes
        Public Const CheckService As String = "~SCK"

        Public Const CompanyRegister As String = "~CRE"
        Public Const CompanyRead As String = "~CRD"
        Public Const CompanyReadLicenses As String = "~CRL"

        Public Const AccountRegister As String = "~ARE"
        Public Const AccountConfirm As String = "~ACF"
        Public Const AccountLogin As String = "~ALI"
        Public Const AccountLoginStored As String = "~ALS"
        Public Const AccountResetPassword As String = "~ARP"
        Public Const AccountConvert As String = "~ACV"

        Public Const DeviceRegister As String = "~DRE"
        ''' <summary>
        ''' Has no same-named CommandType member, and CommandType's AccountCheckConvert has no
        ''' constant in this structure.
        ''' </summary>
        Public Const DeviceRegisterServer As String = "~RHW"
        Public Const DeviceConfirm As String = "~DCF"
        Public Const DeviceSave As String = "~DSV"
        Public Const DeviceRead As String = "~DRD"
        Public Const DeviceConvert As String = "~DCV"

        Public Const UsersSave As String = "~USV"
        Public Const UsersRead As String = "~URD"

        Public Const RecordsSave As String = "~RSV"
        Public Const RecordsSaveSingle As String = "~RSS"
        Public Const RecordsElabData As String = "~RED"

        Public Const NotifyRead As String = "~NRD"
    End Structure

End Namespace
