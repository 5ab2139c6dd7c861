Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The settings under HKCU\SOFTWARE\Rhizome\Sara\DRO hold each value as Base64 text of its UTF-8
''' text enciphered with AES-128 in CBC mode, PKCS7 padding, with the key and IV below.
''' </summary>
Public Class clsConversionCode
    Private Shared ReadOnly Key As Byte() = Encoding.ASCII.GetBytes("RhizomeSaraDRO01")
    Private Shared ReadOnly IV As Byte() = Encoding.ASCII.GetBytes("SaraFtpSettings!")

    ''' <summary>
    ''' Returns "" for an empty or absent value; raises when the text is not such cipher text.
    ''' </summary>
    Public Shared Function DecryptString(ByVal strText As String) As String
        If String.IsNullOrEmpty(strText) Then
            Return ""
        End If
        Dim bytes As Byte() = Convert.FromBase64String(strText)
        Using objAes As Aes = Aes.Create(), objDecryptor As ICryptoTransform = objAes.CreateDecryptor(Key, IV)
            Return Encoding.UTF8.GetString(objDecryptor.TransformFinalBlock(bytes, 0, bytes.Length))
        End Using
    End Function
End Class
