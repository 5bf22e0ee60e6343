Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the SMTP password kept in the .config file: AES with the key fixed below and a new IV
''' for every Encode, stored in front of the cipher text, all as Base64 text.
''' </summary>
Public Class Crypt

    Private Shared ReadOnly mKey As Byte() = Encoding.UTF8.GetBytes("InfoIP-chiave-password-SMTP-AES!")

    '-----------------------
    'Funzione:  Cripta un testo
    'Parametri: 1) text testo in chiaro
    'Ritorna:   IV e testo cifrato in Base64
    '-----------------------
    Public Function Encode(ByVal text As String) As String
        Using aes As Aes = System.Security.Cryptography.Aes.Create()
            aes.Key = mKey
            aes.GenerateIV()
            Dim cipher As Byte() = aes.EncryptCbc(Encoding.UTF8.GetBytes(text), aes.IV)

            Return Convert.ToBase64String(aes.IV.Concat(cipher).ToArray())
        End Using
    End Function

    '-----------------------
    'Funzione:  Decripta un testo cifrato da Encode
    'Parametri: 1) text IV e testo cifrato in Base64
    'Ritorna:   il testo in chiaro
    '-----------------------
    Public Function Decode(ByVal text As String) As String
        Dim data As Byte() = Convert.FromBase64String(text)

        Using aes As Aes = System.Security.Cryptography.Aes.Create()
            aes.Key = mKey
            Return Encoding.UTF8.GetString(aes.DecryptCbc(data.Skip(16).ToArray(), data.Take(16).ToArray()))
        End Using
    End Function

End Class
