namespace WelvoVia.Cryptography
{
    /// <summary>
    /// The company's text cipher (Rijndael, key padded with "X" to 32 characters, Base64 text), as the
    /// licence file and the token helper call it. Its C# copy is the installer's (010); both methods
    /// return "" instead of throwing when the text cannot be read.
    /// </summary>
    public static class Encryption
    {
        public static string Encrypt(string text, string key)
        {
            return Installer.InstallClass.Encrypt(text, key);
        }

        public static string Decrypt(string text, string key)
        {
            return Installer.InstallClass.Decrypt(text, key);
        }
    }
}
