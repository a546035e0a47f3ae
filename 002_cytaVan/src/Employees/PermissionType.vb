Namespace Employees
    ''' <summary>
    ''' Credenziali di un permesso, con i valori di VerifyType
    ''' </summary>
    Public Enum PermissionType
        KeyPassword = VerifyType.Password
        Badge = VerifyType.Badge
    End Enum
End Namespace
