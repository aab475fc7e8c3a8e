/*
 * Runs as a setup-time installer that records where the installed assembly lives and seeds a
 * hidden, encrypted trial timestamp file, both in a dashboard folder under the machine-wide
 * application data folder. Install creates that folder chain, replaces the path file and then
 * calls CreateTrialFile, which writes only when no trial file exists, so a reinstall keeps the
 * first timestamp. Encrypt and Decrypt pad or cut the key to 32 characters in the same way and use
 * the same 16-byte IV, so Base64 text from one can be read back by the other. StripNullCharacters
 * cleans text before encryption and after decryption, and failures in the file writes and crypto
 * steps are recorded and cleared through ProjectData instead of stopping the install.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Configuration.Install;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Installer;

/// <summary>
/// RunInstaller(true) lets installer tooling such as InstallUtil or a setup custom action find this
/// class and call Install and Uninstall.
/// </summary>
[RunInstaller(true)]
public class InstallClass : System.Configuration.Install.Installer
{
    /// <summary>
    /// Each constructed instance adds a weak reference to this shared list, so the list does not
    /// keep instances alive.
    /// </summary>
    private static List<WeakReference> __ENCList = new();

    [DebuggerNonUserCode]
    public InstallClass()
    {
        List<WeakReference> obj = InstallClass.__ENCList;
        // The list is static and List<T> is not thread-safe, so additions from concurrent
        // constructors are serialized on the list itself.
        lock (obj)
        {
            InstallClass.__ENCList.Add(new WeakReference(this));
        }
    }

    public override void Install(IDictionary stateSaver)
    {
        // The base call runs first, so any child installers and the saved-state handling finish
        // before the custom folder and file steps below.
        base.Install(stateSaver);
        // The installer context supplies the full path of the installed assembly under
        // "assemblypath", and only its folder is kept, e.g. "C:\App\Tool.dll" gives "C:\App".
        var fileLocation = Path.GetDirectoryName(base.Context.Parameters["assemblypath"]);
        string dashboardFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvoVia Results\\WelvoVia Dashboard";
        string fileName = dashboardFolder + "\\InstallPath.dat";
        if (!Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvoVia Results"))
        {
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvoVia Results");
        }

        if (!Directory.Exists(dashboardFolder))
        {
            Directory.CreateDirectory(dashboardFolder);
        }

        // A failed delete is swallowed, because the StreamWriter below creates or overwrites the
        // file anyway.
        if (File.Exists(fileName))
        {
            try
            {
                File.Delete(fileName);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        try
        {
            // This path is the same as fileName, and the file holds a single line with the install
            // folder; if the write fails, the trial file is still created.
            StreamWriter sw = new StreamWriter(System.IO.Path.GetDirectoryName(fileName) + "\\InstallPath.dat");
            sw.WriteLine(fileLocation);
            sw.Close();
        }
        catch (Exception ex)
        {
            ProjectData.SetProjectError(ex);
            ProjectData.ClearProjectError();
        }

        // Create the trial file if it doesn't exist
        CreateTrialFile();
    }

    /// <summary>
    /// Lists the .dll entries in the install folder's Plugins subfolder and deletes those whose
    /// full path contains "Act." (case-sensitive). A failure on one file shows a message box and
    /// the loop continues, while a missing Plugins folder makes GetFileSystemEntries throw and the
    /// outer handler reports it.
    /// </summary>
    public void DeleteACTFiles()
    {
        try
        {
            var fileLocation =
                Path.GetDirectoryName(base.Context.Parameters["assemblypath"]);
            string folderName = fileLocation + "\\Plugins";
            String[] fileEntries = Directory.GetFileSystemEntries(folderName, "*.dll");
            foreach (var infile in fileEntries)
            {
                if (infile.Contains("Act."))
                {
                    try
                    {
                        File.Delete(infile);
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        Exception ex2 = ex;
                        Interaction.MsgBox(ex2.ToString());
                        ProjectData.ClearProjectError();
                    }
                }
            }
        }
        catch (Exception ex)
        {
            ProjectData.SetProjectError(ex);
            Exception ex2 = ex;
            Interaction.MsgBox(ex2.ToString());
            ProjectData.ClearProjectError();
        }


    }

    /// <summary>
    /// Builds the same folder chain as Install, so it can also run on its own.
    /// </summary>
    public void CreateTrialFile()
    {
        string appDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvoVia Results\\WelvoVia Dashboard";
        string file = appDataFolder + "\\tldash.dat";
        bool flag = !Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvoVia Results");
        if (flag)
        {
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvoVia Results");
        }

        flag = !Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvoVia Results\\WelvoVia Dashboard");
        if (flag)
        {
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvoVia Results\\WelvoVia Dashboard");
        }

        try
        {
            // The file is written only when it is absent, so the first recorded install time is
            // never replaced by a later call.
            flag = !File.Exists(file);
            if (flag)
            {
                StreamWriter sw = new StreamWriter(file);
                // The "u" format gives "yyyy-MM-dd HH:mm:ssZ", and Encrypt returns Base64, or ""
                // if encryption failed.
                sw.WriteLine(InstallClass.Encrypt(DateAndTime.Now.ToString("u"), "TRIAL_FILE_KEY_PLACEHOLDER"));
                sw.Close();
                // Hidden is set after the writer is closed, and the attribute replaces any other
                // attributes the file had.
                File.SetAttributes(file, FileAttributes.Hidden);
            }
        }
        catch (Exception ex)
        {
            ProjectData.SetProjectError(ex);
            ProjectData.ClearProjectError();
        }
    }

    /// <summary>
    /// Only the base uninstall runs, so nothing that Install or CreateTrialFile wrote is removed
    /// here.
    /// </summary>
    public override void Uninstall(IDictionary savedState)
    {
        base.Uninstall(savedState);
    }

    /// <summary>
    /// Converts the text to ASCII bytes, where non-ASCII characters become '?', and encrypts them
    /// with Rijndael using a 32-byte key and the fixed IV. RijndaelManaged defaults to a 128-bit
    /// block with CBC and PKCS7 padding, and the result is returned as Base64, or "" on any
    /// failure.
    /// </summary>
    public static string Encrypt(string vstrTextToBeEncrypted, string vstrEncryptionKey)
    {
        try
        {
            byte[] encryptedText = null;
            vstrTextToBeEncrypted = StripNullCharacters(vstrTextToBeEncrypted);
            var plainText = Encoding.ASCII.GetBytes(vstrTextToBeEncrypted.ToCharArray());
            var keyText = new char[0];
            var IV = new byte[]
            {
                121,
                241,
                10,
                1,
                132,
                74,
                11,
                39,
                255,
                91,
                45,
                78,
                14,
                211,
                22,
                62
            };
            var MemStream = new MemoryStream();
            int num;
            // The key becomes exactly 32 characters, so 32 ASCII bytes form a 256-bit key: a
            // 40-character key is cut to its first 32, and a 10-character key gets 22 'X'
            // characters appended.
            if (Strings.Len(vstrEncryptionKey) >= 32)
            {
                vstrEncryptionKey = Strings.Left(vstrEncryptionKey, 32);
            }
            else
            {
                num = Strings.Len(vstrEncryptionKey);
                // This branch runs only when the length is below 32, so the subtraction is always
                // positive.
                num = checked(32 - num);
                vstrEncryptionKey += new string('X', num);
            }

            keyText = vstrEncryptionKey.ToCharArray();
            var key = Encoding.ASCII.GetBytes(keyText);

            // The default 128-bit block size matches the 16-byte IV above.
            var RMCrypto = new RijndaelManaged();
            try
            {
                var CSEncrypt = new CryptoStream(MemStream, RMCrypto.CreateEncryptor(key, IV),
                    CryptoStreamMode.Write);
                CSEncrypt.Write(plainText, 0, plainText.Length);

                // FlushFinalBlock writes the padded last block, so it has to come before ToArray
                // or the output would be missing its final 16 bytes.
                CSEncrypt.FlushFinalBlock();
                encryptedText = MemStream.ToArray();
                MemStream.Close();
                CSEncrypt.Close();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            // encryptedText stays null when the inner try failed, and the method then falls
            // through to return "".
            if (encryptedText != null)
            {
                return Convert.ToBase64String(encryptedText);
            }
        }
        catch (Exception ex2)
        {
            ProjectData.SetProjectError(ex2);
            ProjectData.ClearProjectError();
        }

        return "";
    }

    // ----------------------------------------------
    // Function: Decrypt
    // Purpose:  This function decrypts the string passed,
    // using the key specified, with the Rijndael algorithm
    // Parameters: vstrStringToBeDecrypted: String to be Decrypted
    // vstrDecryptionKey: String Key to decrypt
    // ----------------------------------------------
    public static string Decrypt(string vstrStringToBeDecrypted, string vstrDecryptionKey)
    {
        string functionReturnValue = null;
        try
        {
            char[] cryptoKey = null;
            var dataToDecrypt = new byte[1] { 1 };
            var IV = new byte[]
            {
                121,
                241,
                10,
                1,
                132,
                74,
                11,
                39,
                255,
                91,
                45,
                78,
                14,
                211,
                22,
                62
            };
            var SM = new RijndaelManaged();
            var decryptedData = string.Empty;
            var memStream = default(System.IO.MemoryStream);
            var key = new byte[1] { 1 };
            // Input that is not valid Base64 throws here, and the outer handler then returns "".
            dataToDecrypt = System.Convert.FromBase64String(vstrStringToBeDecrypted);
            var tempLength = Strings.Len(vstrDecryptionKey);
            if (tempLength >= 32)
            {
                vstrDecryptionKey = Strings.Left(vstrDecryptionKey, 32);
            }
            else
            {
                tempLength = Strings.Len(vstrDecryptionKey);
                tempLength = 32 - tempLength;
                // This pads or cuts the key exactly like Encrypt, which is required for the
                // derived key bytes to match.
                vstrDecryptionKey = vstrDecryptionKey + Strings.StrDup(tempLength, "X");
            }

            cryptoKey = vstrDecryptionKey.ToCharArray();
            key = Encoding.ASCII.GetBytes(cryptoKey);

            // The buffer is one byte longer than the ciphertext, and PKCS7 plaintext is always
            // shorter, so unfilled bytes stay zero and are removed by StripNullCharacters.
            var tempData = new byte[checked(dataToDecrypt.Length + 1)];
            memStream = new MemoryStream(dataToDecrypt);
            try
            {
                var CSDecrypt = new CryptoStream(memStream, SM.CreateDecryptor(key, IV), CryptoStreamMode.Read);
                CSDecrypt.Read(tempData, 0, tempData.Length);
                CSDecrypt.FlushFinalBlock();
                memStream.Close();
                CSDecrypt.Close();
            }
            catch (Exception ex)
            {
                // An inner failure is swallowed, and whatever reached tempData is still decoded
                // below.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            functionReturnValue = StripNullCharacters(Encoding.ASCII.GetString(tempData));
        }
        catch (Exception ex)
        {
            ProjectData.SetProjectError(ex);
            functionReturnValue = "";
            ProjectData.ClearProjectError();
        }

        return functionReturnValue;
    }


    // ----------------------------------------------
    // Function: StripNullCharacters
    // Purpose: This function strips any Null Characters
    // from the passed string and returns the new string.
    // ----------------------------------------------
    public static string StripNullCharacters(string vstrStringWithNulls)
    {
        // InStr positions are 1-based and 0 means not found, so the loop runs until no null is
        // found or the position passes the end of the output.
        var intPosition = 1;
        var OutputStr = vstrStringWithNulls;
        while (intPosition > 0)
        {
            // Each match is removed by joining the part before it with the part after it, e.g.
            // "ab\0" finds position 3, becomes "ab", and then ends because 3 is greater than the
            // new length of 2.
            intPosition = Strings.InStr(intPosition, vstrStringWithNulls, "\0");
            if (intPosition > 0)
                OutputStr = Strings.Left(OutputStr, intPosition - 1) + Strings.Right(OutputStr,
                    Strings.Len(OutputStr) - intPosition);

            if (intPosition > OutputStr.Length) break;
        }

        return OutputStr;
    }
}
