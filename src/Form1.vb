Imports System.Windows.Forms
Imports System.Data
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' Turns the text typed into the first box into a Base64 DES ciphertext and a Base64 SHA-256 hash,
''' and shows them in the second and third boxes. EncryptText and DecryptText pass one fixed key to
''' private workers that share one fixed IV, so the two round-trip. Each button copies one result to
''' the clipboard and closes the form.
''' </summary>
Public Class Form1

    'Encrypting a string
    Public Shared Function EncryptText(ByVal strText As String) As String
        Return Encrypt(strText, "CHANGEME")
    End Function

    'Decrypting an encrypted string
    Public Shared Function DecryptText(ByVal strText As String) As String
        Return Decrypt(strText, "CHANGEME")
    End Function
    'Encryption function
    Private Shared Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

        Try

            ' Only the first 8 characters of the key are used; a shorter key throws here, and the
            ' function returns an empty string.
            byKey = System.Text.Encoding.UTF8.GetBytes(strEncrKey.Substring(0, 8))
            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' Flushing pads the last block, so the output fills whole 8-byte blocks: a 5-byte
            ' input becomes 8 bytes, which Base64 renders as 12 characters.
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray())

        Catch ex As Exception
            ' Even empty input encrypts to one padded block, so an empty result here means
            ' failure.
            Return ""
        End Try
    End Function

    'Decryption function
    Private Shared Function Decrypt(ByVal strText As String, ByVal sDecrKey As String) As String
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray(strText.Length) As Byte

        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(sDecrKey.Substring(0, 8))
            Dim des As New DESCryptoServiceProvider()
            ' Bad Base64, a wrong key or bad padding throws and is caught below, returning an
            ' empty string, the same value an empty plaintext decrypts to.
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return Encoding.UTF8.GetString(ms.ToArray())
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Shared Function HashPassword(ByVal password As String) As String
        Dim strHash As String = String.Empty
        Dim sha256Hasher As SHA256Managed = Nothing
        Dim buffer As Byte() = Nothing
        Dim hashValue As Byte() = Nothing

        Try
            ' Encoding.Unicode yields UTF-16 bytes, so the hash differs from one over UTF-8; the
            ' 32-byte digest becomes 44 Base64 characters.
            buffer = Encoding.Unicode.GetBytes(password)
            sha256Hasher = New SHA256Managed()
            sha256Hasher.Initialize()
            hashValue = sha256Hasher.ComputeHash(buffer)
            strHash = Convert.ToBase64String(hashValue)

        Finally
            If (sha256Hasher IsNot Nothing) Then
                sha256Hasher.Clear()
                sha256Hasher = Nothing
            End If
        End Try
        Return strHash
    End Function

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Runs on every edit, so both outputs track the current input.
        TextBox2.Text = EncryptText(TextBox1.Text)
        TextBox3.Text = HashPassword(TextBox1.Text)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Clipboard.SetText rejects an empty string, so that case clears the clipboard instead.
        If TextBox2.Text = "" Then Clipboard.Clear() Else Clipboard.SetText(TextBox2.Text)
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If TextBox3.Text = "" Then Clipboard.Clear() Else Clipboard.SetText(TextBox3.Text)
        Me.Close()
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
