' Mail account protocol; POP3 is 0 and so the default.
Namespace WebServiceTools
    Public Enum EmailAccountType
        POP3
        IMAP
    End Enum
End Namespace
