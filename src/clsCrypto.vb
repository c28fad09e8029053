Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Decrypts the encrypted fields of a "myCodes lite" export (cls_ImEx).
''' Format of one field: the text of the XML element is Base64 (so it survives any text encoding) of
'''   salt (16 bytes) | IV (16 bytes) | ciphertext | MAC (32 bytes)
''' where key material = Rfc2898DeriveBytes(password, salt, 10000 iterations, HMAC-SHA1) 64 bytes:
''' bytes 0-31 the AES-256 key, bytes 32-63 the MAC key; ciphertext = AES-256-CBC with PKCS7
''' padding of the UTF-8 bytes of the plain text; MAC = HMAC-SHA256(MAC key, salt | IV |
''' ciphertext). A wrong password (or damaged data) fails the MAC check and throws.
''' </summary>
Public Class clsCrypto

#Region "Vars"

    Private Const SALTSIZE As Integer = 16
    Private Const IVSIZE As Integer = 16
    Private Const MACSIZE As Integer = 32
    Private Const KEYSIZE As Integer = 32
    Private Const ITERATIONS As Integer = 10000

#End Region

#Region "Methods"

    ''' <summary>
    ''' Data holds the Base64 text as bytes; returns the plain text bytes (UTF-8). Throws a
    ''' CryptographicException for a wrong password, a FormatException for text that is no Base64.
    ''' </summary>
    Public Shared Function Decrypt(ByVal Password As String, ByVal Data As Byte()) As Byte()
        Dim baData() As Byte = Convert.FromBase64String(Encoding.ASCII.GetString(Data).Trim)
        If baData.Length < SALTSIZE + IVSIZE + 16 + MACSIZE Then Throw New CryptographicException("Data too short.")

        Dim baSalt(SALTSIZE - 1) As Byte
        Dim baIV(IVSIZE - 1) As Byte
        Dim iCipherLength As Integer = baData.Length - SALTSIZE - IVSIZE - MACSIZE
        Array.Copy(baData, 0, baSalt, 0, SALTSIZE)
        Array.Copy(baData, SALTSIZE, baIV, 0, IVSIZE)

        ' Keys from the password
        Dim kdfKeys As New Rfc2898DeriveBytes(Password, baSalt, ITERATIONS)
        Dim baKey() As Byte = kdfKeys.GetBytes(KEYSIZE)
        Dim baMACKey() As Byte = kdfKeys.GetBytes(KEYSIZE)

        ' Check the MAC over salt, IV and ciphertext (every byte compared, so the time tells nothing)
        Dim hmacCheck As New HMACSHA256(baMACKey)
        Dim baMAC() As Byte = hmacCheck.ComputeHash(baData, 0, SALTSIZE + IVSIZE + iCipherLength)
        hmacCheck.Clear()
        Dim iDiff As Integer = 0
        For i As Integer = 0 To MACSIZE - 1
            iDiff = iDiff Or (baMAC(i) Xor baData(SALTSIZE + IVSIZE + iCipherLength + i))
        Next
        If iDiff <> 0 Then Throw New CryptographicException("Wrong password or damaged data.")

        ' Decrypt
        Dim aesCipher As New RijndaelManaged
        aesCipher.Mode = CipherMode.CBC
        aesCipher.Padding = PaddingMode.PKCS7
        aesCipher.KeySize = KEYSIZE * 8
        aesCipher.BlockSize = IVSIZE * 8
        aesCipher.Key = baKey
        aesCipher.IV = baIV
        Dim ctDecryptor As ICryptoTransform = aesCipher.CreateDecryptor()
        Dim baPlain() As Byte = ctDecryptor.TransformFinalBlock(baData, SALTSIZE + IVSIZE, iCipherLength)
        ctDecryptor.Dispose()
        aesCipher.Clear()

        Return baPlain
    End Function

#End Region

End Class
