Namespace Converters
Public Class FromBoolean
    Public Shared Function ToByte(ByVal value As Boolean) As Byte
        Dim Results As Byte = 0
        Try
            Results = If(value, 1, 0)
        Catch ex As Exception
        End Try
        Return Results
    End Function
    Public Shared Function ToString(ByVal value As Boolean) As String
        Dim Results As String = ""
        Try
            Results = If(value, "1", "0")
        Catch ex As Exception
        End Try
        Return Results
    End Function
    Public Shared Function ToStringInt(ByVal value As Boolean) As String
        Dim Results As String = ""
        Try
            Results = If(value, "1", "0")
        Catch ex As Exception
        End Try
        Return Results
    End Function
End Class
Public Class FromByte
    Public Shared Function ToBoolean(ByVal value As Byte) As Boolean
        Dim Results As Boolean = False
        Try
            Results = (value = 1)
        Catch ex As Exception
        End Try
        Return Results
    End Function
    Public Shared Function ToString(ByVal value As Integer) As String
        Dim Results As String = ""
        Try
            Results = value.ToString("0")
        Catch ex As Exception
        End Try
        Return Results
    End Function
End Class
''' <summary>
''' Each FromString method returns the fallback value it declares first whenever parsing throws,
''' including for Nothing, so callers never see an exception from these conversions.
''' </summary>
Public Class FromString
    ''' <summary>
    ''' Numeric text is judged by its value and other text by a word list, so "255" and " Yes " both
    ''' give True while "2" or "maybe" give False.
    ''' </summary>
    Public Shared Function ToBoolean(ByVal value As String) As Boolean
        Dim Results As Boolean = False
        Try
            If IsNumeric(value) Then
                ' Only the values 1 and 255 count as true; CInt rounds first, so "1.2" also gives
                ' True.
                Results = (CInt(value) = 1 Or CInt(value) = 255)
            Else
                ' Entries are compared after trimming and lower-casing the input, so " ON "
                ' matches "on".
                Dim values As String() = {"true", "y", "yes", "on", "s", "si", "sì", "1", "25"}
                For i As Integer = 0 To values.Length - 1
                    ' Results is overwritten on every pass, so the Exit For is what keeps a match
                    ' from being reset by the next entry.
                    Results = (value.Trim.ToLower = values(i))
                    If Results Then Exit For
                Next
            End If
        Catch ex As Exception

        End Try
        Return Results
    End Function
    Public Shared Function ToIPAddress(ByVal value As String) As String
        Dim Results As String = ""
        Try
            ' Segments past the fourth are ignored.
            Dim segments As String() = value.Split(".")
            For i As Integer = 0 To 3
                ' A missing segment is read as "0", and text that ToInteger cannot parse also
                ' becomes 0.
                Dim c As Integer = ToInteger(If(segments.Length > i, segments(i), "0"))
                ' Results is only empty before the first group, so each later group gets a leading
                ' dot.
                If Results.Trim.Length > 0 Then Results &= "."
                ' Out-of-range groups such as 300 or -4 become 000 instead of failing the whole
                ' conversion.
                If c < 0 Or c > 255 Then c = 0
                Results &= c.ToString("000")
            Next
        Catch ex As Exception
        End Try
        Return Results
    End Function
    ''' <summary>
    ''' Reads fixed character positions: year at 0, month at 5, day at 8, hours at 11, minutes at 14
    ''' and seconds at 17, which is the layout written by FromDateTime.ToString; the separator
    ''' characters are not checked.
    ''' </summary>
    Public Shared Function ToDateTime(ByVal value As String) As DateTime
        ' This fallback is returned when the text is too short or any part fails CInt or the
        ' DateTime constructor, such as a month of 13.
        Dim Results As New DateTime(1900, 1, 1, 0, 0, 0)
        Try
            ' Each time part is read only when the trimmed text is long enough to hold it; a
            ' date-only string gives midnight.
            Results = New DateTime(CInt(value.Substring(0, 4)), CInt(value.Substring(5, 2)), CInt(value.Substring(8, 2)), If(value.Trim.Length >= 13, CInt(value.Substring(11, 2)), 0), If(value.Trim.Length >= 16, CInt(value.Substring(14, 2)), 0), If(value.Trim.Length >= 19, CInt(value.Substring(17, 2)), 0))
        Catch ex As Exception
        End Try
        Return Results
    End Function
    ''' <summary>
    ''' CByte rounds fractional text and throws for values outside 0 to 255; any failure leaves 0.
    ''' </summary>
    Public Shared Function ToByte(ByVal value As String) As Byte
        Dim Results As Byte = 0
        Try
            Results = CByte(value)
        Catch ex As Exception
        End Try
        Return Results
    End Function
    ''' <summary>
    ''' CInt rounds halves to even, so "2.5" gives 2; text that is not numeric or overflows Integer
    ''' gives 0.
    ''' </summary>
    Public Shared Function ToInteger(ByVal value As String) As Integer
        Dim Results As Integer = 0
        Try
            Results = CInt(value)
        Catch ex As Exception
        End Try
        Return Results
    End Function
    ''' <summary>
    ''' Same rules as ToInteger, but over the Long range.
    ''' </summary>
    Public Shared Function ToLong(ByVal value As String) As Long
        Dim Results As Long = 0
        Try
            Results = CLng(value)
        Catch ex As Exception
        End Try
        Return Results
    End Function
    ''' <summary>
    ''' Clamps the number into the range from EmployeeLevel.User to EmployeeLevel.SuperUser, so a
    ''' value above SuperUser becomes SuperUser and one below User becomes User.
    ''' </summary>
    Public Shared Function ToEmployeeLevel(ByVal value As String) As Employees.EmployeeLevel
        Dim Results As Employees.EmployeeLevel = Employees.EmployeeLevel.User
        Try
            ' Non-numeric text becomes 0 here and then passes through the same clamping as any
            ' other number.
            Dim val As Integer = If(IsNumeric(value), CInt(value), 0)
            If val < Employees.EmployeeLevel.User Then
                val = Employees.EmployeeLevel.User
            Else
                If val > Employees.EmployeeLevel.SuperUser Then val = Employees.EmployeeLevel.SuperUser
            End If
            Results = val
        Catch ex As Exception

        End Try
        Return Results
    End Function
    ''' <summary>
    ''' Reads only the year, month and day positions, so a full date-time string also works and its
    ''' time is dropped.
    ''' </summary>
    Public Shared Function ToDate(ByVal value As String) As DateTime
        Dim Results As New DateTime(1900, 1, 1)
        Try
            Results = New DateTime(CInt(value.Substring(0, 4)), CInt(value.Substring(5, 2)), CInt(value.Substring(8, 2)))
        Catch ex As Exception
        End Try

        Return Results
    End Function
End Class
''' <summary>
''' Dates are written with a fixed year-month-day pattern and a 24-hour clock, the layout that
''' FromString.ToDateTime reads back.
''' </summary>
Public Class FromDateTime
    Public Shared Function ToString(ByVal value As DateTime) As String
        Dim Results As String = ""
        Try
            Results = value.ToString("yyyy-MM-dd HH:mm:ss")
        Catch ex As Exception
        End Try
        Return Results
    End Function
    ''' <summary>
    ''' Returns a SQL Server CONVERT expression with style 102 around the quoted text, not a
    ''' parameter value.
    ''' </summary>
    Public Shared Function ToStringSQL(ByVal value As DateTime) As String
        Dim Results As String = ""
        Try
            ' ToString here resolves to FromDateTime.ToString(DateTime) through the overload on
            ' the value's type.
            Results = [String].Format("CONVERT(DATETIME, '{0}', 102)", ToString(value))
        Catch ex As Exception
        End Try
        Return Results
    End Function
End Class
''' <summary>
''' Like FromDateTime but writes only the date part; any time of day is dropped.
''' </summary>
Public Class FromDate
    Public Shared Function ToString(ByVal value As DateTime) As String
        Dim Results As String = ""
        Try
            Results = value.ToString("yyyy-MM-dd")
        Catch ex As Exception
        End Try
        Return Results
    End Function
    Public Shared Function ToStringSQL(ByVal value As DateTime) As String
        Dim Results As String = ""
        Try
            Results = [String].Format("CONVERT(DATE, '{0}', 102)", ToString(value))
        Catch ex As Exception
        End Try
        Return Results
    End Function
