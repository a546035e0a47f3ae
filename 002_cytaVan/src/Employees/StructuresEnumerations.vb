' Employee levels, plus one string slot per fingerprint index from 0 to 9.
Namespace Employees
    Public Enum EmployeeLevel
        User = 0
        Administrator = 1
        SuperUser = 2
    End Enum

    ''' <summary>
    ''' Field numbers match VerifyType FingerPrint0 to FingerPrint9, values 0 to 9.
    ''' </summary>
    Public Structure VerifyPermission
        Dim FingerPrint0 As String
        Dim FingerPrint1 As String
        Dim FingerPrint2 As String
        Dim FingerPrint3 As String
        Dim FingerPrint4 As String
        Dim FingerPrint5 As String
        Dim FingerPrint6 As String
        Dim FingerPrint7 As String
        Dim FingerPrint8 As String
        Dim FingerPrint9 As String
    End Structure
End Namespace
