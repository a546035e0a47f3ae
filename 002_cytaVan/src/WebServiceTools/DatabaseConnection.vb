' Holds the settings for one SQL Server database. SetConnectionString fills the server, database,
' user and password fields from a keyword string, and ConnectionString builds a SqlClient string
' from those same four fields plus fixed application name, MARS and pool size settings. Because
' this is a structure, a call made on a copy changes only that copy.
Imports System.Data.SqlClient
Namespace WebServiceTools
    Public Structure DatabaseConnection
        Public ArchiveType As Byte
        Public DatabaseName As String
        Public ServerName As String
        Public Name As String
        Public UserName As String
        Public Password As String
        Public DSN As String
        Public Provider As String
        Public Connection As SqlConnection
        ''' <summary>
        ''' Empty fields are still written, so "Server=;" appears when ServerName is empty.
        ''' ArchiveType, Name, DSN and Provider never appear in the result.
        ''' </summary>
        Public ReadOnly Property ConnectionString As String
            Get
                Dim resp As String = ""
                Try
                    resp = "Server=" & Me.ServerName & ";" &
                        "Database=" & Me.DatabaseName & ";" &
                        "User Id=" & Me.UserName & ";" &
                        "Password=" & Me.Password & ";" &
                        "Application Name=cytaVan;" &
                        "MultipleActiveResultSets=True;" &
                        "Max Pool Size=100;"
                Catch ex As Exception

                End Try
                Return resp
            End Get
        End Property
        ''' <summary>
        ''' Keys match ignoring case and surrounding spaces; a value keeps any "=" after the first.
        ''' An error stops parsing, and fields set before it keep their new values.
        ''' </summary>
        Public Sub SetConnectionString(ByVal stringParam As String)
            Try
                Dim strArray As String()
                ' A trailing ";" gives an empty item, whose key matches no case, so it is skipped
                ' without reading strArray(1). A Nothing argument throws inside the Try, and no
                ' field changes.
                Dim stringList As String() = stringParam.Split(";"c)
                For Each item As String In stringList
                    strArray = item.Split(New Char() {"="c}, 2)
                    ' Only the key is trimmed, so "Data Source= srv" stores " srv" with its space.
                    ' Unknown keys are ignored, and a repeated key ends with its last value.
                    Select Case strArray(0).Trim.ToLower
                        Case "Data Source".ToLower : Me.ServerName = strArray(1)
                        Case "Initial Catalog".ToLower : Me.DatabaseName = strArray(1)
                        Case "User ID".ToLower : Me.UserName = strArray(1)
                        Case "Password".ToLower : Me.Password = strArray(1)
                    End Select
                Next
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Only the reference to Connection is dropped. The SqlConnection object is neither closed
        ''' nor disposed here.
        ''' </summary>
        Public Sub Clear()
            Try
                Me.ArchiveType = 0
                Me.DatabaseName = ""
                Me.ServerName = ""
                Me.Name = ""
                Me.UserName = ""
                Me.Password = ""
                Me.DSN = ""
                Me.Provider = ""
                Me.Connection = Nothing
            Catch ex As Exception

            End Try
        End Sub
    End Structure
End Namespace
