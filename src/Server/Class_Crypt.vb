Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' AES with one key per instance. The output is Base64, so it never holds ChrW(127), Chr(2) or
''' Chr(3); decrypting an empty or damaged text gives "".
''' </summary>
Public Class Class_Crypt
    Private ReadOnly CryptKey() As Byte
    Private ReadOnly CryptIV(15) As Byte

    Public Sub New(ByVal KeyString As String)
        Using Hash As New SHA256Managed
            CryptKey = Hash.ComputeHash(Encoding.UTF8.GetBytes(KeyString))
        End Using
        Array.Copy(CryptKey, CryptIV, 16)
    End Sub

    Public Function EncryptData(ByVal Data As String) As String
        Using Cipher As New RijndaelManaged
            Dim Buffer() As Byte = Encoding.UTF8.GetBytes(Data)
            Return Convert.ToBase64String(Cipher.CreateEncryptor(CryptKey, CryptIV).TransformFinalBlock(Buffer, 0, Buffer.Length))
        End Using
    End Function

    Public Function DecryptData(ByVal Data As String) As String
        Try
            Using Cipher As New RijndaelManaged
                Dim Buffer() As Byte = Convert.FromBase64String(Data)
                Return Encoding.UTF8.GetString(Cipher.CreateDecryptor(CryptKey, CryptIV).TransformFinalBlock(Buffer, 0, Buffer.Length))
            End Using
        Catch
            Return ""
        End Try
    End Function
End Class
