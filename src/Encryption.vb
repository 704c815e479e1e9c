Imports System.IO
Imports System.Security.Cryptography 'for MD5, Rijndael, and CryptoStream
Imports System.Text 'for UnicodeEncoding
Imports log4net
Imports ICSharpCode.SharpZipLib.GZip

''' <summary>
''' ComClass exposes this class to COM, and the three GUID constants below supply its class,
''' interface and events identifiers, so they must stay fixed once clients have registered against
''' them.
''' </summary>
<ComClass(Encryption.ClassId, Encryption.InterfaceId, Encryption.EventsId)> _
Public Class Encryption


    Public Const ClassId As String = "6AEA3799-B4A6-473D-8C29-432EA52675CB"
    Public Const InterfaceId As String = "4D8C523F-783E-4C56-8CD2-6B954B1ED506"
    Public Const EventsId As String = "3EDD82A1-5955-4E59-ADF1-E89BD42CB2C3"


    ''' <summary>
    ''' Failures in this class are written here and turned into a Nothing result, so callers must
    ''' check for Nothing rather than catch exceptions.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(GetType(Encryption))


    ''' <summary>
    ''' This 16-byte IV matches Rijndael's default 128-bit block and is shared by every encrypt and
    ''' decrypt in the class; data decrypts only with the IV it was encrypted with, so changing it
    ''' makes existing files and strings unreadable.
    ''' </summary>
    Dim byteIV() As Byte = {&H79, &HF1, &HA, &H1, &H84, &H4A, &HB, &H27, &HFF, _
         &H5B, &H2D, &H4E, &HE, &HD3, &H16, &H3E}
    ''' <summary>
    ''' This 32-byte key (upper bound 31) is used only by decryptLicenseServerCommandSet; it does
    ''' not come from getRijndaelKey, so it does not depend on the machine.
    ''' </summary>
    Dim licenseServerEncryptionKey() As Byte = New Byte(31) {}

    ''' <summary>
    ''' Same as the sku overload with an empty sku, so the key depends on the volume serial alone.
    ''' </summary>
    Public Function encryptFile(ByVal pathToUnencryptedFile As String) As Byte()
        Return encryptFile(pathToUnencryptedFile, "")
    End Function

    ''' <summary>
    ''' Reads the whole file into memory, then encrypts it with the key that getRijndaelKey derives
    ''' from the volume serial and sku; the result decrypts only with the same sku where
    ''' GetVolumeSerial returns the same value. Returns Nothing if the file can't be opened or
    ''' encryption fails.
    ''' </summary>
    Public Function encryptFile(ByVal pathToUnencryptedFile As String, ByVal sku As String) As Byte()


        Try
            Dim key As Byte() = getRijndaelKey(sku)

            Dim fstr As FileStream = New FileStream(pathToUnencryptedFile, FileMode.Open)
            ' New Byte(2048) holds 2049 bytes, and the loop reads until Read returns 0, so a file
            ' of any length is copied whole into ms.
            Dim buffer As Byte() = New Byte(2048) {}
            Dim length As Integer = 0
            Dim ms As New MemoryStream
            Do
                length = fstr.Read(buffer, 0, buffer.Length)
                If length > 0 Then ms.Write(buffer, 0, length) Else Exit Do
            Loop
            fstr.Close()
            Dim unencrypted() As Byte = ms.ToArray
            Return encryptFile(key, unencrypted)
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Rijndael.Create defaults to CBC with PKCS7 padding, so the output is the input rounded up to
    ''' whole 16-byte blocks, plus a full padding block when the input is already a multiple of 16:
    ''' 20 bytes become 32, and 16 bytes also become 32.
    ''' </summary>
    Public Function encryptFile(ByVal keyToEncryptWith As Byte(), ByVal bytesToEncrypt As Byte()) As Byte()

        Try
            Dim rijndaelCipher As Rijndael = Rijndael.Create
            Dim outputStream As MemoryStream = New MemoryStream
            Dim encryptStream As CryptoStream = New CryptoStream(outputStream, rijndaelCipher.CreateEncryptor(keyToEncryptWith, byteIV), CryptoStreamMode.Write)
            encryptStream.Write(bytesToEncrypt, 0, bytesToEncrypt.Length)
            ' FlushFinalBlock writes the padded last block; reading outputStream before this call
            ' would miss the final block of ciphertext.
            encryptStream.FlushFinalBlock()
            Dim encryptedPacket() As Byte = outputStream.ToArray
            encryptStream.Close()
            Return encryptedPacket
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decrypts with the class's own licenseServerEncryptionKey instead of a machine-derived key,
    ''' so it calls the key overload of getDecryptedBytes directly.
    ''' </summary>
    Public Function decryptLicenseServerCommandSet(ByVal pathToEncryptedPackage As String) As Byte()

        Try
            Return Me.getDecryptedBytes(pathToEncryptedPackage, Me.licenseServerEncryptionKey)
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes the same path and key as decryptLicenseServerCommandSet, so demo and license-server
    ''' command sets are decrypted identically.
    ''' </summary>
    Public Function decryptDemoCommandSet(ByVal pathToEncryptedPackage As String) As Byte()

        Try
            Return Me.decryptLicenseServerCommandSet(pathToEncryptedPackage)
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function getDecryptedBytes(ByVal pathToEncryptedPackage As String) As Byte()
        Return getDecryptedBytes(pathToEncryptedPackage, "")
    End Function

    ''' <summary>
    ''' Goes through decryptfiles(path, sku), which opens the file and derives the key. If that
    ''' returns Nothing, the Seek throws, the exception is caught here, and Nothing is returned.
    ''' </summary>
    Public Function getDecryptedBytes(ByVal pathToEncryptedPackage As String, ByVal sku As String) As Byte()

        Try

            Dim ms As MemoryStream = CType(Me.decryptfiles(pathToEncryptedPackage, sku), MemoryStream)

            ms.Seek(0, SeekOrigin.Begin)
            Return ms.ToArray
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Opens the file itself and decrypts with the key given, skipping key derivation; a Nothing
    ''' key still falls back to getRijndaelKey inside decryptfiles.
    ''' </summary>
    Public Function getDecryptedBytes(ByVal pathToEncryptedPackage As String, ByVal keyToDecryptWith As Byte()) As Byte()
        Try
            log.Info("pathToEncryptedPackage =" & pathToEncryptedPackage)

            Dim packageStream As FileStream = New FileStream(pathToEncryptedPackage, FileMode.Open)
            packageStream.Seek(0, SeekOrigin.Begin)

            Dim documentStream As MemoryStream = CType(decryptfiles(packageStream, keyToDecryptWith), MemoryStream)
            ' The file is closed whether or not decryption produced a stream; a Nothing result
            ' then fails at ToArray and is caught, so the method returns Nothing.
            packageStream.Close()

            Return documentStream.ToArray


        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function


    Public Function decryptfiles(ByVal pathToEncryptedPackage As String) As Stream
        Return decryptfiles(pathToEncryptedPackage, "")
    End Function

    Public Function decryptfiles(ByVal pathToEncryptedPackage As String, ByVal sku As String) As Stream

        Try

            ' The decrypted data is fully copied into a new MemoryStream before Return leaves the
            ' Using block, so disposing the file here does not affect the result.
            Using tmpStream As FileStream = New FileStream(pathToEncryptedPackage, FileMode.Open)

                Return decryptfiles(tmpStream, getRijndaelKey(sku))
            End Using
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decrypts the whole stream into a new MemoryStream rewound to 0, and closes the source
    ''' stream. A Nothing key is replaced by getRijndaelKey(""), the same key used by encryptString
    ''' and encryptFile(path). On failure it logs and ends without a Return, yielding Nothing.
    ''' </summary>
    Public Function decryptfiles(ByVal streamToDecrypt As Stream, ByVal keyToDecryptWith() As Byte) As Stream

        Try
            If keyToDecryptWith Is Nothing Then
                keyToDecryptWith = Encryption.getRijndaelKey
            End If

            Dim md5Algorithm As HashAlgorithm = MD5.Create
            Dim volInfo As New Volume.GetVol
            Dim serialNumber As String = volInfo.GetVolumeSerial("c")

            Dim bytesToHash() As Byte = New Byte(serialNumber.Length) {}
            For i As Integer = 0 To serialNumber.Length - 1
                bytesToHash(i) = Convert.ToByte(serialNumber.ToCharArray()(i))
            Next

            Dim md5Hash() As Byte = md5Algorithm.ComputeHash(bytesToHash)

            Dim key() As Byte = New Byte(31) {}
            Dim k As Integer = 0
            Dim b As Byte
            For Each b In bytesToHash
                key(k) = b
                k += 1
            Next
            For Each b In bytesToHash
                key(k) = b
                k += 1
            Next

            Dim rijndaelCipher As Rijndael = Rijndael.Create

            Try
                Dim decryptStream As CryptoStream = New CryptoStream(streamToDecrypt, rijndaelCipher.CreateDecryptor(keyToDecryptWith, byteIV), CryptoStreamMode.Read)

                Dim temp As MemoryStream = New MemoryStream
                Dim bufferLen As Integer = 2048
                Dim count As Integer = 0
                ' The buffer has 2049 elements, but each Read asks for at most bufferLen (2048);
                ' the loop stops when Read returns 0 at the end of the decrypted data.
                Dim buffer() As Byte = New Byte(bufferLen) {}

                If decryptStream Is Nothing Then log.Info("decryptStream is nothing")
                If decryptStream.CanSeek Then decryptStream.Seek(0, SeekOrigin.Begin)
                Do
                    count = decryptStream.Read(buffer, 0, bufferLen)
                    If count > 0 Then temp.Write(buffer, 0, count) Else Exit Do
                Loop
                streamToDecrypt.Close()
                temp.Flush()
                temp.Seek(0, SeekOrigin.Begin)
                Return temp
            Catch cry As System.Security.Cryptography.CryptographicException
                ' A wrong key usually surfaces as a CryptographicException on the padded final
                ' block, meaning a different volume serial or sku. The outer handler below catches
                ' this new exception, so its message reaches only the log.
                Throw New System.Exception("The test file you tried to load was not created for your machine!", cry)
            End Try
        Catch ex As Exception
            log.Info(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Equivalent to getRijndaelKey(""). It is Shared so decryptfiles, encryptString and
    ''' decryptString can use it as their default key.
    ''' </summary>
    Public Shared Function getRijndaelKey() As Byte()
        log.Info("no sku passed")
        Return getRijndaelKey("")
    End Function


    ''' <summary>
    ''' Builds a 32-byte key from the MD5 hash of GetVolumeSerial("c") followed by sku, encoded as
    ''' UTF-8. The same serial and sku give the same key, and a change in either gives a different
    ''' one. Returns Nothing if any step fails.
    ''' </summary>
    Public Shared Function getRijndaelKey(ByVal sku As String) As Byte()

        Try
            Dim md5Algorithm As HashAlgorithm = MD5.Create
            Dim volInfo As New Volume.GetVol
            Dim serialNumber As String = volInfo.GetVolumeSerial("c")
            serialNumber = serialNumber & sku

            Dim bytesToHash() As Byte = System.Text.Encoding.UTF8.GetBytes(serialNumber.ToCharArray)

            Dim md5Hash() As Byte = md5Algorithm.ComputeHash(bytesToHash)

            Dim key() As Byte = New Byte(31) {}
            Dim index As Integer = 0
            For i As Integer = 0 To key.Length - 1
                key(i) = md5Hash(index)
                ' MD5 gives 16 bytes, so index wraps and the hash is written twice: at i = 15,
                ' index + 1 = 16 ≥ 16, so key(16) = md5Hash(0) and key(31) = md5Hash(15).
                If index + 1 >= md5Hash.Length Then index = 0 Else index += 1
            Next
            Return key
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reverses encryptString: it Base64-decodes the text, decrypts with getRijndaelKey("") and the
    ''' class IV, then reads the bytes as UTF-16. Invalid Base64, or text encrypted under another
    ''' key, gives Nothing.
    ''' </summary>
    Public Function decryptString(ByVal encryptedtext As String) As String

        Try
            Dim rijndaelCipher As Rijndael = Rijndael.Create
            Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)
            Dim outputStream As MemoryStream = New MemoryStream
            Dim decryptStream As CryptoStream = New CryptoStream(outputStream, rijndaelCipher.CreateDecryptor(getRijndaelKey, byteIV), CryptoStreamMode.Write)
            decryptStream.Write(encryptedBytes, 0, encryptedBytes.Length)
            decryptStream.FlushFinalBlock()
            ' Encoding.Unicode must match the encoding in encryptString, or the decrypted bytes
            ' would become the wrong characters.
            Return Encoding.Unicode.GetString(outputStream.ToArray)
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Text is encoded as UTF-16, so "A" is 2 bytes, padded to one 16-byte block, which Base64
    ''' turns into 24 characters ending in "==".
    ''' </summary>
    Public Function encryptString(ByVal plaintext As String) As String

        Try
            log.Debug("Entering encryptString")
            Dim rijndaelCipher As Rijndael = Rijndael.Create
            log.Debug("created rij")
            Dim plainbytes() As Byte = Encoding.Unicode.GetBytes(plaintext)
            Dim outputStream As New MemoryStream
            Dim cs As CryptoStream = New CryptoStream(outputStream, rijndaelCipher.CreateEncryptor(getRijndaelKey, byteIV), CryptoStreamMode.Write)
            log.Debug("created encrypted stream")
            cs.Write(plainbytes, 0, plainbytes.Length)
            cs.FlushFinalBlock()
            log.Debug("about to convert to base64string and return")
            Return Convert.ToBase64String(outputStream.ToArray)
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads the whole file into memory and hands the bytes to decompressBytes, so its fallback for
    ''' unreadable gzip data applies here too; a file that can't be opened gives Nothing.
    ''' </summary>
    Public Function decompressFile(ByVal pathToCompressedFile As String) As Byte()
        Try

            Dim fstr As FileStream = New FileStream(pathToCompressedFile, FileMode.Open)
            Dim buffer As Byte() = New Byte(2048) {}
            Dim length As Integer = 0
            Dim ms As New MemoryStream
            Do
                length = fstr.Read(buffer, 0, buffer.Length)
                If length > 0 Then ms.Write(buffer, 0, length) Else Exit Do
            Loop
            fstr.Close()
            Dim zippedBytes() As Byte = ms.ToArray
            Return Me.decompressBytes(zippedBytes)
        Catch ex As Exception
            log.Error("could not decompress file!" & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' zippedBytes is ByRef but only read, so the caller's array is left as it was.
    ''' </summary>
    Public Function decompressBytes(ByRef zippedBytes() As Byte) As Byte()
        Try

            Dim zippedInputMemoryStream As MemoryStream = New MemoryStream()
            zippedInputMemoryStream.Write(zippedBytes, 0, zippedBytes.Length)

            ' Without this rewind, GZipInputStream would start at the end of the written data and
            ' read nothing.
            zippedInputMemoryStream.Seek(0, SeekOrigin.Begin)

            Dim gzs As GZipInputStream = New GZipInputStream(zippedInputMemoryStream)

            Dim decompressedmemoryStream As MemoryStream = New MemoryStream()

            Dim bufferLen As Integer = 2048
            Dim buffer(bufferLen) As Byte
            Dim count As Integer = 0
            Try
                Do
                    count = gzs.Read(buffer, 0, bufferLen)
                    If count > 0 Then decompressedmemoryStream.Write(buffer, 0, count) Else Exit Do
                Loop
            Catch ex As Exception
                ' Note: bytes that can't be read to their end as gzip come back unchanged
                log.Info(ex.Message)
                ' SetLength(0) throws away output decompressed before the failure, so the fallback
                ' holds only the input bytes, not a mix of both.
                decompressedmemoryStream.SetLength(0)
                zippedInputMemoryStream.Seek(0, SeekOrigin.Begin)
                decompressedmemoryStream.Write(zippedInputMemoryStream.ToArray, 0, zippedInputMemoryStream.ToArray.Length)
                decompressedmemoryStream.Seek(0, SeekOrigin.Begin)
            End Try
            gzs.Close()

            decompressedmemoryStream.Seek(0, SeekOrigin.Begin)
            Return decompressedmemoryStream.ToArray
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Reads the whole file and gzips it with compressBytes; decompressFile reverses the result.
    ''' </summary>
    Public Function compressFile(ByVal pathToUncompressedFile As String) As Byte()
        Try

            Dim fstr As FileStream = New FileStream(pathToUncompressedFile, FileMode.Open)
            Dim buffer As Byte() = New Byte(2048) {}
            Dim length As Integer = 0
            Dim ms As New MemoryStream
            Do
                length = fstr.Read(buffer, 0, buffer.Length)
                If length > 0 Then ms.Write(buffer, 0, length) Else Exit Do
            Loop
            fstr.Close()
            Dim uncompressed() As Byte = ms.ToArray
            Return compressBytes(uncompressed)
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function compressBytes(ByVal unzippedBytes() As Byte) As Byte()
        Try

            'create compressed stream'
            Dim unzippedInputMemoryStream As MemoryStream = New MemoryStream()
            unzippedInputMemoryStream.Write(unzippedBytes, 0, unzippedBytes.Length)

            Dim zippedOutputMemoryStream As MemoryStream = New MemoryStream()
            Dim zippedStream As New GZipOutputStream(zippedOutputMemoryStream)
            Dim tmpBytes() As Byte = unzippedInputMemoryStream.ToArray
            zippedStream.Write(tmpBytes, 0, tmpBytes.Length)
            zippedStream.Flush()
            ' Close finishes the gzip data, writing the final block and trailer, so the output
            ' must be read after it. MemoryStream.ToArray still works once the stream is closed.
            zippedStream.Close()
            unzippedInputMemoryStream.Close()

            Dim zippedbytes() As Byte = zippedOutputMemoryStream.ToArray
            zippedOutputMemoryStream.Close()
            'close compressed stream'
            Return zippedbytes
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Flips each character code by 128: codes below 128 gain 128, and higher codes lose 128. So
    ''' "A" (65) becomes Chr(193), and a second call turns it back into "A". An empty string comes
    ''' back unchanged.
    ''' </summary>
    Public Function SimpleCrypt(ByVal strText As String) As String
        Try

            Dim i As Integer
            Dim iChar As String

            For i = 1 To Len(strText)
                If Asc(Mid(strText, i, 1)) < 128 Then
                    iChar = Asc(Mid(strText, i, 1)) + 128
                ElseIf Asc(Mid(strText, i, 1)) >= 128 Then
                    iChar = Asc(Mid(strText, i, 1)) - 128
                End If
                ' The Mid statement replaces one character of the local strText, which was passed
                ' ByVal, so the caller's variable is not changed.
                Mid(strText, i, 1) = Chr(iChar)
            Next

            Return strText
        Catch ex As Exception
            log.Info(ex.Message)
            Return Nothing
        End Try
    End Function


End Class
