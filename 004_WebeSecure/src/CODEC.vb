' Encrypts and decrypts text with DES, turning UTF-8 text into Base64 ciphertext and back. Three
' matching pairs each use their own fixed key string with one shared fixed IV, so text must be
' decrypted by the same pair that encrypted it. Encrypt2 and Decrypt2 take the key from the caller
' instead. EncWrite and EncRead wrap EncryptString and DecryptString to store ciphertext in a file
' and read it back. Each call builds its own provider and streams, and the class keeps no shared
' state.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Public Class CODEC
    ' Encrypt String
    Public Shared Function EncryptString(ByVal strText As String) As String
        Dim strEncrKey As String = "STRING_KEY_PLACEHOLDER"
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Try
            ' Left takes the first eight characters; DES needs an eight-byte key, so those
            ' characters must each be one byte in UTF-8.
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))
            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock writes the last padded block; without it a trailing partial block
            ' would be missing from the stream. With the provider's default PKCS7 padding, 5 input
            ' bytes become 8 cipher bytes (12 Base64 characters), and 8 input bytes become 16 (24
            ' characters), because a full block of padding is added.
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray)
        Catch ex As Exception
            ' On any exception, the message text is returned in place of ciphertext.
            Return ex.Message
        End Try
    End Function
    ' Decrypt String
    Public Shared Function DecryptString(ByVal strText As String) As String
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim strEncrKey As String = "STRING_KEY_PLACEHOLDER"
        ' This line is outside the Try, so a Nothing input throws here and reaches the caller
        ' instead of being caught.
        Dim inputByteArray(strText.Length) As Byte
        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))
            Dim des As New DESCryptoServiceProvider()
            ' Text that is not Base64 raises FormatException, and a wrong key or bad padding
            ' raises an exception at FlushFinalBlock. Both go to the Catch, which returns the
            ' message text.
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim textEncoding As Encoding = Encoding.UTF8
            Return textEncoding.GetString(ms.ToArray)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    'Encrypt and Write
    Public Shared Sub EncWrite(ByVal Filepath As String, ByVal STR As String)
        Dim EncryptedSTR As String = EncryptString(STR)
        ' This StreamWriter constructor overwrites any existing file and writes UTF-8.
        Dim Writer As StreamWriter = New StreamWriter(Filepath)
        Writer.Write(EncryptedSTR)
        Writer.Flush()
        Writer.Close()
    End Sub
    'Read and Decrypt
    Public Shared Function EncRead(ByVal FilePath As String) As String
        Dim Reader As StreamReader = File.OpenText(FilePath)
        Dim temp As String = ""
        ' Peek returns -1 on an empty file, so temp stays empty. Otherwise ReadToEnd consumes
        ' everything, so the loop body runs at most once.
        While Not Reader.Peek = -1
            temp = Reader.ReadToEnd
        End While
        Reader.Close()
        ' The whole file content, which is the Base64 written by EncWrite, goes to DecryptString.
        Return DecryptString(temp)
    End Function
    ' Encrypt User Default USB Password.
    Public Shared Function EncryptKEY(ByVal strText As String) As String
        ' Uses a different key string from EncryptString, so its output decrypts only with
        ' DecryptKEY.
        Dim strEncrKey As String = "DEVICE_KEY_PLACEHOLDER"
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
    ' Decrypt Password from USB
    Public Shared Function DecryptKEY(ByVal strText As String) As String
        Dim strEncrKey As String = "DEVICE_KEY_PLACEHOLDER"
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray(strText.Length) As Byte
        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))
            Dim des As New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim textEncoding As Encoding = Encoding.UTF8
            Return textEncoding.GetString(ms.ToArray)
        Catch ex As Exception
            ' A failure here yields an empty string, unlike DecryptString, which returns the
            ' exception message.
            Return ""
        End Try
    End Function
    ' Encrypt Login Password
    Public Shared Function EncryptLoginPass(ByVal strText As String) As String
        ' Has its own key string, pairing only with DecryptLoginPass.
        Dim strEncrKey As String = "LOGIN_KEY_PLACEHOLDER"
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
    ' Decrypt Login password
    Public Shared Function DecryptLoginPass(ByVal strText As String) As String
        Dim strEncrKey As String = "LOGIN_KEY_PLACEHOLDER"
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray(strText.Length) As Byte
        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))
            Dim des As New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim textEncoding As Encoding = Encoding.UTF8
            Return textEncoding.GetString(ms.ToArray)
        Catch ex As Exception
            ' As in DecryptKEY, any failure returns an empty string.
            Return ""
        End Try
    End Function
    'for recurity key encryption
    Public Shared Function Encrypt2(ByVal strText As String, ByVal strEncrKey As String) As String
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34}
        Try
            ' Only the first two characters of the caller's key are used. Left returns the whole
            ' string if it is shorter.
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 2))
            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray)
        Catch ex As Exception
            ' Exceptions return their message text, as in EncryptString.
            Return ex.Message
        End Try
    End Function
    'for recurity key decryption
    Public Shared Function Decrypt2(ByVal strText As String, ByVal sDecrKey As String) As String
        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34}
        Dim inputByteArray(strText.Length) As Byte
        Try
            ' The key is cut to two characters, exactly as in Encrypt2.
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(sDecrKey, 2))
            Dim des As New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim textEncoding As Encoding = Encoding.UTF8
            Return textEncoding.GetString(ms.ToArray)
        Catch ex As Exception
            ' Exceptions return their message text, as in DecryptString.
            Return ex.Message
        End Try
    End Function
End Class
