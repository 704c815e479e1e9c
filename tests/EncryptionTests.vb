''' <summary>
''' Tests for the Encryption class: file encryption with a key derived from the volume serial and a
''' sku, the overloads that decrypt to bytes or streams, string encryption to Base64, gzip
''' compression, SimpleCrypt, and the cases that return Nothing. Each test writes its input to a
''' temporary file with FileWith and checks that a round trip restores the plain bytes. One
''' Encryption instance, a fixed plaintext and a 32-byte key are shared by every test in the class.
''' </summary>
Public Class EncryptionTests

    Private ReadOnly encryption As New Encryption
    Private ReadOnly plain As Byte() = System.Text.Encoding.UTF8.GetBytes("A text that only this machine may read.")
    ''' <summary>
    ''' Thirty-two bytes, 1 to 32, which matches the length of the keys getRijndaelKey produces.
    ''' </summary>
    Private ReadOnly givenKey As Byte() = Enumerable.Range(1, 32).Select(Function(i) CByte(i)).ToArray()

    ''' <summary>
    ''' GetTempFileName creates an empty file, which WriteAllBytes then overwrites with the given
    ''' bytes.
    ''' </summary>
    Private Shared Function FileWith(ByVal bytes As Byte()) As String
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllBytes(path, bytes)
        Return path
    End Function

    <Fact>
    Public Sub EncryptFileUsesTheMachineKeyOfTheSku()
        Dim path As String = FileWith(plain)
        ' The path overload must equal the explicit-key overload with getRijndaelKey(sku), so the
        ' output is deterministic: the same key and input give the same bytes.
        Assert.Equal(encryption.encryptFile(Encryption.getRijndaelKey("sku1"), plain), encryption.encryptFile(path, "sku1"))
        ' Leaving out the sku encrypts with the key for an empty sku.
        Assert.Equal(encryption.encryptFile(Encryption.getRijndaelKey(""), plain), encryption.encryptFile(path))
        Assert.NotEqual(plain, encryption.encryptFile(path))
    End Sub

    <Fact>
    Public Sub FileEncryptedForThisMachineDecryptsEachWay()
        Dim withSku As String = FileWith(encryption.encryptFile(FileWith(plain), "sku1"))
        Dim withoutSku As String = FileWith(encryption.encryptFile(FileWith(plain)))
        Assert.Equal(plain, encryption.getDecryptedBytes(withSku, "sku1"))
        Assert.Equal(plain, encryption.getDecryptedBytes(withoutSku))
        ' decryptfiles returns a Stream; here it is a MemoryStream that holds the whole plaintext.
        Assert.Equal(plain, DirectCast(encryption.decryptfiles(withSku, "sku1"), MemoryStream).ToArray())
        Assert.Equal(plain, DirectCast(encryption.decryptfiles(withoutSku), MemoryStream).ToArray())
    End Sub

    <Fact>
    Public Sub GivenKeyEncryptsAndDecrypts()
        Dim path As String = FileWith(encryption.encryptFile(givenKey, plain))
        Assert.Equal(plain, encryption.getDecryptedBytes(path, givenKey))
        Assert.Equal(plain, DirectCast(encryption.decryptfiles(File.OpenRead(path), givenKey), MemoryStream).ToArray())
        Dim machinePath As String = FileWith(encryption.encryptFile(FileWith(plain)))
        ' Passing Nothing as the key makes decryptfiles use the machine key; this file was
        ' encrypted without a sku.
        Assert.Equal(plain, DirectCast(encryption.decryptfiles(File.OpenRead(machinePath), Nothing), MemoryStream).ToArray())
    End Sub

    <Fact>
    Public Sub CommandSetsDecryptWithTheLicenseServerKey()
        Dim path As String = FileWith(encryption.encryptFile(New Byte(31) {}, plain))
        Assert.Equal(plain, encryption.decryptLicenseServerCommandSet(path))
        Assert.Equal(plain, encryption.decryptDemoCommandSet(path))
    End Sub

    <Fact>
    Public Sub MachineKeyIsTheMd5OfTheVolumeSerialAndSku()
        Dim md5Hash As Byte() = Security.Cryptography.MD5.Create().ComputeHash(
            System.Text.Encoding.UTF8.GetBytes(New Volume.GetVol().GetVolumeSerial("c") & "sku1"))
        ' The MD5 hash is 16 bytes, and the key is that hash written twice: 16 + 16 = 32 bytes.
        Assert.Equal(md5Hash.Concat(md5Hash), Encryption.getRijndaelKey("sku1"))
        Assert.Equal(Encryption.getRijndaelKey(""), Encryption.getRijndaelKey())
        Assert.NotEqual(Encryption.getRijndaelKey("sku2"), Encryption.getRijndaelKey("sku1"))
    End Sub

    <Fact>
    Public Sub StringEncryptsToBase64AndBack()
        Dim encrypted As String = encryption.encryptString("Grüße, machine")
        ' The Base64 text decodes to whole 16-byte blocks, which is the block size of the cipher.
        Assert.Equal(0, Convert.FromBase64String(encrypted).Length Mod 16)
        Assert.Equal("Grüße, machine", encryption.decryptString(encrypted))
    End Sub

    <Fact>
    Public Sub GzipCompressesAndDecompresses()
        Dim path As String = FileWith(plain)
        Dim compressed As Byte() = encryption.compressFile(path)
        ' 1F 8B are the two magic bytes that open every gzip stream.
        Assert.Equal(New Byte() {&H1F, &H8B}, compressed.Take(2))
        ' Compressing the file and compressing its bytes must give identical output.
        Assert.Equal(compressed, encryption.compressBytes(plain))
        Assert.Equal(plain, encryption.decompressBytes(compressed))
        Assert.Equal(plain, encryption.decompressFile(FileWith(compressed)))
    End Sub

    <Fact>
    Public Sub SimpleCryptMovesEachCharacterAcross128()
        Dim once As String = encryption.SimpleCrypt("Hello")
        ' 'H' is 72, so the first character must be 200.
        Assert.Equal(Asc("H"c) + 128, Asc(once(0)))
        Assert.Equal("Hello", encryption.SimpleCrypt(once))
    End Sub

    <Fact>
    Public Sub WrongKeyOrMissingFileGivesNothing()
        ' The memory appender captures log events so the test can check the message logged for a
        ' wrong key.
        Dim logged As New log4net.Appender.MemoryAppender
        log4net.Config.BasicConfigurator.Configure(logged)
        Dim path As String = FileWith(encryption.encryptFile(givenKey, plain))
        Dim otherKey As Byte() = givenKey.Reverse().ToArray()
        Assert.Null(encryption.getDecryptedBytes(path, otherKey))
        Assert.Contains(logged.GetEvents(), Function(e) e.RenderedMessage.Contains("not created for your machine"))
        Assert.Null(encryption.decryptfiles(File.OpenRead(path), otherKey))
        Assert.Null(encryption.decryptLicenseServerCommandSet(path))
        Dim missing As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        ' A missing file makes each of these methods return Nothing instead of throwing.
        Assert.Null(encryption.encryptFile(missing, "sku1"))
        Assert.Null(encryption.getDecryptedBytes(missing, "sku1"))
        Assert.Null(encryption.compressFile(missing))
        Assert.Null(encryption.decompressFile(missing))
    End Sub

    <Fact>
    Public Sub BytesThatAreNotGzipComeBackUnchanged()
        Assert.Equal(plain, encryption.decompressBytes(plain))
        ' i*i Mod 251 gives 5000 bytes between 0 and 250. Dropping the last 8 bytes removes the
        ' gzip trailer (CRC32 and length), so the stream is incomplete and decompressBytes must
        ' return its input unchanged.
        Dim compressed As Byte() = encryption.compressBytes(Enumerable.Range(0, 5000).Select(Function(i) CByte(i * i Mod 251)).ToArray())
        Dim truncated As Byte() = compressed.Take(compressed.Length - 8).ToArray()
        Assert.Equal(truncated, encryption.decompressBytes(truncated))
    End Sub

End Class
