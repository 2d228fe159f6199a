Imports System.Reflection

''' <summary>
''' Answers the message boxes that code under test shows: runs an action while a timer on the UI
''' thread closes each message box it finds, and returns their texts in order.
''' </summary>
Public Module MessageBoxes
    Public Function Answering(ByVal action As Action, Optional ByVal answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String)
        Dim textField As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                            texts.Add(CStr(textField.GetValue(f)))
                                            f.DialogResult = answer
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Try
            action()
        Finally
            closer.Stop()
            closer.Dispose()
        End Try
        Return texts
    End Function
End Module
