Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Class Encryption

    Public Shared Function Encrypt(ByVal vstrTextToBeEncrypted As String, ByVal vstrEncryptionKey As String) As String
        Try
            Dim slatBytes() As Byte = Nothing
            'This sets a fixed array to be used as the initialisation vector in the encryption
            Dim arrSalt() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

            Dim vbytSalt() As Byte
            Dim vbytText() As Byte
            Dim ioMemory As New System.IO.MemoryStream()
            vstrTextToBeEncrypted = StripNullCharacters(vstrTextToBeEncrypted)
            'converts the text being encrypted into bytes
            vbytText = System.Text.ASCIIEncoding.ASCII.GetBytes(vstrTextToBeEncrypted.ToCharArray())

            Dim intLength As Integer
            Dim intRemaining As Integer
            intLength = Len(vstrEncryptionKey)
            'Trims the key to 32 characters if it is longer, or pads it with X to 32 characters if it is shorter
            If intLength >= 32 Then
                vstrEncryptionKey = Microsoft.VisualBasic.Left(vstrEncryptionKey, 32)
            Else
                intLength = Len(vstrEncryptionKey)
                intRemaining = 32 - intLength
                vstrEncryptionKey = vstrEncryptionKey & StrDup(intRemaining, "X")
            End If
            vbytSalt = System.Text.ASCIIEncoding.ASCII.GetBytes(vstrEncryptionKey.ToCharArray())

            'Creates a crypto stream that translates the text into encrypted text
            Dim encStream As CryptoStream
            Dim rmCrypto As RijndaelManaged = New RijndaelManaged()
            Try
                encStream = New CryptoStream(ioMemory, rmCrypto.CreateEncryptor(vbytSalt, arrSalt), CryptoStreamMode.Write)
                encStream.Write(vbytText, 0, vbytText.Length)
                encStream.FlushFinalBlock()
                slatBytes = ioMemory.ToArray()
                ioMemory.Close()
                encStream.Close()
            Catch
            End Try

            Encrypt = Convert.ToBase64String(slatBytes)

        Catch
            Encrypt = ""
        End Try
    End Function

    Public Shared Function Decrypt(ByVal vstrStringToBeDecrypted As String, ByVal vstrDecryptionKey As String) As String
        Try

            Dim intLength As Integer
            Dim intRemaining As Integer
            Dim arrSalt() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
            Dim rmCrypto As RijndaelManaged = New RijndaelManaged()

            Dim brFinalData() As Byte
            Dim brUsingByte() As Byte
            Dim brDecryptByte() As Byte
            Dim decStream As CryptoStream
            Dim ioMemoryIN As MemoryStream
            Dim strDecrypted As String = String.Empty

            brFinalData = Convert.FromBase64String(vstrStringToBeDecrypted)
            intLength = Len(vstrDecryptionKey)
            'Trims the key to 32 characters if it is longer, or pads it with X to 32 characters if it is shorter
            If intLength >= 32 Then
                vstrDecryptionKey = Microsoft.VisualBasic.Left(vstrDecryptionKey, 32)
            Else
                intLength = Len(vstrDecryptionKey)
                intRemaining = 32 - intLength
                vstrDecryptionKey = vstrDecryptionKey & StrDup(intRemaining, "X")
            End If
            brUsingByte = ASCIIEncoding.ASCII.GetBytes(vstrDecryptionKey.ToCharArray)
            ReDim brDecryptByte(brFinalData.Length)

            ioMemoryIN = New MemoryStream(brFinalData)
            Try
                'Creates a stream that decrypts the data
                decStream = New CryptoStream(ioMemoryIN, rmCrypto.CreateDecryptor(brUsingByte, arrSalt), CryptoStreamMode.Read)
                decStream.Read(brDecryptByte, 0, brDecryptByte.Length)
                ioMemoryIN.Close()
                decStream.Close()
            Catch Ex As Exception
            End Try
            'converts the decrypted byte array into text data
            strDecrypted = System.Text.ASCIIEncoding.ASCII.GetString(brDecryptByte)

            Decrypt = StripNullCharacters(strDecrypted)
        Catch
            Decrypt = ""
        End Try

    End Function

    Public Shared Function StripNullCharacters(ByVal vstrStringWithNulls As String) As String
        Dim intPosition As Integer
        intPosition = 1
        StripNullCharacters = vstrStringWithNulls
        ' loop until no more nulls are found
        While intPosition > 0
            intPosition = InStr(intPosition, vstrStringWithNulls, vbNullChar)
            If intPosition > 0 Then
                StripNullCharacters = Left(StripNullCharacters, intPosition - 1) & Right(StripNullCharacters, Len(StripNullCharacters) - intPosition)
            End If
            If intPosition > StripNullCharacters.Length Then Exit While
        End While
    End Function

End Class
