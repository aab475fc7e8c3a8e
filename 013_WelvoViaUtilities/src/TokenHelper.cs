/*
 * Decrypts a token held as an embedded string resource, using the first eight characters of the
 * key passed to the constructor.
 */
using System.Text;

namespace WelvoVia.Utilities {
    public class TokenHelper {
        #region Private Members

        private const string TokenEncryptedName = "TokenEncrypted";
        private const int TokenLength = 8;
        private string _tokenHelperKey = string.Empty;

        #endregion
        #region Constructor(s)

        public TokenHelper(string tokenHelperKey) {
            _tokenHelperKey = tokenHelperKey;
        }

        #endregion
        public string GetToken() {
            // A key shorter than TokenLength makes Substring throw ArgumentOutOfRangeException,
            // and a null key throws NullReferenceException.
            string decryptToken = Cryptography.Encryption.Decrypt(WelvoVia.Utilities.Properties.Resources.ResourceManager.GetString(TokenEncryptedName), _tokenHelperKey.Substring(0, TokenLength));
            return decryptToken;
        }
    }
}
