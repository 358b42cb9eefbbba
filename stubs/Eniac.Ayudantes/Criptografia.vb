''' <summary>
''' Stand-in for Eniac.Ayudantes.Criptografia (the maker's library is not served): AES-128-CBC with
''' the MD5 hash of the key text as key, an IV of 16 zero bytes and PKCS7 padding; the encrypted
''' text is Base64. The README shows how to encrypt a value with openssl.
''' </summary>
Public Class Criptografia
    Public Function DecryptString128Bit(ByVal texto As String, ByVal clave As String) As String
        Using cifrador As Aes = Aes.Create()
            cifrador.Key = MD5.HashData(Text.Encoding.UTF8.GetBytes(clave))
            Dim datos As Byte() = cifrador.DecryptCbc(Convert.FromBase64String(texto), New Byte(15) {})
            Return Text.Encoding.UTF8.GetString(datos)
        End Using
    End Function
End Class
