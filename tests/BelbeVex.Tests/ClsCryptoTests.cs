/*
 * Checks that clsCrypto's EncryptStr and UnEncryptStr round-trip a string under one key, that
 * another key does not recover it, and that the one-argument UnEncryptStr decrypts text encrypted
 * under Key and turns an empty string into an empty string.
 */
using System;
using BelbeVex;
using Xunit;

namespace BelbeVex.Tests
{
    public class ClsCryptoTests
    {
        private const string Key = "00112233445566778899AABBCCDDEEFF";
        private const string OtherKey = "FFEEDDCCBBAA99887766554433221100";

        [Fact]
        public void EncryptStr_ThenUnEncryptStr_WithSameKey_GivesTheText()
        {
            clsCrypto crypto = new clsCrypto();
            string encrypted = crypto.EncryptStr("usuario;pw=1", Key);

            Assert.NotEqual("usuario;pw=1", encrypted);
            Assert.Equal("usuario;pw=1", crypto.UnEncryptStr(encrypted, Key));
        }

        [Fact]
        public void UnEncryptStr_WithAnotherKey_DoesNotGiveTheText()
        {
            clsCrypto crypto = new clsCrypto();
            string encrypted = crypto.EncryptStr("secreto", Key);

            string result;
            // A wrong key may either throw or give other text; both count as not recovering it, so
            // the throw becomes null.
            try { result = crypto.UnEncryptStr(encrypted, OtherKey); }
            catch (System.Security.Cryptography.CryptographicException) { result = null; }
            Assert.NotEqual("secreto", result);
        }
    
        [Fact]
        public void UnEncryptStr_WithOneArgument_TakesTheKeyFromConfiguration_AndKeepsEmptyEmpty()
        {
            clsCrypto crypto = new clsCrypto();

            Assert.Equal("sa", crypto.UnEncryptStr(crypto.EncryptStr("sa", Key)));
            Assert.Equal("", crypto.UnEncryptStr(""));
        }
    }
}
