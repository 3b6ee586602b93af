Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace NORMENIA
Public Class DESEncryption
    ''' <summary>
    ''' Both methods derive the DES key from this value identically, so they round-trip only with
    ''' each other.
    ''' </summary>
    Private Shared ReadOnly SecretKey As [String] = "allowal"

    Public Shared Function EncryptString(plainText As [String]) As [String]
        ' Null or empty input yields an empty string, which DecryptString likewise maps back to
        ' empty.
        If plainText Is Nothing OrElse plainText.Length <= 0 Then
            Return ""
        End If

        Using des As [DES] = [DES].Create()
            des.Key = Encoding.UTF8.GetBytes(SecretKey).Take(8).ToArray()
            des.Mode = CipherMode.ECB
            Dim desencrypt As ICryptoTransform = des.CreateEncryptor()
            Using ms As New MemoryStream()
                Using cryptostream As New CryptoStream(ms, desencrypt, CryptoStreamMode.Write)
                    Using sw As New StreamWriter(cryptostream)
                        sw.Write(plainText)
                    End Using
                    ' The writer's disposal above closes the crypto stream, flushing the final
                    ' padded block into ms; ToArray still reads a closed MemoryStream.
                    Return Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
        End Using

    End Function

    Public Shared Function DecryptString(cipherText As [String]) As [String]
        If String.IsNullOrEmpty(cipherText) Then
            Return ""
        End If

        Dim _key As Byte() = Encoding.UTF8.GetBytes(SecretKey).Take(8).ToArray()
        ' Invalid Base64 input makes Convert.FromBase64String throw a FormatException before any
        ' decryption starts.
        Dim buffer As Byte() = Convert.FromBase64String(cipherText)

        Using des As [DES] = [DES].Create()
            des.Key = _key
            des.Mode = CipherMode.ECB
            Dim decryptor As ICryptoTransform = des.CreateDecryptor()
            Using ms As New MemoryStream(buffer)
                Using cryptostream As New CryptoStream(ms, decryptor, CryptoStreamMode.Read)
                    Using sr As New StreamReader(cryptostream)
                        ' Reads the decrypted bytes back as text; StreamReader's default UTF-8
                        ' decoding matches the StreamWriter default used on the encrypt side.
                        Return sr.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
    End Function
End Class
End Namespace
