Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Triple DES with a key derived from the shared key string; Encrypt and Decrypt derive it the same
''' way, so text encrypted by one instance can be decrypted by another, with Base64 carrying the
''' ciphertext as text.
''' </summary>
Public NotInheritable Class Crypto
    Private des As TripleDESCryptoServiceProvider
    Private hashmd5 As MD5CryptoServiceProvider
    Private Shared key As String = a.l.쯵찗

    Public Sub New()
        des = New TripleDESCryptoServiceProvider
        hashmd5 = New MD5CryptoServiceProvider
    End Sub

    Public Function MD5Hash(value As String) As Byte()
        Return hashmd5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(value))
    End Function
    Public Function Encrypt(plainText As String) As String
        If plainText.Length = 0 Then
            Return a.l.찾
        End If

        ' The MD5 digest of the key's ASCII bytes is 16 bytes, which becomes the Triple DES key.
        ' Decrypt repeats this exact derivation and mode, which is what lets it reverse Encrypt.
        des.Key = MD5Hash(key)
        des.Mode = Security.Cryptography.CipherMode.ECB

        ' UTF-8 is used here and in Decrypt; changing only one side would garble non-ASCII text on
        ' the round trip.
        Dim Buffer() As Byte = System.Text.Encoding.UTF8.GetBytes(plainText)

        Return Convert.ToBase64String(des.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
    End Function

    Public Function Decrypt(encryptedText As String) As String
        If encryptedText.Length = 0 Then
            Return a.l.찾
        End If

        Try
            des.Key = MD5Hash(key)
            des.Mode = Security.Cryptography.CipherMode.ECB

            Dim Buffer() As Byte = Convert.FromBase64String(encryptedText)

            Return System.Text.Encoding.UTF8.GetString(des.CreateDecryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))

        Catch ex As Exception
            ' Failures such as invalid Base64 or bad padding show a message box and fall through
            ' to return a.l.찾 instead of throwing to the caller.
            MsgBox(a.l.쯵챀)
        End Try

        Return a.l.찾
    End Function

    Public Function GetMD5String(input As String) As String
        Using MD5 As MD5 = MD5.Create
            Dim data As Byte() = MD5.ComputeHash(Encoding.UTF8.GetBytes(input))
            Dim sBuilder As New StringBuilder
            ' Each digest byte is formatted with a.l.쯵찢 and appended in order, so the result's
            ' length follows that format.
            For i As Integer = 0 To data.Length - 1
                sBuilder.Append(data(i).ToString(a.l.쯵찢))
            Next
            Return sBuilder.ToString
        End Using
    End Function
End Class
