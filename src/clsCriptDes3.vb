Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' TripleDES 暗号化／復号化
''' </summary>
Public Class clsCriptDes3

    ''' <summary>
    ''' Encrypts str into Base64 text, or decrypts such text back. The key is three DES keys, one
    ''' made from each part (the first 8 bytes of its MD5); a random IV leads the ciphertext.
    ''' </summary>
    ''' <param name="str">[I/ ]文字列</param>
    ''' <param name="enc">[I/ ]True=暗号化、False=復号化</param>
    Public Shared Function CryptDes3Strs(ByVal str As String, ByVal enc As Boolean, ByVal key1 As String, ByVal key2 As String, ByVal key3 As String) As String
        Using des As New TripleDESCryptoServiceProvider, md5 As MD5 = MD5.Create()
            Dim key As New List(Of Byte)
            For Each part As String In New String() {key1, key2, key3}
                key.AddRange(md5.ComputeHash(Encoding.UTF8.GetBytes(part)).Take(8))
            Next
            des.Key = key.ToArray()
            If enc Then
                Dim data As Byte() = Encoding.UTF8.GetBytes(str)
                Return Convert.ToBase64String(des.IV.Concat(des.CreateEncryptor().TransformFinalBlock(data, 0, data.Length)).ToArray())
            Else
                Dim data As Byte() = Convert.FromBase64String(str)
                des.IV = data.Take(8).ToArray()
                Return Encoding.UTF8.GetString(des.CreateDecryptor().TransformFinalBlock(data, 8, data.Length - 8))
            End If
        End Using
    End Function

End Class