End Class
''' <summary>
''' Writes only the time of day with a 24-hour clock; the date part is dropped.
''' </summary>
Public Class FromTime
    Public Shared Function ToString(ByVal value As DateTime) As String
        Dim Results As String = ""
        Try
            Results = value.ToString("HH:mm:ss")
        Catch ex As Exception
        End Try
        Return Results
    End Function
End Class
Public Class FromInteger
    Public Shared Function ToString(ByVal value As Integer) As String
        Dim Results As String = ""
        Try
            ' The "0" format gives plain digits with no group separators, for example 12345 gives
            ' "12345".
            Results = value.ToString("0")
        Catch ex As Exception
        End Try
        Return Results
    End Function
End Class
End Namespace
''' <summary>
''' The shared logger that every cytaVanClass and cytaVanList method writes to; it must be assigned
''' before those methods run, because their Catch blocks call it too.
''' </summary>
Public Module BaseKit
    Public WithEvents Logger As EventLogger.EventLoggerEngine
End Module
Namespace BaseClasses
''' <summary>
''' Base type that offers change detection between an old and a new property value.
''' </summary>
Public Class cytaVanClass
    ''' <summary>
    ''' checkChanged only reports a difference; callers decide whether to set this flag.
    ''' </summary>
    Public Changed As Boolean = False
    ''' <summary>
    ''' Category attached to every log entry this class writes.
    ''' </summary>
    Protected Friend ListLogType As EventLogger.EventLogType = EventLogger.EventLogType.BaseClass
    ''' <summary>
    ''' CallerMemberName fills propertyName with the calling property's name, which only feeds the
    ''' error log message.
    ''' </summary>
    Public Function checkChanged(ByVal oldValue As Object, ByVal newValue As Object, <Runtime.CompilerServices.CallerMemberName> Optional ByVal propertyName As String = "") As Boolean
        ' Event IDs are built as text, so this gives "201" and the log entry "201-01".
        Dim EventID As String = 2 & "01"
        Dim Results As Boolean = False
        Try
            ' Both Nothing gives False; exactly one Nothing gives True.
            Results = If(IsNothing(oldValue), Not IsNothing(newValue), IsNothing(newValue))
            If Not Results AndAlso Not IsNothing(oldValue) Then
                ' Values of different runtime types count as changed, so Integer 1 against Long 1
                ' gives True.
                Results = (oldValue.GetType <> newValue.GetType)
                If Not Results Then
                    ' Same-type values go through a late-bound equality test; a type with no
                    ' usable = operator throws and ends in the Catch.
                    Results = Not oldValue = newValue
                End If
            End If
        Catch ex As Exception
            ' A comparison that cannot be made is treated as a change.
            Results = True
            BaseKit.Logger.Add(String.Format("Errore controllo valore cambiato - propietà {0} ~ vecchio: {1} ~ nuovo: {2} ({3})", propertyName, oldValue.ToString, newValue.ToString, ex.Message), ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
        Return Results
    End Function
End Class
''' <summary>
''' Wraps a List(Of T) as an IList(Of T) that logs each operation, raises events after changes and
''' catches errors instead of throwing them to the caller.
''' </summary>
Public Class cytaVanList(Of T)
    Implements System.Collections.Generic.IList(Of T)

    Private ListLogType As EventLogger.EventLogType = EventLogger.EventLogType.BaseClass
    ''' <summary>
    ''' Code that changes Items directly skips the logging and the events.
    ''' </summary>
    Public Items As List(Of T)
    ''' <summary>
    ''' Raised after Insert, RemoveAt, Add, Clear and CopyTo succeed; Remove and the Item setter do
    ''' not raise it.
    ''' </summary>
    Public Event ListChanged()
    Public Event ItemAdded()
    ''' <summary>
    ''' An invalid index is logged and the getter returns the default value of T instead of
    ''' throwing.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As T Implements IList(Of T).Item
        Get
            Dim EventID As String = 3 & "01"
            Dim Results As T
            Try
                Results = Items(index)
            Catch ex As Exception
                BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
                Results = Nothing
            End Try
            Return Results
        End Get
        Set(ByVal value As T)
            Dim EventID As String = 4 & "01"
            Try
                ' Nothing is ignored, so an element cannot be set to Nothing through this setter.
                If Not IsNothing(value) Then
                    Items(index) = value
                End If
            Catch ex As Exception
                BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Goes through Item, so a SelectedIndex past the end is logged there and gives Nothing.
    ''' </summary>
    Public ReadOnly Property SelectedItem As T
        Get
            Dim Results As T = Nothing
            Try
                If Items.Count > 0 AndAlso SelectedIndex >= 0 Then
                    Results = Item(SelectedIndex)
                End If
            Catch ex As Exception

            End Try
            Return Results
        End Get
    End Property
    ''' <summary>
    ''' -1 means no selection; nothing in this class adjusts it when items are added or removed.
    ''' </summary>
    Public SelectedIndex As Integer = -1
    Public Sub New()
        Try
            Items = New List(Of T)
        Catch ex As Exception

        End Try
    End Sub
    Public ReadOnly Property Count As Integer Implements ICollection(Of T).Count
        Get
            Dim EventID As String = 3 & "03"
            ' Count only gives -1 when reading Items fails, such as after Items has been set to
            ' Nothing.
            Dim Results As Integer = -1
            Try
                Results = Items.Count
            Catch ex As Exception
                BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
                Results = -1
            End Try
            Return Results
        End Get
    End Property
    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of T).IsReadOnly
        Get
            ' Always False, so callers may change the list through every member.
            Dim Results As Boolean = False
            Return Results
        End Get
    End Property
    ''' <summary>
    ''' The order is debug log, insert, event, info log; if Items.Insert throws, no event is raised
    ''' and only the error is logged.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal item As T) Implements IList(Of T).Insert
        Dim EventID As String = 1 & "01"
        Try
            BaseKit.Logger.Add("Tentativo inserimento elemento all'indice " & index, ListLogType, EventLogger.EventLogLevel.Debug, EventID & "-01")
            Items.Insert(index, item)
            RaiseEvent ListChanged()
            BaseKit.Logger.Add("Aggiunto elemento all'indice " & index, ListLogType, EventLogger.EventLogLevel.Info, EventID & "-02")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
    End Sub
    Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of T).RemoveAt
        Dim EventID As String = 1 & "02"
        Try
            BaseKit.Logger.Add("Tentativo rimozione elemento (#" & index & ")", ListLogType, EventLogger.EventLogLevel.Debug, EventID & "-01")
            Items.RemoveAt(index)
            RaiseEvent ListChanged()
            BaseKit.Logger.Add("Rimosso elemento (#" & index & ")", ListLogType, EventLogger.EventLogLevel.Info, EventID & "-02")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
    End Sub
    ''' <summary>
    ''' ListChanged is raised before ItemAdded, so a ListChanged handler already sees the new item.
    ''' </summary>
    Public Sub Add(ByVal item As T) Implements ICollection(Of T).Add
        Dim EventID As String = 1 & "03"
        Try
            BaseKit.Logger.Add("Tentativo aggiunta elemento", ListLogType, EventLogger.EventLogLevel.Debug, EventID & "-01")
            Items.Add(item)
            RaiseEvent ListChanged()
            RaiseEvent ItemAdded()
            BaseKit.Logger.Add("Aggiunto elemento", ListLogType, EventLogger.EventLogLevel.Info, EventID & "-02")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
    End Sub
    Public Sub Clear() Implements ICollection(Of T).Clear
        Dim EventID As String = 1 & "04"
        Try
            BaseKit.Logger.Add("Tentativo pulizia lista utenti", ListLogType, EventLogger.EventLogLevel.Debug, EventID & "-01")
            Items.Clear()
            RaiseEvent ListChanged()
            BaseKit.Logger.Add("Pulizia utenti completata", ListLogType, EventLogger.EventLogLevel.Info, EventID & "-02")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
    End Sub
    ''' <summary>
    ''' Items is only read here, yet ListChanged is still raised after the copy.
    ''' </summary>
    Public Sub CopyTo(ByVal array() As T, ByVal arrayIndex As Integer) Implements ICollection(Of T).CopyTo
        Dim EventID As String = 1 & "05"
        Try
            BaseKit.Logger.Add("Tentativo copia (" & arrayIndex & ")", ListLogType, EventLogger.EventLogLevel.Debug, EventID & "-01")
            Items.CopyTo(array, arrayIndex)
            RaiseEvent ListChanged()
            BaseKit.Logger.Add("Copia elemento (" & arrayIndex & ")", ListLogType, EventLogger.EventLogLevel.Info, EventID & "-01")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
    End Sub
    ''' <summary>
    ''' Returns -1 both when the item is absent and when the lookup fails.
    ''' </summary>
    Public Overridable Function IndexOf(ByVal item As T) As Integer Implements IList(Of T).IndexOf
        Dim EventID As String = 2 & "01"
        Dim Results As Integer = -1
        Try
            BaseKit.Logger.Add("Tentativo lettura elemento (" & Convert.ToString(item) & ")", ListLogType, EventLogger.EventLogLevel.Debug, EventID & "-01")
            Results = Items.IndexOf(item)
            BaseKit.Logger.Add("Lettura elemento completata", ListLogType, EventLogger.EventLogLevel.Info, EventID & "-02")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
        Return Results
    End Function
    Public Function Contains(ByVal item As T) As Boolean Implements ICollection(Of T).Contains
        Dim EventID As String = 2 & "02"
        Dim Results As Boolean = False
        Try
            BaseKit.Logger.Add("Tentativo aggiunta elemento (" & Convert.ToString(item) & ")", ListLogType, EventLogger.EventLogLevel.Debug, EventID & "-01")
            Results = Items.Contains(item)
            BaseKit.Logger.Add("Aggiunto nuovo elemento (" & Convert.ToString(item) & ")", ListLogType, EventLogger.EventLogLevel.Info, EventID & "-02")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
        Return Results
    End Function
    ''' <summary>
    ''' Returns False when the item is not present; no event is raised either way.
    ''' </summary>
    Public Function Remove(ByVal item As T) As Boolean Implements ICollection(Of T).Remove
        Dim EventID As String = 2 & "03"
        Dim Results As Boolean = False
        Try
            BaseKit.Logger.Add("Tentativo rimozione elemento (" & Convert.ToString(item) & ")", ListLogType, EventLogger.EventLogLevel.Debug, EventID & "-01")
            Results = Items.Remove(item)
            BaseKit.Logger.Add("Rimozione elemento (" & Convert.ToString(item) & ")", ListLogType, EventLogger.EventLogLevel.Info, EventID & "-02")
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
        Return Results
    End Function
    ''' <summary>
    ''' Hands out the enumerator of Items, so changing the list while it is being enumerated makes
    ''' the enumerator throw.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Dim EventID As String = 2 & "04"
        Dim Results As System.Collections.Generic.IEnumerator(Of T)
        Try
            Results = Items.GetEnumerator
        Catch ex As Exception
            BaseKit.Logger.Add(ex.Message, ListLogType, EventLogger.EventLogLevel.ERROR, EventID & "-01")
        End Try
        Return Results
    End Function

    ''' <summary>
    ''' The non-generic enumerator simply forwards to the generic one.
    ''' </summary>
    Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
        Dim Results As System.Collections.IEnumerator
        Results = GetEnumerator()
        Return Results
    End Function
End Class
End Namespace
''' <summary>
''' Encrypts and decrypts text with TripleDES, with the key and IV both derived from SHA-1 hashes in
''' TruncateHash.
''' </summary>
Public NotInheritable Class clsCryptoService
    ''' <summary>
    ''' Each instance keeps one provider whose key and IV are fixed when it is constructed.
    ''' </summary>
    Private TripleDes As New Security.Cryptography.TripleDESCryptoServiceProvider
    Public Sub New(ByVal key As String)
        ' Initialize the crypto service provider.
        TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        ' The IV comes from the same derivation with a fixed input, so separate instances built
        ' with the same key can decrypt each other's output.
        TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)
    End Sub
    ''' <summary>
    ''' SHA-1 gives 20 bytes; the default 192-bit TripleDES key needs 24, so the hash is padded with
    ''' zero bytes, while the 64-bit block needs only 8, so the hash is cut.
    ''' </summary>
    Private Function TruncateHash(
    ByVal key As String,
    ByVal length As Integer) As Byte()

        Dim sha1 As New Security.Cryptography.SHA1CryptoServiceProvider

        ' Hash the key.
        Dim KeyBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(key)
        ' The key text is hashed as UTF-16, two bytes per character, so the same text always gives
        ' the same key.
        Dim hash() As Byte = sha1.ComputeHash(KeyBytes)

        ' Truncate or pad the hash.
        ReDim Preserve hash(length - 1)
        ' After the ReDim the array holds exactly length bytes.
        Return hash
    End Function

    ' The function EncryptData accepts the plaintext and returns it encrypted as a Base64-encoded string.
    Public Function EncryptData(
    ByVal plaintext As String) As String

        ' Convert the plaintext string to a byte array. 
        Dim Plaintext_bytes() As Byte = System.Text.Encoding.Unicode.GetBytes(plaintext)

        ' Create the stream.
        Dim Mem_Stream As New System.IO.MemoryStream

        ' Create the encoder to write to the stream.
        Dim Crypt_Stream As New Security.Cryptography.CryptoStream(Mem_Stream, TripleDes.CreateEncryptor, Security.Cryptography.CryptoStreamMode.Write)

        ' Use the crypto stream to write the byte array to the stream.
        Crypt_Stream.Write(Plaintext_bytes, 0, Plaintext_bytes.Length)
        ' FlushFinalBlock writes the last padded block; without it the final bytes would be
        ' missing from the output.
        Crypt_Stream.FlushFinalBlock()

        ' Return the encrypted bytes as a Base64 string.
        Return Convert.ToBase64String(Mem_Stream.ToArray)
    End Function

    ' The function DecryptData accepts in encrypted text as a Base64-encoded string, decrypts it, and returns in decrypted text as plaintext.
    Public Function DecryptData(
    ByVal encryptedtext As String) As String

        ' Create the stream.
        Dim Mem_Stream As New System.IO.MemoryStream

        ' Create the decoder to write to the stream.
        Try
            ' Convert the encrypted text string to a byte array.
            Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)
            ' The decryptor writes its plaintext into Mem_Stream, mirroring how EncryptData writes
            ' ciphertext.
            Dim Crypt_Stream As New Security.Cryptography.CryptoStream(Mem_Stream, TripleDes.CreateDecryptor, Security.Cryptography.CryptoStreamMode.Write)
            ' Use the crypto stream to write the byte array to the stream.
            Crypt_Stream.Write(encryptedBytes, 0, encryptedBytes.Length)
            ' Padding is checked and removed here, so a wrong key usually fails at this call.
            Crypt_Stream.FlushFinalBlock()
        Catch ex As Exception
            ' A wrong key or text that is not Base64 gives the caller the error, not an empty text.
            Throw
        End Try


        ' Return the decrypted bytes as a string.
        Return System.Text.Encoding.Unicode.GetString(Mem_Stream.ToArray)
    End Function
End Class
