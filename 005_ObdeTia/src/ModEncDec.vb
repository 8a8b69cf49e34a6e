Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts and decrypts whole files, streaming 1024-byte chunks through a CryptoStream. Two pairs
''' exist. AesEncryptFile and AesDecryptFile use AES with 128-bit settings and are reached through
''' AesEncode and AesDecode. EncryptFile and DecryptFile use RijndaelManaged with a 128-bit block.
''' Every routine takes its key and IV as UTF-8 bytes of getKey and getIV, so output only decrypts
''' with those same strings, CBC and PKCS7 padding. testEncDec runs one round trip over fixed paths.
''' </summary>
Module ModEncDec

    ''' <summary>
    ''' Encrypts one file and decrypts the result to a third path, so comparing the first and last
    ''' files checks the round trip.
    ''' </summary>
    Public Sub testEncDec()

        Dim szOrgFname As String = "E:\test\exportCIAC_Original.zip"
        Dim szEncFname As String = "E:\test\exportCIAC_EncVBnet.zip"
        Dim szDecFname As String = "E:\test\exportCIAC_DecVBnet.zip"


        Call AesEncryptFile(szOrgFname, szEncFname)
        Call AesDecryptFile(szEncFname, szDecFname)

    End Sub

    ''' <summary>
    ''' The Boolean result of the underlying function is discarded, so failures reach callers only
    ''' as exceptions.
    ''' </summary>
    Public Sub AesEncode(ByVal szOrgFname As String, ByVal szEncFname As String)
        Call AesEncryptFile(szOrgFname, szEncFname)
    End Sub

    Public Sub AesDecode(ByVal szOrgFname As String, ByVal szDecFname As String)
        Call AesDecryptFile(szOrgFname, szDecFname)
    End Sub
    ''' <summary>
    ''' Writes ciphertext to encFname, which FileMode.Create overwrites. The Key and IV setters
    ''' reject byte arrays of invalid length, so the UTF-8 form of getKey and getIV must yield valid
    ''' sizes, or an exception is raised before any file is opened.
    ''' </summary>
    Private Function AesEncryptFile(ByVal srcFname As String, ByVal encFname As String) As Boolean

        'AesCryptoServiceProviderオブジェクトを作成
        Dim aesAlg As New AesCryptoServiceProvider()

        'ブロックサイズ
        aesAlg.BlockSize = 128
        '鍵のサイズ
        aesAlg.KeySize = 128

        '初期化ベクトル(128 bit)
        aesAlg.IV = System.Text.Encoding.UTF8.GetBytes(getIV())
        '共有鍵(128 bit)
        aesAlg.Key = System.Text.Encoding.UTF8.GetBytes(getKey())

        '暗号化モード CBC
        aesAlg.Mode = CipherMode.CBC
        'パディング PKCS#7
        aesAlg.Padding = PaddingMode.PKCS7

        '書き込むファイルを開く
        Dim fsEnc As New FileStream(encFname, FileMode.Create, FileAccess.Write)

        '暗号化オブジェクトを取得
        Dim desEncrypt As ICryptoTransform = aesAlg.CreateEncryptor()
        '暗号化ストリームを作成
        Dim csEncrypt As New CryptoStream(fsEnc, desEncrypt, CryptoStreamMode.Write)

        '読み込むファイルを開く
        Dim FSt As New FileStream(srcFname, FileMode.Open, FileAccess.Read)

        ' An upper bound of 1023 gives a 1024-byte buffer; chunk size does not change the
        ' ciphertext.
        Dim buffer(1023) As Byte

        Do While True
            Dim readSize As Integer = FSt.Read(buffer, 0, buffer.Length)

            ' Read returns 0 only at end of file; a partial read is written with its real length.
            If readSize = 0 Then
                Exit Do
            End If

            csEncrypt.Write(buffer, 0, readSize)
        Loop

        '閉じる
        FSt.Close()
        ' Closing the CryptoStream writes the final padded block. It must happen before the output
        ' is used, or the last block is missing and decryption fails. It also closes fsEnc, so the
        ' later Close has no further effect.
        csEncrypt.Close()
        desEncrypt.Dispose()
        fsEnc.Close()

        Return True

    End Function

    ''' <summary>
    ''' Mirrors AesEncryptFile with identical settings. Reading through the CryptoStream strips the
    ''' padding, and a wrong key or damaged input raises a CryptographicException when the final
    ''' block is processed.
    ''' </summary>
    Private Function AesDecryptFile(ByVal srcFname As String, ByVal dstFname As String) As Boolean

        'AesCryptoServiceProviderオブジェクトを作成
        Dim aesAlg As New AesCryptoServiceProvider()

        'ブロックサイズ
        aesAlg.BlockSize = 128
        '鍵のサイズ
        aesAlg.KeySize = 128

        '初期化ベクトル(128 bit)
        aesAlg.IV = System.Text.Encoding.UTF8.GetBytes(getIV())
        '共有鍵(128 bit)
        aesAlg.Key = System.Text.Encoding.UTF8.GetBytes(getKey())

        '暗号化モード CBC
        aesAlg.Mode = CipherMode.CBC
        'パディング PKCS#7
        aesAlg.Padding = PaddingMode.PKCS7

        '読み込むファイルを開く
        Dim FSt As New FileStream(srcFname, FileMode.Open, FileAccess.Read)
        '復号化オブジェクトを取得
        Dim decryptor As ICryptoTransform = aesAlg.CreateDecryptor()

        '復号化ストリームを作成
        Dim csDecrypt As New CryptoStream(FSt, decryptor, CryptoStreamMode.Read)

        '書き込むファイルを開く
        Dim fsDec As New FileStream(dstFname, FileMode.Create, FileAccess.Write)

        Dim buffer(1023) As Byte

        Do While True
            Dim readSize As Integer = csDecrypt.Read(buffer, 0, buffer.Length)

            If readSize = 0 Then
                Exit Do
            End If

            fsDec.Write(buffer, 0, readSize)
        Loop

        '閉じる
        fsDec.Close()
        csDecrypt.Close()
        decryptor.Dispose()
        FSt.Close()


        Return True

    End Function

    Public Function EncryptFile(ByVal srcFname As String, ByVal encFname As String) As Boolean

        'RijndaelManagedオブジェクトの作成
        Dim des As New RijndaelManaged()

        '鍵のサイズ
        des.KeySize = 256
        'ブロックサイズ
        des.BlockSize = 128
        '暗号化モード CBC
        des.Mode = CipherMode.CBC
        'パディング PKCS#7
        des.Padding = PaddingMode.PKCS7

        '共有鍵の設定
        Dim key As String = getKey()

        ' Assigning Key sets the key size from the byte count, so the effective size follows the
        ' length of getKey's UTF-8 bytes, not the earlier 256.
        des.Key = System.Text.Encoding.UTF8.GetBytes(key)

        '初期化ベクトル
        Dim IV As String = getIV()

        des.IV = System.Text.Encoding.UTF8.GetBytes(IV)

        '書き込むファイルを開く
        Dim fsEnc As New FileStream(encFname, FileMode.Create, FileAccess.Write)

        '暗号化オブジェクトを取得
        Dim desEncrypt As ICryptoTransform = des.CreateEncryptor(des.Key, des.IV)
        '暗号化ストリームを作成
        Dim csEncrypt As New CryptoStream(fsEnc, desEncrypt, CryptoStreamMode.Write)

        '読み込むファイルを開く
        Dim FSt As New FileStream(srcFname, FileMode.Open, FileAccess.Read)

        Dim buffer(1023) As Byte

        Do While True
            Dim readSize As Integer = FSt.Read(buffer, 0, buffer.Length)

            If readSize = 0 Then
                Exit Do
            End If

            csEncrypt.Write(buffer, 0, readSize)
        Loop

        '閉じる
        FSt.Close()
        csEncrypt.Close()
        desEncrypt.Dispose()
        fsEnc.Close()

        Return True

    End Function

    ''' <summary>
    ''' Mode and Padding stay at the SymmetricAlgorithm defaults, CBC and PKCS7, which match what
    ''' EncryptFile sets explicitly.
    ''' </summary>
    Public Function DecryptFile(ByVal srcFname As String, ByVal dstFname As String) As Boolean

        'RijndaelManagedオブジェクトの作成
        Dim des As New RijndaelManaged()

        '鍵のサイズ
        des.KeySize = 256
        'ブロックサイズ
        des.BlockSize = 128

        '共有鍵の設定
        Dim key As String = getKey()

        des.Key = System.Text.Encoding.UTF8.GetBytes(key)

        '初期化ベクトル
        Dim IV As String = getIV()
        des.IV = System.Text.Encoding.UTF8.GetBytes(IV)

        '読み込むファイルを開く
        Dim FSt As New FileStream(srcFname, FileMode.Open, FileAccess.Read)
        '復号化オブジェクトを取得
        Dim decryptor As ICryptoTransform = des.CreateDecryptor(des.Key, des.IV)

        '復号化ストリームを作成
        Dim csDecrypt As New CryptoStream(FSt, decryptor, CryptoStreamMode.Read)

        '書き込むファイルを開く
        Dim fsDec As New FileStream(dstFname, FileMode.Create, FileAccess.Write)

        Dim buffer(1023) As Byte

        Do While True
            Dim readSize As Integer = csDecrypt.Read(buffer, 0, buffer.Length)

            If readSize = 0 Then
                Exit Do
            End If

            fsDec.Write(buffer, 0, readSize)
        Loop

        '閉じる
        fsDec.Close()
        csDecrypt.Close()
        decryptor.Dispose()
        FSt.Close()


        Return True

    End Function

    ''' <summary>
    ''' Shared by all four cipher routines. Changing it makes files written earlier undecryptable,
    ''' and the new value must still encode to a valid key length.
    ''' </summary>
    Private Function getKey() As String
        getKey = "YOUR_AES_KEY_16B"
    End Function

    ''' <summary>
    ''' Must encode to 16 bytes, matching the 128-bit block size used by every routine here.
    ''' </summary>
    Private Function getIV() As String
        getIV = "YOUR_AES_IV_16CH"
    End Function

End Module
