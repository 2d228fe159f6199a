Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
''' <summary>
''' The DES string and file scheme of the tray program's CODEC, keyed by the caller: the first 8
''' characters of the given key are the DES key.
''' </summary>
Public Class CODEC
    ' Encrypt String
    Public Shared Function EncryptString(ByVal strText As String, ByVal strEncrKey As String) As String
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))
            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    ' Decrypt String
    Public Shared Function DecryptString(ByVal strText As String, ByVal strEncrKey As String) As String
        Dim ok As Boolean
        Return DecryptString(strText, strEncrKey, ok)
    End Function
    ' Decrypt String; ok tells whether the text was decrypted with that key
    Private Shared Function DecryptString(ByVal strText As String, ByVal strEncrKey As String, ByRef ok As Boolean) As String
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray(strText.Length) As Byte
        ok = False
        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))
            Dim des As New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim textEncoding As Encoding = Encoding.UTF8
            ok = True
            Return textEncoding.GetString(ms.ToArray)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    'Encrypt and Write
    Public Shared Sub EncWrite(ByVal Filepath As String, ByVal STR As String, ByVal strEncrKey As String)
        Dim EncryptedSTR As String = EncryptString(STR, strEncrKey)
        Dim Writer As StreamWriter = New StreamWriter(Filepath)
        Writer.Write(EncryptedSTR)
        Writer.Flush()
        Writer.Close()
    End Sub
    'Read and Decrypt
    Public Shared Function EncRead(ByVal FilePath As String, ByVal strEncrKey As String) As String
        Return DecryptString(File.ReadAllText(FilePath), strEncrKey)
    End Function
    'Read and Decrypt; ok is False when the file is not one written with that key
    Public Shared Function EncReadVerify(ByVal FilePath As String, ByVal strEncrKey As String, ByRef ok As Boolean) As String
        ok = False
        Try
            Return DecryptString(File.ReadAllText(FilePath), strEncrKey, ok)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Class
