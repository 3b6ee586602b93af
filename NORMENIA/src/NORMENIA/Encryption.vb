Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Support


Namespace NORMENIA
''' <summary>
''' Encodes and decodes strings with TripleDES
''' </summary>
Public Class Encryption
    ''' <summary>
    ''' Derives a TripleDES key from a passphrase and converts Unicode strings to Base64 ciphertext
    ''' and back. The constructor sets Key and IV on the shared provider, and both methods then
    ''' build a transform from it and write through a CryptoStream into a MemoryStream.
    ''' </summary>
    Private _tripleDes As TripleDESCryptoServiceProvider

    Public Sub New(ByVal key As String)
        _tripleDes = New TripleDESCryptoServiceProvider()
        ' KeySize defaults to 192 bits, so 24 bytes are asked for, and the 20-byte SHA-1 hash gets
        ' 4 zero bytes appended.
        _tripleDes.Key = TruncateHash(key, _tripleDes.KeySize \ 8)
        ' The IV ignores the key, so every instance gets the same 8 bytes.
        _tripleDes.IV = TruncateHash("", _tripleDes.BlockSize \ 8)
    End Sub

    ' hashes the key and cuts the hash to the given length
    Private Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()
        Dim sha1 As SHA1CryptoServiceProvider = New SHA1CryptoServiceProvider()
        Dim keyBytes As Byte() = Encoding.Unicode.GetBytes(key)
        Dim hash As Byte() = sha1.ComputeHash(keyBytes)
        ' Shortens or zero-pads to exactly length bytes.
        ReDim Preserve hash(length - 1)
        Return hash
    End Function

    Public Function EncodeString(ByVal textToEncode As String) As String
        Dim plainBytes As Byte() = Encoding.Unicode.GetBytes(textToEncode)
        Dim outputStream As MemoryStream = New MemoryStream()
        Dim encodeStream As CryptoStream = New CryptoStream(outputStream, _tripleDes.CreateEncryptor(), CryptoStreamMode.Write)
        encodeStream.Write(plainBytes, 0, plainBytes.Length)
        ' Writes the padded last block, which would otherwise be missing.
        encodeStream.FlushFinalBlock()
        Return Convert.ToBase64String(outputStream.ToArray())
    End Function

    Public Function DecodeString(ByVal textToDecode As String) As String
        Dim encodedBytes As Byte() = Convert.FromBase64String(textToDecode)
        Dim outputStream As MemoryStream = New MemoryStream()
        Dim decodeStream As CryptoStream = New CryptoStream(outputStream, _tripleDes.CreateDecryptor(), CryptoStreamMode.Write)
        decodeStream.Write(encodedBytes, 0, encodedBytes.Length)
        ' Input from a different key or with damaged bytes usually throws CryptographicException
        ' here.
        decodeStream.FlushFinalBlock()
        ' Deletes every occurrence of the resource string from the result.
        Return Encoding.Unicode.GetString(outputStream.ToArray()).Replace(ResourceStrings.GetString(74920), "")
    End Function
End Class
End Namespace
