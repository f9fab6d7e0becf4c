Option Explicit On
Public Class cInit
    Private Shared moDatabase As PriroZo.cDatabase = New PriroZo.cDatabase
    Private Shared msLoggedInUser As String = ""
    Private Shared msDefaultUserFeedBankPath As String = ""
    Private Shared msApplicationPath As String = ""
    Private Shared msLogFilePath As String = ""
    Private Shared moUSerLog As cUserLog = Nothing

    Public Shared Property UserLog() As cUserLog
        Get
            If moUSerLog Is Nothing Then
                moUSerLog = New cUserLog
            End If
            Return moUSerLog
        End Get
        Set(ByVal value As cUserLog)
            moUSerLog = value
        End Set
    End Property

    Public Shared Property CurrentLoggedInUser() As String
        Get
            Return msLoggedInUser
        End Get
        Set(ByVal value As String)
            msLoggedInUser = value
        End Set
    End Property
    Public Shared ReadOnly Property Database() As PriroZo.cDatabase
        Get
            Return moDatabase
        End Get
    End Property
    Public Shared Property DefaultUserFeedbankPath() As String
        Get
            Return msDefaultUserFeedBankPath
        End Get
        Set(ByVal value As String)
            msDefaultUserFeedBankPath = value
        End Set
    End Property
    Public Shared Property [ApplicationPath]() As String
        Get
            Return msApplicationPath
        End Get
        Set(ByVal value As String)
            msApplicationPath = value
        End Set
    End Property
    Public Shared Property [LogFilePath]() As String
        Get
            Return msLogFilePath
        End Get
        Set(ByVal value As String)
            msLogFilePath = value
        End Set
    End Property
    ''' <summary>
    ''' Returns an empty DataTable that carries only the column layout of sTable, or of the columns
    ''' named in sSelect. If the connection is closed or missing, the method opens it and later
    ''' closes it. If the connection is already open, it is left as it was. The result is Nothing
    ''' when oDatabase is Nothing, the database type is neither Access nor SqlServer, the connection
    ''' cannot be opened, or any step throws.
    ''' </summary>
    Public Shared Function GetBlankDataTable(ByVal sTable As String, ByVal oDatabase As PriroZo.cDatabase, Optional ByVal sSelect As String = "") As DataTable


        Dim rsTable As DataTable = Nothing
        Dim bOK As Boolean = False
        Dim sSQL As String = ""
        ' Set only when this call opened the connection, so the Finally block never closes a
        ' connection that a caller opened and still uses.
        Dim bByMe As Boolean = False

        Try
            If Not oDatabase Is Nothing Then
                ' For any other DatabaseType, bOK stays False, so no query runs and the function
                ' returns Nothing.
                If oDatabase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
                    If Not oDatabase.AccessConnection Is Nothing Then
                        If oDatabase.AccessConnection.State = ConnectionState.Closed Then
                            If oDatabase.OpenConnection Then
                                bOK = True
                                bByMe = True
                            End If
                        Else
                            bOK = True
                        End If
                    Else ' NO ACCESS CONNECTION
                        ' With no connection object yet, OpenConnection is relied on to provide
                        ' one.
                        If oDatabase.OpenConnection Then
                            bOK = True
                            bByMe = True
                        End If
                    End If
                ElseIf oDatabase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SqlServer Then
                    If Not oDatabase.SqlConnection Is Nothing Then
                        If oDatabase.SqlConnection.State = ConnectionState.Closed Then
                            If oDatabase.OpenConnection Then
                                bOK = True
                                bByMe = True
                            End If
                        Else
                            bOK = True
                        End If
                    Else
                        If oDatabase.OpenConnection Then
                            bOK = True
                            bByMe = True
                        End If
                    End If
                End If

                If bOK Then
                    ' A blank or whitespace-only sSelect means all columns. For example, sTable
                    ' "Feeds" with sSelect "ID, Name" gives " SELECT ID, Name FROM Feeds WHERE
                    ' 1<>1".
                    If sSelect.Trim() = "" Then
                        ' The condition 1<>1 is never true, so no rows are read, but the reader
                        ' still reports the column names and types for the table.
                        sSQL = " SELECT * FROM " & sTable & " WHERE 1<>1"
                    Else
                        sSQL = " SELECT " & sSelect & " FROM " & sTable & " WHERE 1<>1"
                    End If


                    rsTable = oDatabase.GetDataTableUsingDataReader(sSQL, sTable)
                End If
            End If

        Catch myEx As Exception
            ' Errors are swallowed here, and the caller only sees Nothing.
            rsTable = Nothing
        Finally
            ' This runs after a caught exception as well, so a connection opened by this call is
            ' still closed.
            If bByMe Then
                oDatabase.CloseConnection()
            End If
            ' Assigning to the function name sets the value that is returned once Finally
            ' completes.
            GetBlankDataTable = rsTable
        End Try
    End Function
    ''' <summary>
    ''' Hashes the UTF-8 bytes of plainText with MD5 and returns the 16-byte digest as 32 uppercase
    ''' hex characters. BitConverter writes pairs like "0A-1B", and the dashes are removed.
    ''' StringEncrypt and StringDecrypt use this as their key text. The method returns "" if hashing
    ''' throws, for example when plainText is Nothing.
    ''' </summary>
    Private Shared Function GetHashValue(ByVal plainText As String) As String
        Try
            Dim ValueToHash As Byte() = System.Text.Encoding.UTF8.GetBytes(plainText)
            Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider
            md5 = New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim hash As Byte() = md5.ComputeHash(ValueToHash)
            Dim s As String = Replace(BitConverter.ToString(hash), "-", "")

            Return s
        Catch MyEx As Exception
            Return ""
        End Try

    End Function

    Friend Shared Function GetFeedPasswordHash(ByVal userPWD As String) As String
        Try
            ' A fixed suffix is appended before hashing, so the same password always maps to the
            ' same hash.
            Dim ValueToHash As Byte() = System.Text.Encoding.UTF8.GetBytes(userPWD + "YOUR_PASSWORD_SALT")
            Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider
            md5 = New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim hash As Byte() = md5.ComputeHash(ValueToHash)
            Dim s As String = Replace(BitConverter.ToString(hash), "-", "")

            ' Keeps only the first 16 of the 32 hex characters, which is the first 8 bytes of the
            ' digest.
            Return s.Substring(0, 16)
        Catch MyEx As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Encrypts plainText with Rijndael and returns Base64 text. The key is the UTF-8 bytes of the
    ''' 32-character hex hash of keyText: 32 bytes, which makes a 256-bit key. With RijndaelManaged
    ''' defaults (128-bit blocks, CBC, PKCS7 padding), the IV must be 16 bytes. Any exception
    ''' returns "".
    ''' </summary>
    Friend Shared Function StringEncrypt(ByVal plainText As String, ByVal keyText As String) As String
        Try

            ' StringDecrypt strips null characters from its output, so null characters could not
            ' survive a round trip anyway. They are dropped up front.
            Dim plain As String = plainText.Replace(vbNullChar, "")
            Dim plainValueBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(plain)
            Dim keyTextHashBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(GetHashValue(keyText))
            ' Must be byte-for-byte the same as the IV in StringDecrypt, or decryption fails or
            ' returns garbage.
            Dim iV As Byte() = {&H17, &H5C, &HD, &HE7, &H36, &H7B, &H25, 7, &H56, &H35, &H63, &H2C, &HEA, &HBA, &H16, &H7A}


            Dim symmKey As New System.Security.Cryptography.RijndaelManaged
            Dim memStream As New IO.MemoryStream()
            Dim encryptor As System.Security.Cryptography.ICryptoTransform
            Dim cryptoStream As System.Security.Cryptography.CryptoStream
            encryptor = symmKey.CreateEncryptor(keyTextHashBytes, iV)
            cryptoStream = New System.Security.Cryptography.CryptoStream(memStream, encryptor, System.Security.Cryptography.CryptoStreamMode.Write)
            cryptoStream.Write(plainValueBytes, 0, plainValueBytes.Length)
            ' Writes the final padded block. Without it, the stream would hold no output for data
            ' shorter than one block. For example, 5 plaintext bytes pad to one 16-byte block,
            ' which becomes 24 Base64 characters.
            cryptoStream.FlushFinalBlock()

            Dim encryptedValue As String = Convert.ToBase64String(memStream.ToArray)
            memStream.Close()
            cryptoStream.Close()

            Return encryptedValue
        Catch MyEx As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Reverses StringEncrypt using the same key derivation and IV. Invalid Base64, or a padding
    ''' failure during decryption, lands in the Catch and returns "".
    ''' </summary>
    Friend Shared Function StringDecrypt(ByVal encrypted As String, ByVal keyText As String) As String

        Try
            Dim encryptedValueBytes() As Byte = Convert.FromBase64String(encrypted)
            Dim keyTextHashBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(GetHashValue(keyText))
            Dim iV As Byte() = {&H17, &H5C, &HD, &HE7, &H36, &H7B, &H25, 7, &H56, &H35, &H63, &H2C, &HEA, &HBA, &H16, &H7A}

            ' The buffer is sized to the ciphertext, which is always at least as long as the
            ' plaintext because padding adds 1 to 16 bytes. Bytes that the read does not fill stay
            ' zero.
            Dim plainValueBytes(encryptedValueBytes.Length - 1) As Byte
            Dim symmKey As New System.Security.Cryptography.RijndaelManaged()
            Dim memStream As New IO.MemoryStream(encryptedValueBytes)
            Dim decryptor As System.Security.Cryptography.ICryptoTransform
            Dim cryptoStream As System.Security.Cryptography.CryptoStream

            decryptor = symmKey.CreateDecryptor(keyTextHashBytes, iV)
            cryptoStream = New System.Security.Cryptography.CryptoStream(memStream, decryptor, System.Security.Cryptography.CryptoStreamMode.Read)
            cryptoStream.Read(plainValueBytes, 0, plainValueBytes.Length)
            memStream.Close()
            cryptoStream.Close()

            Dim decryptedValue As String = System.Text.Encoding.UTF8.GetString(plainValueBytes)
            ' Zero bytes at the end of the buffer decode to null characters, which are removed
            ' here.
            Return decryptedValue.Replace(vbNullChar, "")
        Catch MyEx As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Decrypts a company ID key with a fixed key text. An empty ID_Key returns "" without
    ''' attempting decryption. Nothing behaves the same way, because VB string comparison treats
    ''' Nothing as equal to "".
    ''' </summary>
    Friend Shared Function Get_Company_ID_From_Company_ID_Key(ByVal ID_Key As String) As String

        Dim Key As String = "YOUR_COMPANY_ID_KEY"

        If Not ID_Key = "" Then
            Return StringDecrypt(ID_Key, Key)
        Else
            Return ""
        End If

    End Function
End Class
