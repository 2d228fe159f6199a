Imports System.IO
Imports System.Xml

Public Class SecureLOG

    ''' <summary>
    ''' The three paths are built once, when the class is first used, from the folder holding the
    ''' executable.
    ''' </summary>
    Private Shared LogFolderPath As String = System.Windows.Forms.Application.StartupPath & "\Log"
    Private Shared LogOpenPath As String = System.Windows.Forms.Application.StartupPath & "\Log\OpenLog.xml"
    Private Shared LogActivitiesPath As String = System.Windows.Forms.Application.StartupPath & "\Log\Act.xml"

    ''' <summary>
    ''' Call this before any other log method. A missing log file reads back as an empty string,
    ''' which LoadXml rejects. Existing files are left as they are.
    ''' </summary>
    Public Shared Sub InitLog()

        If Directory.Exists(LogFolderPath) = False Then
            Directory.CreateDirectory(LogFolderPath)
        End If
        If File.Exists(LogOpenPath) = False Then
            CreateOpenLog()
        End If

        If File.Exists(LogActivitiesPath) = False Then
            CreateActivitiesLog()
        End If


    End Sub

    Private Shared Sub CreateOpenLog()
        ' Writes only the empty root element, so later loads always find the OpenLog node to
        ' append to.
        Dim W As New StreamWriter(LogOpenPath)
        W.Write("<OpenLog></OpenLog>")
        W.Close()
    End Sub

    Private Shared Sub CreateActivitiesLog()
        Dim W As New StreamWriter(LogActivitiesPath)
        W.Write("<ActLog></ActLog>")
        W.Close()
    End Sub

    ''' <summary>
    ''' Returns the whole file text, or an empty string when the file is missing or cannot be read.
    ''' The exception itself is discarded.
    ''' </summary>
    Public Shared Function SecureFileRead(ByVal FilePath As String) As String

        Dim ss As String = ""

        Try
            Dim r As New StreamReader(FilePath)
            ss = r.ReadToEnd()
            r.Close()

        Catch ex As Exception

        End Try

        Return ss

    End Function

    Public Shared Sub WriteToOpenLog(ByVal FilePath As String)

        ' VB string literals have no escapes, so this collapses doubled backslashes:
        ' "C:\\Docs\\a.txt" becomes "C:\Docs\a.txt". Stored and searched paths therefore take the
        ' same form.
        FilePath = FilePath.Replace("\\", "\")

        Try

            Dim doc As New XmlDocument
            doc.LoadXml(SecureFileRead(LogOpenPath))

            Dim n As XmlNode = doc.SelectSingleNode("OpenLog")
            ' Escape turns characters such as & and < into entities, so a path containing them
            ' keeps the appended markup well-formed.
            n.InnerXml += "<FileOpen><FilePath>" & System.Security.SecurityElement.Escape(FilePath) & "</FilePath></FileOpen>"

            doc.Save(LogOpenPath)

        Catch ex As Exception

        End Try

    End Sub

    Public Shared Sub DeleteFromOpenLog(ByVal FilePath As String)

        FilePath = FilePath.Replace("\\", "\")

        Dim doc As New XmlDocument
        ' Unlike WriteToOpenLog, nothing here is caught, so an unreadable or malformed log raises
        ' to the caller.
        doc.LoadXml(SecureFileRead(LogOpenPath))

        Dim ndl As XmlNodeList = doc.SelectNodes("OpenLog/FileOpen")
        Dim n As XmlNodeList = doc.SelectNodes("OpenLog")

        If ndl.Count > 0 Then
            For i As Integer = 0 To ndl.Count - 1
                ' The match ignores case, as in IsFileOpenedByAnotherWEBeSECURE, so an entry saved
                ' as "c:\a.txt" is removed for "C:\A.TXT".
                If ndl(i).SelectSingleNode("FilePath").InnerText.ToLower = FilePath.ToLower Then
                    n(0).RemoveChild(ndl(i))
                End If
            Next
        End If


        doc.Save(LogOpenPath)

    End Sub

    Public Shared Function IsFileOpenedByAnotherWEBeSECURE(ByVal FilePath As String) As Boolean

        FilePath = FilePath.Replace("\\", "\")

        Dim Ret As Boolean = False
        Dim doc As New XmlDocument
        doc.LoadXml(SecureFileRead(LogOpenPath))

        Dim ndl As XmlNodeList = doc.SelectNodes("OpenLog/FileOpen")

        If ndl.Count > 0 Then
            For i As Integer = 0 To ndl.Count - 1
                ' Here the match ignores case, so "C:\A.TXT" finds an entry saved as "c:\a.txt".
                If ndl(i).SelectSingleNode("FilePath").InnerText.ToLower = FilePath.ToLower Then
                    Ret = True
                    Exit For
                End If
            Next
        End If

        Return Ret

    End Function

    Public Shared Sub WriteToActLog(ByVal ActDetails As String)

        Try
            Dim doc As New XmlDocument
            doc.LoadXml(SecureFileRead(LogActivitiesPath))

            Dim n As XmlNode = doc.SelectSingleNode("ActLog")
            ' ActDetails is escaped, so characters such as & and < keep the markup well-formed, and
            ' Now is written in the current culture's date format.
            n.InnerXml = n.InnerXml & "<Activity><Details>" & System.Security.SecurityElement.Escape(ActDetails) & "</Details><TimeStamp>" & Now & "</TimeStamp></Activity>"

            doc.Save(LogActivitiesPath)

        Catch ex As Exception

        End Try

    End Sub

End Class

''' <summary>
''' Adds, detects and removes a marker string at either end of a file by reading and rewriting the
''' whole file as text.
''' </summary>
Public Class TokenStamp

    Public Shared Sub WriteToEnd(ByVal FileName As String, ByVal STR As String)

        Dim ss As String = ""

        Dim fs As System.IO.Stream = System.IO.File.OpenRead(FileName)
        Dim sR As System.IO.StreamReader = New System.IO.StreamReader(fs)
        sR.BaseStream.Seek(0, IO.SeekOrigin.Begin)

        ss = sR.ReadToEnd()
        sR.Close()

        ' False means overwrite, so the file becomes its old text followed by STR.
        Dim sw As New System.IO.StreamWriter(FileName, False)
        sw.Write(ss + STR)
        sw.Close()

    End Sub

    Public Shared Sub DeleteFromEnd(ByVal FileName As String, ByVal STR As String)

        Dim ss As String = ""

        Dim fs As System.IO.Stream = System.IO.File.OpenRead(FileName)
        Dim sR As System.IO.StreamReader = New System.IO.StreamReader(fs)
        sR.BaseStream.Seek(0, IO.SeekOrigin.Begin)

        ss = sR.ReadToEnd()
        sR.Close()


        ' Example: with ss "abcTOK" and STR "TOK", Right gives "TOK" and Left keeps "abc". If STR
        ' is longer than ss, Right returns all of ss, which cannot equal STR, so nothing is
        ' removed.
        If Right(ss, STR.Length) = STR Then
            ss = Left(ss, ss.Length - STR.Length)
        End If

        Dim sw As New System.IO.StreamWriter(FileName, False)
        sw.Write(ss)
        sw.Close()

    End Sub

    Public Shared Function MatchToEnd(ByVal FileName As String, ByVal STR As String) As Boolean

        Dim s As New System.IO.StreamReader(FileName)
        Dim ss As String = ""


        ' ReadToEnd consumes everything, so the loop runs at most once. For an empty file Peek is
        ' -1 at once and ss stays empty.
        Do While s.Peek <> -1

            ss = s.ReadToEnd()

        Loop

        s.Close()

        ' An empty STR always matches, because Right(ss, 0) is the empty string.
        If Right(ss, STR.Length) = STR Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Shared Sub WriteToStart(ByVal FileName As String, ByVal STR As String)

        Dim s As New System.IO.StreamReader(FileName)
        Dim ss As String = ""

        Do While s.Peek <> -1

            ss = s.ReadToEnd()

        Loop

        s.Close()

        Dim sw As New System.IO.StreamWriter(FileName, False)
        ' Writes STR in front of the old text, overwriting the file.
        sw.Write(STR + ss)
        sw.Close()


    End Sub

    Public Shared Sub DeleteFromStart(ByVal FileName As String, ByVal STR As String)

        Dim s As New System.IO.StreamReader(FileName)
        Dim ss As String = ""

        Do While s.Peek <> -1

            ss = s.ReadToEnd()

        Loop

        s.Close()

        If Left(ss, STR.Length) = STR Then
            ' Example: with ss "TOKabc" and STR "TOK", Mid(ss, 4, 3) keeps "abc".
            ss = Mid(ss, STR.Length + 1, ss.Length - STR.Length)
        End If


        Dim sw As New System.IO.StreamWriter(FileName, False)
        sw.Write(ss)
        sw.Close()

    End Sub

    Public Shared Function MatchToStart(ByVal FileName As String, ByVal STR As String) As Boolean

        Dim s As New System.IO.StreamReader(FileName)
        Dim ss As String = ""


        Do While s.Peek <> -1

            ss = s.ReadToEnd()

        Loop

        s.Close()

        ' Works like MatchToEnd, but compares the first STR.Length characters instead.
        If Left(ss, STR.Length) = STR Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
