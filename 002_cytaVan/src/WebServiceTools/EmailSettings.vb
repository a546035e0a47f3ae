Namespace WebServiceTools
    ''' <summary>
    ''' Holds one mail account's login, sender, signature, server and copy settings as a value type,
    ''' so assigning it copies every field, including both nested EmailServer values.
    ''' </summary>
    Public Structure EmailSettings
        Public Username As String
        Public Password As String
        Public From As String
        Public Sign As String
        Public Type As EmailAccountType
        Public IMAP As EmailServer
        Public SMTP As EmailServer
        Public CC As String
        Public BCC As String
        Public Compression As Byte
        Public Authentication As Byte
        Public RequireConfirmRead As Boolean
        ''' <summary>
        ''' Resets the account in place: text fields become empty strings rather than Nothing, byte
        ''' and Boolean options become 0 and False, and each server entry is reset by
        ''' EmailServer.Clear.
        ''' </summary>
        Public Sub Clear()
            Try
                Username = ""
                Password = ""
                From = ""
                Sign = ""
                ' A cleared account defaults to POP3.
                Type = EmailAccountType.POP3
                ' IMAP and SMTP are fields, so their Clear changes the stored values; if they were
                ' properties, it would reset a returned copy.
                IMAP.Clear()
                SMTP.Clear()
                CC = ""
                BCC = ""
                Compression = 0
                Authentication = 0
                RequireConfirmRead = False
            Catch ex As Exception

            End Try
        End Sub
    End Structure
    ''' <summary>
    ''' Describes one mail server; a cleared entry has an empty Server, Port 0, SSL off and Type 0.
    ''' </summary>
    Public Structure EmailServer
        Public Server As String
        Public Port As Int64
        Public SSL As Boolean
        Public Type As Short
        Public Sub Clear()
            Try
                Server = ""
                Port = 0
                SSL = False
                Type = 0
            Catch ex As Exception

            End Try
        End Sub
    End Structure
End Namespace
