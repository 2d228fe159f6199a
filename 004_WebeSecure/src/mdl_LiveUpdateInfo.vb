' Checks a configured update server for a newer release. IfCurrentVersionIsOld reads the program
' folder from the current user's registry, downloads the update descriptor XML into that folder
' through the shared WebClient, and compares its RevNo and Token values with Glb_Pub_RevNo and
' Glb_Pub_TokenNo. Those two globals must be set before the check. IsInternetAvailable reuses the
' same download as a reachability test.
Imports System.Net
Imports Microsoft.Win32
Imports System.Xml
Imports System.IO
Module mdl_LiveUpdateInfo
    ''' <summary>
    ''' Compared with the descriptor's RevNo; Glb_Pub_TokenNo below is compared with its Token only
    ''' when the revisions are equal.
    ''' </summary>
    Public Glb_Pub_RevNo As Integer
    Public Glb_Pub_TokenNo As Integer
    ''' <summary>
    ''' One WebClient is shared by every download in this module.
    ''' </summary>
    Public CL As WebClient = New WebClient
    Public CurrentIsLower As Boolean = False
    Public OnceLiveUpdateCheckDone As Boolean = False
    Public mdl_DownloadPath As String
    Public Function GetProgramPath() As String
        Dim Str As String = ""
        ' CreateSubKey opens the key, creating it when absent, so Key exists even on first run; a
        ' missing value yields nothing useful and the path stays empty.
        Dim Key As RegistryKey = Registry.CurrentUser.CreateSubKey("WEB-e-SECURE")

        Try
            Str = Key.GetValue("ApplicationPath")
        Catch
        End Try

        Return Str

    End Function
    Public Function IsInternetAvailable() As Boolean
        Try
            ' Success means the descriptor downloaded; any exception counts as unavailable.
            ' mdl_DownloadPath is only assigned in IfCurrentVersionIsOld, so that must run first
            ' for the file to land in the program folder.
            CL.DownloadFile(My.Settings.LiveUpdateServer & "/LiveUpdate/WEBeSECURELiveUpdate.xml", mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml")
            Return True
        Catch
            Return False
        End Try
    End Function
    Public Function IfCurrentVersionIsOld() As Boolean
        ' Defaults to False, so every failure path reports "not old".
        IfCurrentVersionIsOld = False
        mdl_DownloadPath = GetProgramPath()
        Try
            ' A failed download leaves any earlier copy on disk, and the checks below read
            ' whatever file exists.
            CL.DownloadFile(My.Settings.LiveUpdateServer & "/LiveUpdate/WEBeSECURELiveUpdate.xml", mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml")

        Catch
            IfCurrentVersionIsOld = False
        End Try
        ' A reply that is not the update list, such as an error page, reads as no update.
        Try
            If System.IO.File.Exists(mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml") Then

                Dim XDoc As New XmlDocument
                XDoc.XmlResolver = Nothing
                XDoc.Load(mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml")
                ' A missing element makes SelectSingleNode return Nothing, so InnerText throws and
                ' the outer Catch leaves the result as set so far.
                Dim RevNo = XDoc.SelectSingleNode("LiveUpdate/RevNo").InnerText
                Dim TokenNo = XDoc.SelectSingleNode("LiveUpdate/Token").InnerText
                ' A higher revision wins outright; e.g. local 5/2 against remote 5/3 gives True,
                ' and against remote 4/9 gives False.
                If Val(RevNo) > Glb_Pub_RevNo Then
                    IfCurrentVersionIsOld = True
                ElseIf Val(RevNo) = Glb_Pub_RevNo Then
                    If Val(TokenNo) > Glb_Pub_TokenNo Then
                        IfCurrentVersionIsOld = True
                    End If
                End If

            End If
            If System.IO.File.Exists(mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml") Then
                Dim XDoc As New XmlDocument
                XDoc.XmlResolver = Nothing
                XDoc.Load(mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml")
                Dim RevNo = XDoc.SelectSingleNode("LiveUpdate/RevNo").InnerText
                Dim TokenNo = XDoc.SelectSingleNode("LiveUpdate/Token").InnerText
                If Val(RevNo) > Glb_Pub_RevNo Then
                    IfCurrentVersionIsOld = True
                ElseIf Val(RevNo) = Glb_Pub_RevNo Then
                    If Val(TokenNo) > Glb_Pub_TokenNo Then
                        IfCurrentVersionIsOld = True
                    End If
                End If
            End If
            ' This download has its own Try so that a failure still lets the final comparison read
            ' the existing file.
            Try
                CL.DownloadFile(My.Settings.LiveUpdateServer & "/LiveUpdate/WEBeSECURELiveUpdate.xml", mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml")

            Catch
            End Try
            If System.IO.File.Exists(mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml") Then
                Dim XDoc As New XmlDocument
                XDoc.XmlResolver = Nothing
                XDoc.Load(mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml")
                Dim RevNo = XDoc.SelectSingleNode("LiveUpdate/RevNo").InnerText
                Dim TokenNo = XDoc.SelectSingleNode("LiveUpdate/Token").InnerText
                If Val(RevNo) > Glb_Pub_RevNo Then
                    IfCurrentVersionIsOld = True
                ElseIf Val(RevNo) = Glb_Pub_RevNo Then
                    If Val(TokenNo) > Glb_Pub_TokenNo Then
                        IfCurrentVersionIsOld = True
                    End If
                End If
            End If
        Catch
        End Try

    End Function
End Module
