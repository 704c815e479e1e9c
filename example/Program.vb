' Does a host program's part: calls CytaFen's classes on a file.
' Usage: CytaFen.Example.exe file sku [proxy address]
Module Program

    Sub Main(ByVal args As String())
        ' Both arguments are read before any work starts, so leaving out the file or the sku
        ' throws IndexOutOfRangeException at once.
        Dim path As String = args(0)
        Dim sku As String = args(1)
        Dim encryption As New Encryption

        ' encryptFile gives Nothing instead of throwing when it cannot produce output, for example
        ' when the file does not exist. The round trip below only works because decryption derives
        ' the same key from this machine and the same sku.
        Dim encrypted As Byte() = encryption.encryptFile(path, sku)
        If encrypted Is Nothing Then
            Console.WriteLine("encryptFile gave Nothing")
        Else
            File.WriteAllBytes(path & ".encrypted", encrypted)
            Dim decrypted As Byte() = encryption.getDecryptedBytes(path & ".encrypted", sku)
            Console.WriteLine(If(decrypted Is Nothing, "getDecryptedBytes gave Nothing", "Decrypted: " & Encoding.UTF8.GetString(decrypted)))
        End If

        Dim compressed As Byte() = encryption.compressFile(path)
        ' decompressBytes on the gzip output restores the full content, so the second length
        ' printed is the file's original size.
        Console.WriteLine("Compressed length: " & compressed.Length & ", decompressed length: " & encryption.decompressBytes(compressed).Length)

        Dim firstLine As String = File.ReadLines(path).FirstOrDefault()
        Dim encryptedLine As String = encryption.encryptString(firstLine)
        Console.WriteLine("encryptString: " & encryptedLine)
        Console.WriteLine("decryptString: " & encryption.decryptString(encryptedLine))
        Dim crypted As String = encryption.SimpleCrypt(firstLine)
        Console.WriteLine("SimpleCrypt: " & crypted)
        ' SimpleCrypt shifts each character by 128, so applying it twice gives back the input,
        ' e.g. 'H' 72 becomes 200 and then 72 again.
        Console.WriteLine("SimpleCrypt again: " & encryption.SimpleCrypt(crypted))

        ' The optional third argument becomes a WebProxy; without it, Nothing is passed on to
        ' testProxySettings.
        Dim proxy As IWebProxy = If(args.Length > 2, New WebProxy(args(2)), Nothing)
        Ask("testProxySettings", Function() New Proxy().testProxySettings(proxy))
        Dim licence As New NetsimAccess.NetsimAccess
        ' The 32-byte key from this machine and sku, the same one used for the file, is what the
        ' licence calls send.
        Dim uniqueKey As Byte() = Encryption.getRijndaelKey(sku)
        Ask("isAuthorizedForContent", Function() licence.isAuthorizedForContent(Environment.UserName, "", uniqueKey, sku))
        Ask("activateProductNonBEE", Function() licence.activateProductNonBEE(Environment.UserName, "", "", uniqueKey, sku).Message)
    End Sub

    ''' <summary>
    ''' Each call is passed as a lambda so that it runs inside the Try, and a failing service call
    ''' prints its message instead of ending Main.
    ''' </summary>
    Private Sub Ask(ByVal name As String, ByVal answer As Func(Of Object))
        Try
            Console.WriteLine(name & ": " & answer().ToString())
        Catch ex As Exception
            Console.WriteLine(name & ": " & ex.Message)
        End Try
    End Sub

End Module
