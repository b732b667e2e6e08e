' Windows Forms and libgdiplus under Mono take one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Clicks a button of the program and answers the dialogs its Click handler opens, in order: a
''' path for a file dialog, "Yes", "No" or "OK" for a message box, "OK" for the folder dialog
''' (whose SelectedPath the test sets before). A dialog with no answer left is closed.
''' Returns each message box met, as "caption: message".
''' </summary>
Friend Module Dialogs

    Public Function Click(ByVal button As Button, ByVal ParamArray answers() As String) As List(Of String)
        Dim pending As New Queue(Of String)(answers)
        Dim met As New List(Of String)
        Dim answered As New List(Of Form)
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In New ArrayList(Application.OpenForms)
                    If dialog Is button.FindForm() OrElse answered.Contains(dialog) Then Continue For
                    answered.Add(dialog)
                    Dim message = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    If message IsNot Nothing Then met.Add(dialog.Text & ": " & message.GetValue(dialog))
                    If pending.Count = 0 Then
                        dialog.Close()
                    Else
                        Dim answer = pending.Dequeue()
                        If dialog.Text = "Open" Then
                            Find(Of ComboBox)(dialog, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = answer
                            answer = "Open"
                        End If
                        ' Clicked after the tick, so that a dialog this click opens is answered too.
                        dialog.BeginInvoke(New MethodInvoker(AddressOf Find(Of Button)(dialog, Function(b) b.Text = answer).PerformClick))
                    End If
                Next
            End Sub
        timer.Start()
        button.PerformClick()
        timer.Dispose()
        Return met
    End Function

    Private Function Find(Of T As Control)(ByVal parent As Control, ByVal fits As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso fits(CType(child, T)) Then Return CType(child, T)
        Next
        Throw New InvalidOperationException("No such control in the dialog " & parent.Text)
    End Function

End Module
