Imports System.Runtime.InteropServices
Imports System.Text
''' <summary>
''' https://www.vbforums.com/showthread.php?340912-Enable-amp-Disable-Startup-Manager
''' </summary>
Public Class ENC
#Region "Declarations"
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Private Declare Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Integer

    Private Declare Auto Function GetShortPathName Lib "kernel32.dll" Alias "GetShortPathName" (ByVal strLongPath As String, ByVal objStringBuilder As System.Text.StringBuilder, ByVal intBufferSize As Integer) As Integer
    Private Declare Auto Function GetLongPathName Lib "kernel32.dll" Alias "GetLongPathName" (ByVal strShortPath As String, ByVal objStringBuilder As System.Text.StringBuilder, ByVal intBufferSize As Integer) As Integer

    Public Enum DirectoryPathLength 'Invisible size limit for path : ->
        WindowsXP = 256
    End Enum


    '=======================
    Dim RC As Integer
    Dim lpSubKey As String
    Dim phkResult As Integer
    Dim lpData As String
    Dim lpcbData As Integer
    Private Const HKEY_CLASSES_ROOT = &H80000000
    Private Const REG_SZ As Short = ((1))
    Private Const ERROR_SUCCESS As Short = ((0))
    Private Const ERROR_BADDB As Short = ((1))
    Private Const ERROR_BADKEY As Short = ((2))
    Private Const ERROR_CANTOPEN As Short = ((3))
    Private Const ERROR_CANTREAD As Short = ((4))
    Private Const ERROR_CANTWRITE As Short = ((5))
    Private Const ERROR_OUTOFMEMORY As Short = ((6))
    Private Const ERROR_INVALID_PARAMETER As Short = ((7))
    Private Const ERROR_ACCESS_DENIED As Short = ((8))
    Private Const MAX_PATH As Short = ((260))
    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function RegOpenKey Lib "advapi32.dll" Alias "RegOpenKeyA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByRef phkResult As Integer) As Integer
    Private Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegDeleteKey Lib "advapi32.dll" Alias "RegDeleteKeyA" (ByVal hKey As Integer, ByVal lpSubKey As String) As Integer
    Private Declare Function RegCreateKey Lib "advapi32.dll" Alias "RegCreateKeyA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByRef phkResult As Integer) As Integer
    Private Declare Function RegSetValue Lib "advapi32.dll" Alias "RegSetValueA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
    Private Const SHCNE_ASSOCCHANGED = &H8000000
    Private Const SHCNF_IDLIST = &H0
    Private Declare Sub SHChangeNotify Lib "shell32.dll" (ByVal wEventsID As Integer, ByVal uFlags As Integer, ByVal dwItem1 As Integer, ByVal dwItem2 As Integer)
    Const SW_SHOW As Integer = 5
    Const SW_SHOWNORMAL As Integer = 1
#End Region
#Region "Procedures"
    Public Shared CurentProcess& = 0

    Public Shared Sub OpenFile(ByVal FileName As String, ByRef AppForm As Form)
        FileName = FileName.Replace("\\", "\")
        FileName = GetShortPathName(FileName)
        ShellExecute(0, Nothing, FileName, Nothing, Nothing, SW_SHOWNORMAL)
    End Sub

    Public Shared Function GetShortPathName(ByVal strPath As String, Optional ByVal enumDirectoryPathLength As DirectoryPathLength = DirectoryPathLength.WindowsXP) As String
        Dim objStringBuilder As New System.Text.StringBuilder(enumDirectoryPathLength)
        GetShortPathName(strPath, objStringBuilder, enumDirectoryPathLength)
        Return objStringBuilder.ToString
    End Function 'GetShortPathName

    Public Shared Function GetLongPathName(ByVal strPath As String, Optional ByVal enumDirectoryPathLength As DirectoryPathLength = DirectoryPathLength.WindowsXP) As String
        Return IO.Path.GetFullPath(strPath)
    End Function 'GetLongPathName

    Sub AssociateFileExtension(ByRef Extension As String, ByRef PathToExecute As String, ByRef ApplicationName As String)
        'R = Registery REG_SZ key by XPJ OR NT Registery String Value
        'R = Registery Data //Also they r the values in Data( Title ) Column of Registery Window!
        'Example1:
        'Application Path
        'C:\Program files\Your soft\File type 1\Open.exe  R = Your soft.ft1 :D
        'Icon
        'C:\Program files\Your soft\File type 1\1.ico,0   R = "C:\Program files\Your soft\File type 1\1.ico",0

        'Settings ==>
        'R = "WEB-e-TAX Encrypted File" Doesn't matter what it is! ==> default string
        'R = File type extension   #1
        'R = Application name #2
        'R = Icon path    #3
        'R = app with icon path   #4
        'R = Application path   #5

        'Example2 (#5) :
        '"""C:\Program Files\WinRAR\WinRAR.exe"" ""%1"""

        Dim LngBuffer As Integer 'just like a BYREF in register!(you can access other variables via this variable by reg functions
        Dim RC As Integer
        Dim lpSubKey As String
        Dim lpData As String
        RC = InStr(1, Extension, ".", CompareMethod.Binary)
        If RC Then
            MsgBox("Extension has . in it. Remove and try again.")
            Exit Sub
        End If

        'Step 1 - ==>
        '#1
        lpSubKey = (ApplicationName)
        '#2
        lpData = (ApplicationName)
        'Reg Create
        ' hkey_classes_root Application name
        RC = RegCreateKey(HKEY_CLASSES_ROOT, lpSubKey, LngBuffer) ' ???? this func should be used for save this app in registery
        'ph (the value would be passed to register as Byref) HandleKey result
        '(is pointer to reg position key already created in registery?)
        '1- hkey_classes_root
        '2- SubKey Name = "Name of your app"
        '3- Reg buffer
        'Label In reg key
        RC = RegSetValue(LngBuffer, "WEB-e-TAX Encrypted File", REG_SZ, lpData, Nothing)        'WIn9x Caution! #1
        'HandleKey
        'Default Value In reg key
        'Type (Value= REG_SZ (1) It is of type string ??
        '(If you are trying to do something other than store data you will need to   change the type.  A complete list of types can be found via a quick google search.))
        'Data
        'Data length

        'Step 2 - ==>
        '#1
        lpSubKey = "." & (Extension)
        '#2
        lpData = (ApplicationName)
        RC = RegCreateKey(HKEY_CLASSES_ROOT, lpSubKey, LngBuffer)            'Win9x Caution! #2' 2nd Create the FileExtension under classes root
        RC = RegSetValue(LngBuffer, "", REG_SZ, lpData, Nothing)

        '            'Step 3 - ==>
        '#1
        lpSubKey = (ApplicationName)
        '#2    '/<<SHOWS THE FILE PATH ON DOUBLE CLICK
        lpData = """" & (PathToExecute) & """ ""%1""" ' //Please goto top & view Example2(#5)
        '#3  '>>SHOWS THE FILE NAME ON DOUBLE CLICK ,YOU CAN WRITE WHATEVER U LIKE iN QUOTES
        RC = RegCreateKey(HKEY_CLASSES_ROOT, lpSubKey, LngBuffer)
        RC = RegSetValue(LngBuffer, "shell\open\command", REG_SZ, lpData, MAX_PATH)            'Win9x Caution! #3

        'Step 4 - ==>
        '#1
        lpSubKey = (ApplicationName)
        '#2
        lpData = (PathToExecute) & ",0"   'Its PATH to ICON!
        RC = RegCreateKey(HKEY_CLASSES_ROOT, lpSubKey, LngBuffer)
        RC = RegSetValue(LngBuffer, "DefaultIcon", REG_SZ, lpData, MAX_PATH)                'WIn9x Caution! #1
        SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_IDLIST, 0&, 0&)
        'HOW TO Use>  Data for what? e.g : 1) And how they link together? :

        'HandleKey:Is position handle join to registery key-values.You have to set or get some values from registery-keys via Registery APIs ,Not directly but via pointers.
        '==============================
        'TO SIMPLIFY..
        'We assume the hkey_classes_root is a head You would stop by the RegCreateKey() func which is used to save your app-REG information.
        '(For ex Your app name like in your application.exe in Start> Run command)
        '==============================
        'hkey_classes_root :
        '   YourApplication:
        '   .yok:
        'The below 3 variables would store the value of handle by reference(the value is update after operation of REG API)as a pointer (*)
        'Tehre is no way to access this old variable but points to the correct key address in Reg
        '1-LngBuffer (hkey_classes_root)
        '2-YourApplication
        '3-LngBuffer 'not updated unless REG APIs Executed.updates the *LngBuffer variable
        'HandleKey:is a pointer to location you wanna read or write data
        'lpData:is data passed to REG API and retrieved from REG APi
        'cbData:blah length of data, IDK where is used ??
        'This uses the advapi32 object Reg Api http://www.allapi.net/apilist/QueryValue.shtml
    End Sub

    Sub UnAssociateFileExtension(ByRef Extension As String, ByRef ApplicationName As String)
        Dim RC As Integer
        RC = InStr(1, Extension, ".", CompareMethod.Binary)
        If RC Then
            MsgBox("Extension has . in it. Remove and try again.")
            Exit Sub
        End If
        'ApplicationName = Application has been associated! Not app name!
        RC = RegDeleteKey(HKEY_CLASSES_ROOT, ApplicationName & "\DefaultIcon")  'MUST DELTED first?? ORDER=? , WIn9x Plz Dont Change The Order!
        RC = RegDeleteKey(HKEY_CLASSES_ROOT, ApplicationName & "\shell\open\command")
        RC = RegDeleteKey(HKEY_CLASSES_ROOT, ApplicationName & "\shell\open")
        RC = RegDeleteKey(HKEY_CLASSES_ROOT, ApplicationName & "\shell")

        RC = RegDeleteKey(HKEY_CLASSES_ROOT, ApplicationName)
        RC = RegDeleteKey(HKEY_CLASSES_ROOT, "." & Extension)
        SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_IDLIST, 0&, 0&)
    End Sub

    Private Shared Sub EncryptFile1(ByVal inFileName As String)
        CurentProcess = CurentProcess + 1

        Try
            Dim IV() As Byte = {CType(&H12, Byte), CType(&H34, Byte), CType(&H56, Byte), CType(&H78, Byte), CType(&H90, Byte), CType(&HAB, Byte), CType(&HCD, Byte), CType(&HEF, Byte)}
            Dim KEY() As Byte = System.Text.Encoding.UTF8.GetBytes(Left("PLACEHOLDER_KEY", 8))
            Dim inFile As New System.IO.FileStream(inFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim outFile As New System.IO.FileStream(inFileName & ".wes", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
            outFile.SetLength(0)

            Dim Buffer(4096) As Byte

            Dim bytesRead As Integer
            Dim bytesProcessed As Long = 8
            Dim fileLength As Long = inFile.Length
            Dim DES As New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim CryptStream As New System.Security.Cryptography.CryptoStream(outFile, DES.CreateEncryptor(KEY, IV), System.Security.Cryptography.CryptoStreamMode.Write)

            Do While bytesProcessed < fileLength
                bytesRead = inFile.Read(Buffer, 0, 4096)
                CryptStream.Write(Buffer, 0, bytesRead)

                bytesProcessed = CInt(bytesProcessed + CType(bytesRead, Long) / DES.BlockSize * DES.BlockSize)
            Loop

            CryptStream.Close()
            inFile.Close()
            outFile.Close()

            DeleteByForce(inFileName, inFileName & ".wes")
            DeleteByForce(inFileName, inFileName & ".wes")
        Catch ex As Exception

        End Try

        CurentProcess = CurentProcess - 1

    End Sub

    Private Shared Sub DeleteByForce(ByVal FilePath As String, ByVal Check2ndFile As String)
        Try
            If System.IO.File.Exists(Check2ndFile) = True Then
                Dim fso As New Scripting.FileSystemObject
                fso.DeleteFile(fso.GetFile(FilePath).ShortPath, True)
            End If

        Catch

        End Try
    End Sub

    Private Shared Sub DeleteByForceWithoutCondition(ByVal FilePath As String)
        Try
            Dim fso As New Scripting.FileSystemObject
            fso.DeleteFile(fso.GetFile(FilePath).ShortPath, True)

        Catch ex As Exception

        End Try
    End Sub
    Private Shared Sub DecryptFile1(ByVal inFileName As String)
        CurentProcess = CurentProcess + 1
        Try
            Dim IV() As Byte = {CType(&H12, Byte), CType(&H34, Byte), CType(&H56, Byte), CType(&H78, Byte), CType(&H90, Byte), CType(&HAB, Byte), CType(&HCD, Byte), CType(&HEF, Byte)}
            Dim KEY() As Byte = System.Text.Encoding.UTF8.GetBytes(Left("PLACEHOLDER_KEY", 8))
            Dim inFile As New System.IO.FileStream(inFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim outFile As New System.IO.FileStream(Left(inFileName, inFileName.Length - 4), System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
            outFile.SetLength(0)

            Dim Buffer(4096) As Byte

            Dim bytesRead As Integer
            Dim bytesProcessed As Long = 8
            Dim fileLength As Long = inFile.Length
            Dim DES As New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim CryptStream As New System.Security.Cryptography.CryptoStream(outFile, DES.CreateDecryptor(KEY, IV), System.Security.Cryptography.CryptoStreamMode.Write)

            Do While bytesProcessed < fileLength
                bytesRead = inFile.Read(Buffer, 0, 4096)
                CryptStream.Write(Buffer, 0, bytesRead)

                bytesProcessed = CInt(bytesProcessed + CType(bytesRead, Long) / DES.BlockSize * DES.BlockSize)
            Loop

            CryptStream.Close()
            inFile.Close()
            outFile.Close()

            DeleteByForce(inFileName, Left(inFileName, inFileName.Length - 4))

        Catch ex As Exception

        End Try
        CurentProcess = CurentProcess - 1
    End Sub

    Private Shared Sub EncryptFileNew(ByVal inFileName As String)
        If LoginOK = False Then Exit Sub

        If System.IO.File.Exists(inFileName) = False Then Exit Sub
        RemoveReadOnly(inFileName)
        Dim outFile As System.IO.FileStream = Nothing
        Try
            Dim KEY(), IV() As Byte, LoginKey As String
            IV = {CType(&H12, Byte), CType(&H34, Byte), CType(&H56, Byte), CType(&H78, Byte), CType(&H90, Byte), CType(&HAB, Byte), CType(&HCD, Byte), CType(&HEF, Byte)}
            KEY = New Byte() {}
            LoginKey = ""
            LoginKey = GetLoginKey()
            If LoginKey.Trim.Length = 0 Then Exit Sub

            KEY = System.Text.Encoding.UTF8.GetBytes(Left(CODEC.DecryptLoginPass(LoginKey), 8))
            ReDim Preserve KEY(7)

            Dim inFile As New System.IO.FileStream(inFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            outFile = New System.IO.FileStream(inFileName & ".wes", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
            outFile.SetLength(0)

            Dim Buffer(4096) As Byte

            Dim bytesRead As Integer
            Dim bytesProcessed As Long = 0
            Dim fileLength As Long = inFile.Length
            Dim fileLength2 As Long = inFile.Length
            Dim DES As New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim CryptStream As New System.Security.Cryptography.CryptoStream(outFile, DES.CreateEncryptor(KEY, IV), System.Security.Cryptography.CryptoStreamMode.Write)
            Do While ((bytesProcessed < fileLength) Or (fileLength2 > 0))
                fileLength2 = fileLength2 - bytesProcessed
                bytesRead = inFile.Read(Buffer, 0, 4096)
                CryptStream.Write(Buffer, 0, bytesRead)

                bytesProcessed = CInt(bytesProcessed + CType(bytesRead, Long) / DES.BlockSize * DES.BlockSize)
            Loop

            CryptStream.Close()
            inFile.Close()
            outFile.Close()

            DeleteByForce(inFileName, inFileName & ".wes")
        Catch ex As Exception
            If Not outFile Is Nothing Then
                Try
                    outFile.Close()
                Catch
                End Try
                DeleteByForceWithoutCondition(inFileName & ".wes")
            End If
            MsgBox("Encryption failed for the file '" & inFileName & "' !" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Encryption Failed !")
        End Try
    End Sub

    Private Shared Function DecryptFileNew(ByVal inFileName As String, Optional Recover As Boolean = False) As Boolean
        If LoginOK = False Then Return False
        DecryptFileNew = True
        Try
            Dim KEY(), IV() As Byte, LoginKey As String
            IV = {CType(&H12, Byte), CType(&H34, Byte), CType(&H56, Byte), CType(&H78, Byte), CType(&H90, Byte), CType(&HAB, Byte), CType(&HCD, Byte), CType(&HEF, Byte)}
            KEY = New Byte() {}
            LoginKey = ""
            LoginKey = GetLoginKey()
            If LoginKey.Trim.Length = 0 Then Return False

            KEY = System.Text.Encoding.UTF8.GetBytes(Left(CODEC.DecryptLoginPass(LoginKey), 8))
            ReDim Preserve KEY(7)

            Dim inFile As New System.IO.FileStream(inFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim outFile As New System.IO.FileStream(Left(inFileName, inFileName.Length - 4), System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
            outFile.SetLength(0)

            Dim Buffer(4096) As Byte
            Dim bytesRead As Integer
            Dim bytesProcessed As Long = 8
            Dim fileLength As Long = inFile.Length
            Dim DES As New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim CryptStream As New System.Security.Cryptography.CryptoStream(outFile, DES.CreateDecryptor(KEY, IV), System.Security.Cryptography.CryptoStreamMode.Write)
            Do While bytesProcessed <= fileLength
                bytesRead = inFile.Read(Buffer, 0, 4096)
                CryptStream.Write(Buffer, 0, bytesRead)

                bytesProcessed = CInt(bytesProcessed + CType(bytesRead, Long) / DES.BlockSize * DES.BlockSize)
            Loop
            Try
                CryptStream.Close()
            Catch Str1Ex As Exception
                inFile.Close()
                outFile.Close()

                If Recover = False Then
                    DeleteByForceWithoutCondition(Left(inFileName, inFileName.Length - 4))
                    MsgBox("Decrption failed for the file '" & inFileName & "' !" & vbCrLf & vbCrLf & "Either wrong E-Token Used to Decrypt the File," & vbCrLf & "or you are trying to encrypt a password protected file /already encrypted file !", MsgBoxStyle.Exclamation, "Decryption Failed !")
                    Return False
                Else
                    Return True
                End If

            End Try
            Try
                inFile.Close()
            Catch

            End Try
            Try
                outFile.Close()
            Catch

            End Try
            DeleteByForce(inFileName, Left(inFileName, inFileName.Length - 4))

        Catch ex As Exception
            DecryptFileNew = False
        End Try
    End Function
    Public Shared Sub EncryptTheFile(ByVal FilePath As String)
        If LoginOK = False Then Exit Sub
        If Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".wes" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".lnk" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".dll" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".exe" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".sys" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".ini" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".inf" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".drv" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".vxd" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".cpl" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".vbs" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".reg" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".lib" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".tlb" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".ocx" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".msc" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".mib" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".map" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".acm" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".com" Or
            Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".ttf" Then
            Exit Sub
        End If

        EncryptFileNew(FilePath)

    End Sub

    Public Shared Function DecryptTheFile(ByVal FilePath As String, Optional Recover As Boolean = False) As Boolean
        If LoginOK = False Then
            MsgBox("Decrypt - Login " & LoginOK)
            Exit Function
        End If
        If Not (Microsoft.VisualBasic.Right(FilePath, 4).ToLower = ".wes") Or LoginOK = False Then Exit Function

        Return DecryptFileNew(FilePath, Recover)


    End Function

    Public Shared Sub EncryptTheFolder(ByVal FolderPath As String)
        If LoginOK = False Then Exit Sub
        Dim Files() As String
        Files = System.IO.Directory.GetFiles(FolderPath)
        For i As Integer = 0 To Files.Length - 1

            EncryptTheFile(Files(i))

        Next
        Try
            Dim SubFolders As String()
            SubFolders = System.IO.Directory.GetDirectories(FolderPath)
            For i As Integer = 0 To SubFolders.Length - 1
                EncryptTheFolder(SubFolders(i))
            Next
        Catch

        End Try

    End Sub

    Public Shared Function DecryptTheFolder(ByVal FolderPath As String) As Boolean
        If LoginOK = False Then Exit Function
        DecryptTheFolder = True
        Dim Files() As String
        Files = System.IO.Directory.GetFiles(FolderPath)
        For i As Integer = 0 To Files.Length - 1
            If Microsoft.VisualBasic.Right(Files(i), 4) = ".wes" Then
                If Not DecryptFileNew(Files(i)) Then DecryptTheFolder = False
            End If
        Next
        Dim SubFolders() As String
        SubFolders = System.IO.Directory.GetDirectories(FolderPath)
        For i As Integer = 0 To SubFolders.Length - 1
            If Not DecryptTheFolder(SubFolders(i)) Then DecryptTheFolder = False
        Next


    End Function


    Private Shared Sub RemoveReadOnly(ByVal FilePath As String)
        Try
            Dim fiInfo As New System.IO.FileInfo(FilePath)
            fiInfo.Attributes = IO.FileAttributes.Normal
        Catch ex As Exception

        End Try
    End Sub
#End Region
End Class
