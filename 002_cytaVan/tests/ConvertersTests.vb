Imports cytaVan.Converters

Public Class ConvertersTests

    <Fact>
    Public Sub CryptoServiceGivesTheTextBackOnlyWithTheSameKey()
        Const text As String = "0000001001|2026-11-03 08:15:00|Giulia Neri"
        ' One key encrypts. The checks that follow expect the same key to give the text back, a
        ' different key to throw a CryptographicException, and text that is not Base64 to throw a
        ' FormatException.
        Dim encrypted = New cytaVan.clsCryptoService("CHIAVE-PRESENZE").EncryptData(text)

        Assert.NotEqual(text, encrypted)
        Assert.Equal(text, New cytaVan.clsCryptoService("CHIAVE-PRESENZE").DecryptData(encrypted))
        Assert.ThrowsAny(Of Security.Cryptography.CryptographicException)(Function() New cytaVan.clsCryptoService("ALTRA-CHIAVE").DecryptData(encrypted))
        Assert.Throws(Of FormatException)(Function() New cytaVan.clsCryptoService("CHIAVE-PRESENZE").DecryptData("non è Base64"))
    End Sub

    <Fact>
    Public Sub ToIPAddressPadsEachSegment()
        Assert.Equal("192.168.001.005", FromString.ToIPAddress("192.168.1.5"))
        ' "10" becomes "010". The out-of-range "300" is not padded but becomes "000", and the two
        ' segments that are missing are also filled with "000".
        Assert.Equal("010.000.000.000", FromString.ToIPAddress("10.300"))
    End Sub

    <Fact>
    Public Sub ToDateTimeAndToDateGiveFirstJanuary1900ForBadText()
        Assert.Equal(New DateTime(2026, 3, 4, 5, 6, 7), FromString.ToDateTime(FromDateTime.ToString(New DateTime(2026, 3, 4, 5, 6, 7))))
        ' Text without seconds is accepted, and the seconds come back as 0.
        Assert.Equal(New DateTime(2026, 3, 4, 5, 6, 0), FromString.ToDateTime("2026-03-04 05:06"))
        Assert.Equal(New DateTime(2026, 3, 4), FromString.ToDate("2026-03-04"))
        ' Unparseable text, or an impossible month and day as on the next line, gives the 1900
        ' reset date instead of throwing.
        Assert.Equal(New DateTime(1900, 1, 1), FromString.ToDateTime("ieri"))
        Assert.Equal(New DateTime(1900, 1, 1), FromString.ToDate("2026-13-40"))
    End Sub

    <Fact>
    Public Sub ToBooleanAcceptsItalianAndNumericTrue()
        Assert.True(FromString.ToBoolean("sì"))
        Assert.True(FromString.ToBoolean("1"))
        ' "1" and "255" are true, but "2" is false, so a number is not read as nonzero-means-true.
        Assert.True(FromString.ToBoolean("255"))
        Assert.False(FromString.ToBoolean("2"))
        Assert.False(FromString.ToBoolean("no"))
    End Sub

    <Fact>
    Public Sub ToLongKeepsValuesAboveIntegerRange()
        ' 4294967296 is 2^32, beyond the Integer range; text that is not a number gives 0.
        Assert.Equal(4294967296L, FromString.ToLong("4294967296"))
        Assert.Equal(0L, FromString.ToLong("abc"))
    End Sub

    <Fact>
    Public Sub SexagesimalAndDecimalHours()
        ' The fraction is read as minutes: 2.45 means 2 h 45 min, and 2 + 45/60 = 2.75. For 1.75
        ' the test expects 1.98, the value that 1 + 59/60 gives to two places. The reverse
        ' direction gives 2 + 0.75 × 60 / 100 = 2.45.
        Assert.Equal(2.75, FromH60.ToH100(2.45))
        Assert.Equal(1.98, FromH60.ToH100(1.75))
        Assert.Equal(2.45, FromH100.ToH60(2.75))
    End Sub

End Class
