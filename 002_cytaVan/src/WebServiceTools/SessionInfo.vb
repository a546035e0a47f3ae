' Tracks a client session: who connected, from where, with which version, and how often.
' UpdateInfo records a login, and GenerateClientHash builds a hash from the company, username,
' client name and save-password flag, storing it only on request.
Namespace WebServiceTools
    Public Structure SessionInfo
        Public ClientName As String
        Public ClientIP As String
        Public ClientVersion As String
        Public ClientInfo As String
        Public ClientHash As String
        Public Company As String
        Public User As String
        Public Username As String
        Public SavePassword As Boolean
        Public LastLogin As Date
        Public TotalLogin As Int64

        ''' <summary>
        ''' LastLogin gets a fixed early sentinel date, not Date.MinValue, and the login count
        ''' starts again from zero.
        ''' </summary>
        Public Sub Clear()
            ClientName = ""
            ClientIP = ""
            ClientVersion = ""
            ClientInfo = ""
            ClientHash = ""
            Company = ""
            User = ""
            Username = ""
            SavePassword = False
            LastLogin = #1/1/1900#
            TotalLogin = 0
        End Sub

        ''' <summary>
        ''' TotalLogin counts calls, so a call made on a copy is lost.
        ''' </summary>
        Public Sub UpdateInfo(name As String, IP As String, version As String, companyCode As String, userID As String)
            Try
                ClientName = name
                ClientIP = IP
                ClientVersion = version
                Company = companyCode
                Username = userID
                LastLogin = Date.Now
                TotalLogin += 1
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Passes this session's Company, Username, ClientName and SavePassword in that order. With
        ''' updateValue True, a Nothing result from a failed hash also overwrites ClientHash.
        ''' </summary>
        Public Function GenerateClientHash(Optional ByVal updateValue As Boolean = False) As String
            Dim resp As String = SessionInfo.GenerateClientHash(Company, Username, ClientName, SavePassword)
            If updateValue Then
                ClientHash = resp
            End If
            Return resp
        End Function

        ''' <summary>
        ''' The input is the four values joined by "|" with the flag as 1 or 0, so "A", "u", "pc"
        ''' and True give "A|u|pc|1". Any exception returns Nothing.
        ''' </summary>
        Public Shared Function GenerateClientHash(company As String, username As String, clientName As String, savePassword As Boolean) As String
            Dim resp As String = Nothing
            Try
                resp = Utility.Functions.hashcodeCreate(String.Format("{0}|{1}|{2}|{3}", company, username, clientName, If(savePassword, 1, 0)))
            Catch ex As Exception

            End Try
            Return resp
        End Function
    End Structure
End Namespace
