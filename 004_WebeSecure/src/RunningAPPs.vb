''' <summary>
''' Lists top-level windows by walking the window manager's sibling chain with user32 calls:
''' GetWindow starts from the given form's handle with GW_HWNDFIRST, then follows GW_HWNDNEXT until
''' it returns 0. Each visible window whose title copies at least one character is reported, either
''' as its trimmed title or as "handle,title". GetProgramList and GetProgramList1 return an empty
''' list unless the caller passes the exact fixed key string each one checks.
''' </summary>
Public Class RunningAPPs
    Private Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hwnd As Integer) As Integer
    Private Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' These are command codes for GetWindow; only GW_HWNDFIRST and GW_HWNDNEXT are used below.
    ''' </summary>
    Private Const GW_CHILD As Int32 = 5
    Private Const GW_HWNDFIRST As Int32 = 0
    Private Const GW_HWNDLAST As Int32 = 1
    Private Const GW_HWNDNEXT As Int32 = 2
    Private Const GW_HWNDPREV As Int32 = 3
    Private Const GW_OWNER As Int32 = 4

    Public Function GetProgramList(ByVal MainForm As Form, ByVal KeyString As String) As ArrayList
        Dim ProgramList As ArrayList = New ArrayList()

        Dim hwndTarget As Integer
        Dim intTargetTextLength As Integer
        Dim strWindowText As String
        Dim iRC As Integer
        If KeyString <> "ROBIN is NEO !" Then Return ProgramList

        hwndTarget = GetWindow(MainForm.Handle.ToInt32, GW_HWNDFIRST)
        Do While Not (hwndTarget = 0)
            intTargetTextLength = GetWindowTextLength(hwndTarget)
            ' The buffer is one longer than the reported length because GetWindowText counts the
            ' terminating null within cch.
            strWindowText = Space(intTargetTextLength + 1)
            iRC = GetWindowText(hwndTarget, strWindowText, intTargetTextLength + 1)
            ' A window is skipped when it is hidden or when GetWindowText copied nothing, as for
            ' an untitled window.
            If IsWindowVisible(hwndTarget) > 0 Then
                If iRC > 0 Then
                    ProgramList.Add(strWindowText.Trim)
                End If
            End If
            hwndTarget = GetWindow(hwndTarget, GW_HWNDNEXT)
        Loop
        Return ProgramList
    End Function

    ''' <summary>
    ''' Returns the first visible, titled window found in the same walk as "handle,title", which
    ''' holds a window handle rather than a process ID. Returns an empty string if no window
    ''' qualifies.
    ''' </summary>
    Public Function GetLatestProcessID(ByVal MainForm As Form) As String
        Dim hwndTarget As Integer
        Dim intTargetTextLength As Integer
        Dim strWindowText As String
        Dim iRC As Integer

        hwndTarget = GetWindow(MainForm.Handle.ToInt32, GW_HWNDFIRST)
        Do While Not (hwndTarget = 0)
            intTargetTextLength = GetWindowTextLength(hwndTarget)
            strWindowText = Space(intTargetTextLength + 1)
            iRC = GetWindowText(hwndTarget, strWindowText, intTargetTextLength + 1)
            If IsWindowVisible(hwndTarget) > 0 Then
                If iRC > 0 Then
                    Return hwndTarget & "," & strWindowText.Trim
                End If
            End If
            hwndTarget = GetWindow(hwndTarget, GW_HWNDNEXT)
        Loop
        Return ""
    End Function

    Public Function GetProgramList1(ByVal MainForm As Form, ByVal KeyString As String) As ArrayList
        Dim ProgramList As ArrayList = New ArrayList()

        Dim hwndTarget As Integer
        Dim intTargetTextLength As Integer
        Dim strWindowText As String
        Dim iRC As Integer
        If KeyString <> "ROBIN is great, He is the one... NEO !" Then Return ProgramList

        hwndTarget = GetWindow(MainForm.Handle.ToInt32, GW_HWNDFIRST)
        Do While Not (hwndTarget = 0)
            intTargetTextLength = GetWindowTextLength(hwndTarget)
            strWindowText = Space(intTargetTextLength + 1)
            iRC = GetWindowText(hwndTarget, strWindowText, intTargetTextLength + 1)
            If IsWindowVisible(hwndTarget) > 0 Then
                If iRC > 0 Then
                    ProgramList.Add(hwndTarget & "," & strWindowText.Trim)
                End If
            End If
            hwndTarget = GetWindow(hwndTarget, GW_HWNDNEXT)
        Loop
        Return ProgramList
    End Function

    ''' <summary>
    ''' Compares the counts first, then each pair as strings via CStr, so 1 and "1" match. If a
    ''' conversion throws, the empty Catch lets the function end without a Return, which yields
    ''' False.
    ''' </summary>
    Public Function CompareArrayList(ByVal a As ArrayList, ByVal b As ArrayList) As Boolean
        Dim i As Integer
        If a.Count <> b.Count Then
            Return False
        Else
            Try
                For i = 0 To a.Count - 1
                    If CStr(a(i)) <> CStr(b(i)) Then
                        Return False
                    End If
                Next
                Return True
            Catch
            End Try
        End If
    End Function
End Class
