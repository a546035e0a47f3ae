/*
 * Round-trips a JSON-like text with accented letters through clsCryptoService, then checks that
 * DecryptData throws for another key and for input that is not Base64.
 */
using System;
using System.Security.Cryptography;
using altaRio;
using Xunit;

public class CryptoServiceTests
{
    [Fact]
    public void EncryptThenDecryptGivesTheTextBackOnlyWithTheSameKey()
    {
        const string text = "{\"Azienda\":\"C001\",\"Righe\":[1,2,3]} àèì";
        string encrypted = new clsCryptoService("YOUR_SHARED_KEY").EncryptData(text);

        Assert.NotEqual(text, encrypted);
        Assert.Equal(text, new clsCryptoService("YOUR_SHARED_KEY").DecryptData(encrypted));
        // ThrowsAny also accepts any exception derived from CryptographicException, whichever one
        // the wrong key raises.
        Assert.ThrowsAny<CryptographicException>(() => new clsCryptoService("ANOTHER_KEY").DecryptData(encrypted));
        Assert.Throws<FormatException>(() => new clsCryptoService("YOUR_SHARED_KEY").DecryptData("non è Base64"));
    }
}
