' Values 0 to 9 are fingerprint indexes, 10 is Password and 11 is Badge, so any value below 10
' means a fingerprint.
Namespace Employees
    Public Enum VerifyType
        FingerPrint0 = 0
        FingerPrint1 = 1
        FingerPrint2 = 2
        FingerPrint3 = 3
        FingerPrint4 = 4
        FingerPrint5 = 5
        FingerPrint6 = 6
        FingerPrint7 = 7
        FingerPrint8 = 8
        FingerPrint9 = 9
        Password = 10
        Badge = 11
    End Enum
End Namespace
