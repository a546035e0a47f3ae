''' <summary>
''' Contains general functions for services.
''' </summary>
Namespace WebServiceTools.Utility

Partial Public Class Functions

    ''' <summary>
    ''' Validates first and encodes only what survives. Text that stringCheckValidity blanks stays
    ''' empty. Any exception, such as a Nothing argument failing inside the Replace calls, also
    ''' gives an empty string.
    ''' </summary>
    Public Shared Function stringCheckClear(ByVal Text As String) As String
        Dim result As String = Text
        Try
            result = stringCheckValidity(result)
            If result.Trim.Length > 0 Then result = stringClear(result)
        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Neutralizes, then rejects. Single quotes, parentheses, double quotes and the lowercase words
    ''' "true" and "false" become "x"; Replace is case-sensitive, so "True" passes. If the result
    ''' still holds any listed keyword phrase, compared in lower case, the whole string comes back
    ''' empty. For example "f(a)" becomes "fxax", while "a or b" becomes "" because it contains " or
    ''' ".
    ''' </summary>
    Public Shared Function stringCheckValidity(ByVal Text As String) As String
        Dim result As String = Text
        Try
            result = result.Replace("'", "x").Replace("(", "x").Replace(")", "x")
            result = result.Replace("true", "x").Replace("false", "x").Replace("""", "x")

            ' The spaces are part of each pattern, so "selection" or "order" pass while "select x"
            ' or "x and y" do not. A keyword at the very start or end of the text escapes any
            ' pattern that needs a space on that side.
            If result.ToLower.Contains("SELECT ".ToLower) Then result = ""
            If result.ToLower.Contains("INSERT ".ToLower) Then result = ""
            If result.ToLower.Contains("DELETE ".ToLower) Then result = ""
            If result.ToLower.Contains(" AND ".ToLower) Then result = ""
            If result.ToLower.Contains(" OR ".ToLower) Then result = ""
            If result.ToLower.Contains(" XOR ".ToLower) Then result = ""
            If result.ToLower.Contains(" XAND ".ToLower) Then result = ""
            If result.ToLower.Contains(" FROM ".ToLower) Then result = ""
            If result.ToLower.Contains(" WHERE ".ToLower) Then result = ""

        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Runs the same keyword checks as stringCheckValidity but replaces no characters, so quotes,
    ''' parentheses and "true"/"false" inside a password are kept unchanged.
    ''' </summary>
    Public Shared Function passwordCheckValidity(ByVal Text As String) As String
        Dim result As String = Text
        Try
            If result.ToLower.Contains("SELECT ".ToLower) Then result = ""
            If result.ToLower.Contains("INSERT ".ToLower) Then result = ""
            If result.ToLower.Contains("DELETE ".ToLower) Then result = ""
            If result.ToLower.Contains(" AND ".ToLower) Then result = ""
            If result.ToLower.Contains(" OR ".ToLower) Then result = ""
            If result.ToLower.Contains(" XOR ".ToLower) Then result = ""
            If result.ToLower.Contains(" XAND ".ToLower) Then result = ""
            If result.ToLower.Contains(" FROM ".ToLower) Then result = ""
            If result.ToLower.Contains(" WHERE ".ToLower) Then result = ""

        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Trims, then swaps a fixed set of characters for substitutes that stringRebuild turns back. A
    ''' Nothing argument becomes "". Example: "a/b:c &amp; d" becomes "aÇb}c +ECOMM+ d".
    ''' </summary>
    Public Shared Function stringClear(ByVal Text As String) As String
        Dim result As String = If(Not IsNothing(Text), Text.Trim, "")
        Try
            result = result.Replace(".", ",")
            result = result.Replace("/", "Ç")		'W Slash
            result = result.Replace("#", "ü")
            result = result.Replace("\", "{")

            result = result.Replace(":", "}")
            result = result.Replace("&", "+ECOMM+")

        Catch ex As Exception

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Applies the inverse of stringClear's substitutions after trimming, so "aÇb}c +ECOMM+ d"
    ''' comes back as "a/b:c &amp; d". Every comma becomes a period, so a comma is never returned as
    ''' a comma.
    ''' </summary>
    Public Shared Function stringRebuild(ByVal Text As String) As String
        Dim result As String = If(Not IsNothing(Text), Text.Trim, "")
        Try
            result = result.Replace(",", ".")
            result = result.Replace("Ç", "/")		'W Slash
            result = result.Replace("ü", "#")

            result = result.Replace("{", "\")
            result = result.Replace("}", ":")
            result = result.Replace("+ECOMM+", "&")

        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Trims, runs stringCheckValidity on the still-encoded text and decodes only a non-empty
    ''' result, so a rejected value comes back as "".
    ''' </summary>
    Public Shared Function stringCheckRebuild(ByVal Text As String) As String
        Dim result As String = If(Not IsNothing(Text), Text.Trim, "")

        Try
            result = stringCheckValidity(result)
            If result.Trim.Length > 0 Then result = stringRebuild(result)
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Builds an uppercase hexadecimal MD5 digest from the Asc code of each character of value.
    ''' </summary>
    Public Shared Function hashcodeCreate(ByVal value As String) As String
        Dim result As String = ""
        Dim passwordHash As String = ""
        Dim counter As Integer, counterL2 As Integer
        Dim bytes(Len(value)) As Byte

        Try
            ' Fills one byte per character from its Asc code. If a conversion throws, the loop
            ' stops there, and the digest is still computed over the bytes filled so far, with the
            ' rest left at zero.
            For counter = 0 To UBound(bytes) - 1
                bytes(counter) = Asc(Mid(value, counter + 1, 1))
            Next
        Catch ex As Exception

        End Try

        Try
            Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim MD5Byte() As Byte = md5.ComputeHash(bytes)

            result = ""
            ' Hex writes no leading zero, so a byte of 0x0A adds "A" while 0xFF adds "FF". The
            ' digest string therefore varies in length, up to 30 characters from the bytes this
            ' loop visits; createLicenseKey relies on this length.
            For counter = 0 To UBound(MD5Byte) - 1
                result &= Hex(MD5Byte(counter))
            Next

            passwordHash = ""
            ' Copies the hex string into passwordHash character by character, so the returned
            ' value equals result. After an exception the empty passwordHash is returned.
            For counter = 1 To Len(result)
                passwordHash &= Mid(result, counter, 1)
                counterL2 += 1
            Next
        Catch ex As Exception

        End Try

        Return passwordHash
    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes of value with MD5 and writes each byte as two uppercase hex digits,
    ''' always giving 32 characters. There is no Catch, so a Nothing value throws out of this
    ''' method.
    ''' </summary>
    Public Shared Function hashcodeCreateStandard(ByVal value As String) As String
        Using md5 = Security.Cryptography.MD5.Create()
            Dim hash = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(value))
            Dim sb As New Text.StringBuilder

            For counter = 0 To hash.Length - 1
                sb.Append(hash(counter).ToString("X2"))
            Next

            Return sb.ToString
        End Using
    End Function

    ''' <summary>
    ''' Hashes the UTF-16 little-endian bytes of password with MD5 and returns the 16-byte digest as
    ''' 24 Base64 characters. An empty password returns "". Password must not be Nothing, because
    ''' Length is read before anything else.
    ''' </summary>
    Public Shared Function hashcodePassword(ByVal password As String) As String
        Dim result As String = ""

        If password.Length > 0 Then
            Dim Unicode As New System.Text.UnicodeEncoding
            ' Convertion du texte en tableau d'octets.
            Dim Bytes As Byte() = Unicode.GetBytes(password)
            ' Initialisation d'une variable md5, permettant la génération d'une empreinte MD5.
            Dim Md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            ' Transformation du résultat en une chaîne textuelle avec conversion en Base64.
            result = Convert.ToBase64String(Md5.ComputeHash(Bytes))
        Else
            result = ""
        End If

        Return result
    End Function

    ''' <summary>
    ''' Builds the key from the subscription's company, serial number, product, user limit, expiry
    ''' and NFR flag. Only when updateValues is True and a key was produced does it write LicenseKey
    ''' back into the ByRef subscription, along with LicenseHash computed by hashcodeCreate over
    ''' that key. An exception returns whatever key was built, or "".
    ''' </summary>
    Public Shared Function createLicenseKey(ByRef subscription As cytaVan.Account.Structures.Subscription, Optional ByVal updateValues As Boolean = False) As String
        Dim result As String = ""
        Dim validity As Boolean = False
        Try
            result = createLicenseKey(subscription.Company, subscription.SerialNumber, subscription.Product, subscription.MaxUser, subscription.ExpireDate, subscription.NFR)
            validity = result.Length > 0
            If validity And updateValues Then
                subscription.LicenseKey = result
                If subscription.LicenseKey.Length > 0 Then subscription.LicenseHash = hashcodeCreate(subscription.LicenseKey)
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns "" for a blank serial number. Otherwise it hashes a pipe-joined description of the
    ''' license, with the user limit padded to four digits and the date as yyyy-MM-dd. The hash is
    ''' cut into five groups of five characters joined by dashes, 29 characters in all.
    ''' </summary>
    Public Shared Function createLicenseKey(ByVal companyCode As String, serialNumber As String, product As Integer, maxUser As Integer, expireDate As Date, NFR As Boolean) As String
        Dim result As String = ""
        Dim validity As Boolean = False
        Dim key As String, calculated As Integer
        Try
            validity = serialNumber.Trim.Length > 0
            If validity Then
                If validity Then
                    result = ""
                    key = hashcodeCreate(String.Format("{0}|{1}|{2}|{3}|{4}|{5}", companyCode, serialNumber, product.ToString, maxUser.ToString("0000"), expireDate.ToString("yyyy-MM-dd"), Converters.FromBoolean.ToString(NFR)))

                    ' Doubles a short key until it has at least 25 characters, so every group has
                    ' text: a 12-character key becomes 24, then 48.
                    Do While key.Length < 25
                        key &= key
                    Loop

                    ' calculated is the spacing between group starts. For a 30-character key it is
                    ' 6, so groups start at 0, 6, 12, 18 and 24, take 5 characters each, and leave
                    ' one character unused after every group. For a key of 25 to 29 characters it
                    ' is 5 and the groups sit side by side.
                    calculated = Math.Floor(key.Length / 5)

                    For counter As Integer = 0 To 4
                        ' Because calculated is the floor of length/5, five times calculated never
                        ' exceeds the key length. This test therefore holds for all five groups,
                        ' and Substring never runs past the end.
                        If key.Length >= ((counter + 1) * calculated) Then
                            If result.Length > 0 Then result &= "-"
                            result &= key.Substring(counter * calculated, 5)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception

        End Try
        Return result
    End Function
End Class

End Namespace
