Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Public Class Security

    ''' <summary>
    ''' Only the first 8 characters are used, and as UTF-8 they must give exactly 8 bytes, the DES
    ''' key size.
    ''' </summary>
    Protected key As String = "YOUR_KEY"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' encryptString and decryptString round-trip only when both use the same key field.
    ''' </summary>
    Public Function encryptString(ByVal strtext As String) As String
        Return Encrypt(strtext, key)
    End Function

    Public Function decryptString(ByVal strtext As String) As String
        Return Decrypt(strtext, key)
    End Function
    Private Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String
        Dim byKey() As Byte = {}

        ' Fixed IV, identical to the one in Decrypt; the two must match for decryption to succeed.
        Dim IV As Byte() = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

        ' Any failure, including a wrongly sized key, returns the exception message in place of
        ' ciphertext instead of throwing.
        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(Strings.Left(strEncrKey, 8))

            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' Writes the final padded block; without it ms would lack the last block.
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray)

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Private Function Decrypt(ByVal strText As String, ByVal sDecrKey As String) As String
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray(strText.Length) As Byte

        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(Strings.Left(sDecrKey, 8))

            Dim des As New DESCryptoServiceProvider()
            ' Input must be Base64 as produced by Encrypt; anything else fails and yields the
            ' error message.
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)

            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()

            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            ' UTF-8 here mirrors the encoding Encrypt used on the plaintext.
            Return encoding.GetString(ms.ToArray)

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Class
