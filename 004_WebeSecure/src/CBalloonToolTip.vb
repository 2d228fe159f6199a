''' <summary>
''' The balloon tip that the forms show beside a box: its style, title, text and icon are set
''' first, CreateToolTip ties it to the control whose handle is given, and Show pops it up at a point
''' relative to that control. Built on WinForms' ToolTip.
''' </summary>
Public Class CBalloonToolTip
    Public Enum ttIconType
        TTNoIcon = 0
        TTIconInfo = 1
        TTIconWarning = 2
        TTIconError = 3
    End Enum
    Public Enum ttStyleEnum
        TTStandard = 0
        TTBalloon = 1
    End Enum

    Public Style As ttStyleEnum = ttStyleEnum.TTBalloon
    Public Title As String = ""
    Public TipText As String = ""
    Public Icon As ttIconType = ttIconType.TTNoIcon
    ''' <summary>
    ''' When True the tip also shows whenever the mouse rests on the control.
    ''' </summary>
    Public PopupOnDemand As Boolean = False

    Private Tip As ToolTip
    Private Target As Control

    Public Sub CreateToolTip(ByVal hWnd As Integer)
        Destroy()
        Target = Control.FromHandle(New IntPtr(hWnd))
        If Target Is Nothing Then Exit Sub
        Tip = New ToolTip
        Tip.IsBalloon = (Style = ttStyleEnum.TTBalloon)
        Tip.ToolTipTitle = Title
        Tip.ToolTipIcon = CType(Icon, ToolTipIcon)
        If PopupOnDemand Then Tip.SetToolTip(Target, TipText)
    End Sub

    Public Sub Show(ByVal X As Integer, ByVal Y As Integer, ByVal hWnd As Integer)
        If Tip IsNot Nothing Then Tip.Show(TipText, Target, X, Y)
    End Sub

    Public Sub Destroy()
        If Tip IsNot Nothing Then
            Tip.Dispose()
            Tip = Nothing
        End If
    End Sub
End Class
