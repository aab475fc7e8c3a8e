Imports System.Security.Cryptography
Imports System

Public Class Encryption

    ''' <summary>
    ''' This function will encrypt text using the passed password.
    ''' </summary>
    ''' <param name="vstrTextToBeEncrypted"></param>
    ''' <param name="vstrEncryptionKey"></param>
    ''' <remarks></remarks>
    Public Shared Function Encrypt(ByVal vstrTextToBeEncrypted As String, ByVal vstrEncryptionKey As String) As String
        Dim SymKey As Byte()
        Dim ResultsArr() As Byte
        Dim strEncrResults As String
        Dim IV As Byte() = {&H79, &HF1, 10, 1, &H84, &H4A, 11, 39, &HFF, 91, 45, 78, 14, 211, 22, 62}
        Dim byInput() As Byte
        Dim KeyStrLength As Integer
        Dim FillLen As Integer
        Dim EncrStream As CryptoStream
        Dim SourceStream As IO.MemoryStream
        Dim RijAlg As RijndaelManaged

        Try
            ' Set up the memory stream to store the data.
            SourceStream = New IO.MemoryStream

            vstrTextToBeEncrypted = StripNullCharacters(vstrTextToBeEncrypted)

            ' Get an array of bytes of the string to encrypt.
            byInput = System.Text.Encoding.ASCII.GetBytes( _
                vstrTextToBeEncrypted.ToCharArray)

            ' Make sure that the key password is 32 characters long.
            KeyStrLength = Len(vstrEncryptionKey)
            If KeyStrLength >= 32 Then
                ' Too long - just take the first 32 characters
                vstrEncryptionKey = Microsoft.VisualBasic.Left( _
                    vstrEncryptionKey, 32)
            Else
                'Add fill-out characters to the end
                KeyStrLength = Microsoft.VisualBasic.Len(vstrEncryptionKey)
                FillLen = 32 - KeyStrLength
                vstrEncryptionKey = vstrEncryptionKey & StrDup(FillLen, "X")
            End If

            ' Get an array of bytes of the key string.
            SymKey = System.Text.Encoding.ASCII.GetBytes(vstrEncryptionKey.ToCharArray)

            ' Create an instance of the Rijndael class.
            RijAlg = New RijndaelManaged()


            Try
                ' Create the stream to encrypt the data. 
                EncrStream = New CryptoStream(DirectCast(SourceStream, IO.Stream), RijAlg.CreateEncryptor(SymKey, IV), CryptoStreamMode.Write)
                ' Create the encryption CryptoStream object, used to
                ' encrypt the data before it gets converted to a base64
                ' string.
                ' Write the data to the stream.
                EncrStream.Write(byInput, 0, byInput.Length)
                EncrStream.FlushFinalBlock()
                ' Return the results.
                ResultsArr = SourceStream.ToArray()
                SourceStream.Close()
                EncrStream.Close()
            Catch
                ' Problems with the input stream(s).
            End Try

            strEncrResults = Convert.ToBase64String(ResultsArr)

        Catch
            strEncrResults = ""
        End Try

        Return strEncrResults
    End Function


    ''' <summary>
    ''' This function will decrypt encrypted text.
    ''' </summary>
    ''' <param name="vstrStringToBeDecrypted">The string that we want to decrypt</param>
    ''' <param name="vstrDecryptionKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    Public Shared Function Decrypt(ByVal vstrStringToBeDecrypted As String, _
                                   ByVal vstrDecryptionKey As String) As String

        Dim DescrStream As CryptoStream
        Dim byKey() As Byte
        Dim IV As Byte() = {&H79, &HF1, 10, 1, &H84, &H4A, 11, 39, &HFF, 91, 45, 78, 14, 211, 22, 62}
        Dim KeyStrLength As Integer
        Dim FillLen As Integer
        Dim inputByteArray() As Byte
        Dim byTemp() As Byte
        Dim RijAlg As RijndaelManaged
        Dim strDescrResults As String = String.Empty
        Dim objMemStrm As IO.MemoryStream
        Dim expErr As Exception

        Try
            RijAlg = New RijndaelManaged

            '***********************************************************
            '* Note: we MUST change the Base64 encrypted string back to
            '* the original characters they represent before
            '* attempting to decrypt them!!
            '***********************************************************
            ' Put the input string into the inputByteArray array of bytes.
            inputByteArray = Convert.FromBase64String(vstrStringToBeDecrypted)

            ' Make sure that the key password is 32 characters long.
            KeyStrLength = Len(vstrDecryptionKey)
            If KeyStrLength >= 32 Then
                ' Too long - just take the first 32 characters
                vstrDecryptionKey = Microsoft.VisualBasic.Left( _
                    vstrDecryptionKey, 32)
            Else
                'Add fill-out characters to the end
                KeyStrLength = Microsoft.VisualBasic.Len(vstrDecryptionKey)
                FillLen = 32 - KeyStrLength
                vstrDecryptionKey = vstrDecryptionKey & StrDup(FillLen, "X")
            End If
            ' Get an array of bytes of the key string.
            byKey = System.Text.Encoding.ASCII.GetBytes(vstrDecryptionKey.ToCharArray)
            ' Initialize the byTemp array with the same number of bytes
            ' as the one passed in since the decryption bytes will be
            ' less.
            ReDim byTemp(inputByteArray.Length)
            ' Initialize a memory stream for decryption.
            objMemStrm = New IO.MemoryStream(inputByteArray)
            Try
                ' Set up the decryption stream.
                DescrStream = New CryptoStream(objMemStrm, RijAlg.CreateDecryptor(byKey, IV), CryptoStreamMode.Read)
                DescrStream.Read(byTemp, 0, byTemp.Length)
                objMemStrm.Close()
                DescrStream.Close()
            Catch expErr
                ' Problems with the input stream(s).
            End Try
            ' Return the results.
            strDescrResults = System.Text.Encoding.ASCII.GetString(byTemp)
            ' Strip out null characters.
            strDescrResults = StripNullCharacters(strDescrResults)
        Catch
            strDescrResults = ""
        End Try

        Return strDescrResults

    End Function

    ''' <summary>
    ''' This function will strip the last remaining
    ''' charcters from the input string.
    ''' </summary>
    ''' <param name="vstrStringWithNulls">The string to search</param>
    ''' <returns>The resulting string</returns>
    ''' <remarks></remarks>
    Public Shared Function StripNullCharacters( _
                            ByVal vstrStringWithNulls As String) As String

        Dim intPosition As Integer
        Dim strTemp As String

        intPosition = 1
        strTemp = vstrStringWithNulls
        While intPosition > 0
            intPosition = InStr(intPosition, vstrStringWithNulls, vbNullChar)
            If intPosition > 0 Then
                strTemp = Left$(strTemp, intPosition - 1) _
                    & Right$(strTemp, Len(strTemp) - intPosition)
            End If
            If intPosition > strTemp.Length Then Exit While
        End While

        Return strTemp

    End Function
End Class
