Imports System.IO
Imports System.Security.Cryptography

Module mod_EncryptionFunctions
    ''' <summary>
    ''' Returns the MD5 digest of the UTF-8 text as 32 uppercase hex characters.
    ''' BitConverter.ToString gives 16 pairs joined by hyphens, 47 characters in all, and removing
    ''' the hyphens leaves 32. Any exception, such as a Nothing input, gives an empty string.
    ''' </summary>
    Public Function GetHash(plainText As String) As String
        Try
            Dim plainTextBytes As Byte()
            Dim hash As Byte()
            Dim UTF8 = New System.Text.UTF8Encoding

            plainTextBytes = UTF8.GetBytes(plainText)

            Dim noHash As New MD5CryptoServiceProvider
            hash = noHash.ComputeHash(plainTextBytes)
            Dim md5Hash As String = Replace(System.BitConverter.ToString(hash), "-", "")

            GetHash = md5Hash
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The key is the UTF-8 bytes of the 32-character hex hash of keyText, so it is always 32
    ''' bytes, a 256-bit Rijndael key. RijndaelManaged defaults to a 128-bit block with CBC and
    ''' PKCS7 padding, which is why the vector has 16 bytes.
    ''' </summary>
    Public Function StringEncrypt(ByVal plainText As String, keyText as String) As String
        Try
            Dim cleanText as string = plainText.Replace(vbNullChar,"")
            Dim plainTextBytes As Byte() = System.Text.UTF8Encoding.UTF8.GetBytes(plainText)
            Dim keyBytes As Byte() = System.Text.UTF8Encoding.UTF8.GetBytes(GetHash(keyText))

            'create a vector array
            Dim vectorArray As Byte() = {&H0, &H0, &H0, &H0, &H0, _
                &H0, &H0, &H0, &H0, &H0, _
                &H0, &H0, &H0, &H0, &H0, &H0}

            'create Rijndale object
            Dim _rijndael As New RijndaelManaged
            'create stream to save encyrpted characters
            Dim memoryStream As New MemoryStream
            Dim cryptoEncryptor As ICryptoTransform = _rijndael.CreateEncryptor(keyBytes, vectorArray)
            Dim cryptoStream As New CryptoStream(memoryStream, cryptoEncryptor, CryptoStreamMode.Write)
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
            ' FlushFinalBlock writes the padded last block into memoryStream. Without it, ToArray
            ' would miss the final block.
            cryptoStream.FlushFinalBlock()

            Dim retVal As String = Convert.ToBase64String(memoryStream.ToArray)
            memoryStream.Close()
            cryptoStream.Close()
            StringEncrypt = retVal
        Catch ex As Exception
            ' Any failure yields an empty string, so callers see the same value for an error as
            ' for empty output.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reverses StringEncrypt and needs the same keyText, since the key is derived the same way.
    ''' </summary>
    Public Function StringDecrypt(ByVal encrypted As String, keyText As String) As String
        Try
            ' Text that is not valid Base64 throws FormatException here, which ends in the
            ' empty-string return.
            Dim encryptedBytes As Byte() = Convert.FromBase64String(encrypted)
            Dim keyBytes As Byte() = System.Text.UTF8Encoding.UTF8.GetBytes(GetHash(keyText))

            'create a vector array
            Dim vectorArray As Byte() = {&H0, &H0, &H0, &H0, &H0, _
                &H0, &H0, &H0, &H0, &H0, _
                &H0, &H0, &H0, &H0, &H0, &H0}

            'declare byte array to store decrypted characters
            Dim tempDecryptedBytes As Byte() = New Byte(encryptedBytes.Length - 1) {}

            'create rijndale object
            Dim rijndael As New RijndaelManaged

            'declare and instantiate memory stream to cache encrpted characters
            Dim memoryStream As New MemoryStream(encryptedBytes)

            'declare crypto stream object
            '...the crypto stream will be connected to the memory stream object through transform object
            Dim cryptoDecryptor As ICryptoTransform = rijndael.CreateDecryptor(keyBytes, vectorArray)


            'instantiate crypto object, connect read output to memory stream
            Dim cryptoStream As New CryptoStream(memoryStream, cryptoDecryptor, CryptoStreamMode.Read)

            cryptoStream.Read(tempDecryptedBytes, 0, tempDecryptedBytes.Length)
            memoryStream.Close()
            cryptoStream.Close()

            Dim decvalue As String = System.Text.UTF8Encoding.UTF8.GetString(tempDecryptedBytes)
            ' The zero bytes left at the end of the buffer decode as null characters and are
            ' removed here. Any null characters in the original text are removed as well.
            decvalue = decvalue.Replace(vbNullChar, "")
            StringDecrypt = decvalue

        Catch ex As Exception
            ' A wrong key normally shows up as a padding CryptographicException and gives an empty
            ' string.
            Return ""
        End Try
    End Function
End Module
