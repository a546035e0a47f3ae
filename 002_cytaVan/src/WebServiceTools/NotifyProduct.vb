' Product areas in steps of ten, from Generic 0 to Mobile 50.
Namespace WebServiceTools
    Public Enum NotifyProduct
        Generic = 0
        Device = 10
        Desktop = 20
        Cloud = 30
        SDK = 40
        Mobile = 50
    End Enum
End Namespace
