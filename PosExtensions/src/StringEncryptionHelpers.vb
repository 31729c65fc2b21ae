' Encrypt and Decrypt form a pair: each derives a 32-byte AES key and then a 16-byte IV from the
' password and the same fixed salt with Rfc2898DeriveBytes, so text only round-trips with the same
' password. Plaintext travels as UTF-16 bytes and ciphertext as Base64. Failures are logged and
' returned as fixed message strings instead of exceptions.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.VisualBasic.Strings
Imports SettingsHelpers.ErrorLog

Public Class StringEncryptionHelpers
    Public Shared Function Encrypt(clearText As String, encryptionKey As String) As String
        Try
            Dim clearBytes As Byte() = Encoding.Unicode.GetBytes(clearText)
            Using encryptor As Aes = Aes.Create()
                Dim pdb As New Rfc2898DeriveBytes(encryptionKey, Encoding.UTF8.GetBytes("SALT_PLACEHOLDER"))
                ' The key must be read before the IV, with these sizes; Decrypt repeats the same
                ' order, and changing it on one side makes the other side derive different bytes.
                encryptor.Key = pdb.GetBytes(32)
                encryptor.IV = pdb.GetBytes(16)
                Using ms As New MemoryStream()
                    Using cs As New CryptoStream(ms, encryptor.CreateEncryptor(), CryptoStreamMode.Write)
                        cs.Write(clearBytes, 0, clearBytes.Length)
                        ' Closing flushes the final padded block into ms, so ms must not be read
                        ' before this.
                        cs.Close()
                    End Using
                    clearText = Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
            Return clearText
        Catch ex As Exception
            WriteErrorLog(ex)
            Return "Encryption Error"
        End Try
    End Function

    Public Shared Function Decrypt(cipherText As String, encryptionKey As String) As String
        Try
            ' Len of Nothing is 0, so Nothing is masked too; real Encrypt output is at least 24
            ' characters, because even one UTF-16 character pads to a 16-byte block.
            If Len(cipherText) < 20 OrElse cipherText = "*****" OrElse cipherText = "xxxxxxxxxxxxxxx" OrElse cipherText = "44VqxJTNZ/VxgFhm2UZ/pq6zXiqqt4481eJO1KtxTQNNxgFhm2U" Then
                Return "*****"
            End If

            ' Base64 never contains spaces, so each space is read as a lost '+'.
            cipherText = cipherText.Replace(" ", "+")
            Dim cipherBytes() As Byte = Convert.FromBase64String(cipherText)
            Using encryptor As Aes = Aes.Create()
                Dim pdb As New Rfc2898DeriveBytes(encryptionKey, Encoding.UTF8.GetBytes("SALT_PLACEHOLDER"))
                encryptor.Key = pdb.GetBytes(32)
                encryptor.IV = pdb.GetBytes(16)
                Using ms As New MemoryStream()
                    Using cs As New CryptoStream(ms, encryptor.CreateDecryptor(), CryptoStreamMode.Write)
                        cs.Write(cipherBytes, 0, cipherBytes.Length)
                        cs.Close()
                    End Using
                    cipherText = Encoding.Unicode.GetString(ms.ToArray())
                End Using
            End Using
            Return cipherText
        Catch ex As Exception
            WriteErrorLog(ex)
            Return "Decryption Error"
        End Try
    End Function

End Class
