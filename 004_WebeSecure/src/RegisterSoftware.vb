''' <summary>
''' Wraps Microsoft.Win32.Registry by mapping the RootKey values to the matching hive, then
''' creating, writing, reading or deleting a key under it. CreateKey, SetKeyValue and GetKeyValue
''' fall back to HKEY_CURRENT_USER for a value outside the enum, while DeleteKey does nothing in
''' that case. CreateKey and SetKeyValue swallow every exception, returning Nothing or writing
''' nothing. GetKeyValue and DeleteKey let registry exceptions reach the caller.
''' </summary>
Public Class RegisterSoftware
    ''' <summary>
    ''' These numbers are not the Windows hive handles; they only pick a branch in the Select Case
    ''' blocks below.
    ''' </summary>
    Enum RootKey
        HKEY_CLASSES_ROOT = 1
        HKEY_CURRENT_CONFIG = 5
        HKEY_CURRENT_USER = 2
        HKEY_LOCAL_MACHINE = 3
        HKEY_USERS = 4
    End Enum

    ''' <summary>
    ''' With an empty KeyPath, KeyName is created directly under the hive, or opened if it already
    ''' exists. Otherwise the existing KeyPath is opened writable and KeyName is created beneath it,
    ''' so CreateKey(HKEY_CURRENT_USER, "App", "Software") yields HKEY_CURRENT_USER\Software\App.
    ''' The caller owns the returned key and must close it.
    ''' </summary>
    Public Overloads Function CreateKey(ByVal vRootKey As RootKey, ByVal KeyName As String, Optional ByVal KeyPath As String = "") As Microsoft.Win32.RegistryKey
        Dim vKey As Microsoft.Win32.RegistryKey

        Try
            If KeyPath = "" Then
                Select Case vRootKey
                    Case RootKey.HKEY_CLASSES_ROOT
                        vKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(KeyName)
                    Case RootKey.HKEY_CURRENT_CONFIG
                        vKey = Microsoft.Win32.Registry.CurrentConfig.CreateSubKey(KeyName)
                    Case RootKey.HKEY_CURRENT_USER
                        vKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(KeyName)
                    Case RootKey.HKEY_LOCAL_MACHINE
                        vKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(KeyName)
                    Case RootKey.HKEY_USERS
                        vKey = Microsoft.Win32.Registry.Users.CreateSubKey(KeyName)
                    Case Else
                        vKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(KeyName)
                End Select
            Else
                Select Case vRootKey
                    Case RootKey.HKEY_CLASSES_ROOT
                        vKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(KeyPath, True)
                    Case RootKey.HKEY_CURRENT_CONFIG
                        vKey = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(KeyPath, True)
                    Case RootKey.HKEY_CURRENT_USER
                        vKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(KeyPath, True)
                    Case RootKey.HKEY_LOCAL_MACHINE
                        vKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyPath, True)
                    Case RootKey.HKEY_USERS
                        vKey = Microsoft.Win32.Registry.Users.OpenSubKey(KeyPath, True)
                    Case Else
                        vKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(KeyPath, True)
                End Select
                ' A missing KeyPath leaves vKey as Nothing, so the next call throws and the Catch
                ' returns Nothing. The parent handle is kept here so it can still be closed after
                ' vKey is reassigned to the child.
                Dim ParentKey As Microsoft.Win32.RegistryKey = vKey
                vKey = vKey.CreateSubKey(KeyName)
                ParentKey.Close()
            End If
            Return vKey
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' KeyPath must already exist, because it is only opened and never created. If it is missing or
    ''' not writable, the failure is swallowed and no value is stored.
    ''' </summary>
    Public Sub SetKeyValue(ByVal vRootKey As RootKey, ByVal KeyPath As String, ByVal vName As String, ByVal vValue As Object)
        Dim vKey As Microsoft.Win32.RegistryKey

        Try
            Select Case vRootKey
                Case RootKey.HKEY_CLASSES_ROOT
                    vKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(KeyPath, True)
                Case RootKey.HKEY_CURRENT_CONFIG
                    vKey = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(KeyPath, True)
                Case RootKey.HKEY_CURRENT_USER
                    vKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(KeyPath, True)
                Case RootKey.HKEY_LOCAL_MACHINE
                    vKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyPath, True)
                Case RootKey.HKEY_USERS
                    vKey = Microsoft.Win32.Registry.Users.OpenSubKey(KeyPath, True)
                Case Else
                    vKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(KeyPath, True)
            End Select

            vKey.SetValue(vName, vValue)
            vKey.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens the key read-only and returns Nothing when KeyPath is missing; RegistryKey.GetValue
    ''' also returns Nothing for an absent value name. The result is assigned to the function name
    ''' so the key can be closed before returning.
    ''' </summary>
    Public Function GetKeyValue(ByVal vRootKey As RootKey, ByVal KeyPath As String, ByVal vName As String) As Object
        Dim vKey As Microsoft.Win32.RegistryKey

        Select Case vRootKey
            Case RootKey.HKEY_CLASSES_ROOT
                vKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(KeyPath, False)
            Case RootKey.HKEY_CURRENT_CONFIG
                vKey = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(KeyPath, False)
            Case RootKey.HKEY_CURRENT_USER
                vKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(KeyPath, False)
            Case RootKey.HKEY_LOCAL_MACHINE
                vKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyPath, False)
            Case RootKey.HKEY_USERS
                vKey = Microsoft.Win32.Registry.Users.OpenSubKey(KeyPath, False)
            Case Else
                vKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(KeyPath, False)
        End Select
        If vKey Is Nothing Then Return Nothing
        GetKeyValue = vKey.GetValue(vName)
        vKey.Close()
    End Function

    ''' <summary>
    ''' DeleteSubKey removes only an empty key and throws if KeyPath is missing or still has
    ''' subkeys; nothing is caught here.
    ''' </summary>
    Public Sub DeleteKey(ByVal vRootKey As RootKey, ByVal KeyPath As String)
        Select Case vRootKey
            Case RootKey.HKEY_CLASSES_ROOT
                Microsoft.Win32.Registry.ClassesRoot.DeleteSubKey(KeyPath)
            Case RootKey.HKEY_CURRENT_CONFIG
                Microsoft.Win32.Registry.CurrentConfig.DeleteSubKey(KeyPath)
            Case RootKey.HKEY_CURRENT_USER
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(KeyPath)
            Case RootKey.HKEY_LOCAL_MACHINE
                Microsoft.Win32.Registry.LocalMachine.DeleteSubKey(KeyPath)
            Case RootKey.HKEY_USERS
                Microsoft.Win32.Registry.Users.DeleteSubKey(KeyPath)
        End Select
    End Sub

    Public Sub RegisterForAllFiles(ByVal MenuSTR As String, ByVal ProgramPath As String)
    End Sub

    Public Sub RegisterForAllFolders(ByVal MenuSTR As String, ByVal ProgramPath As String)
    End Sub

    Public Sub AssociateExtension(ByVal MenuSTR As String, ByVal Extension As String, ByVal ProgramPath As String, ByVal IconIndex As Integer, Optional ByVal MakeDefault As Boolean = False)
    End Sub
End Class
