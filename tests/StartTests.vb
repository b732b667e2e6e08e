''' <summary>
''' Runs the program's real entry point, which blocks in its message loop, and uses a timer on the
''' same thread to record the main form's state and then close it so that Main returns. The asserts
''' run only after the window is gone.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainShowsTheReadyWindowWithItsResourcesAndSettings()
        Dim ready, busy As Boolean
        Dim tabs As String = ""
        Dim timer As New Timer() With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each form As Form In New ArrayList(Application.OpenForms)
                    Dim main = TryCast(form, MainForm)
                    If main Is Nothing Then Continue For
                    ready = main.ReadyModder.Visible AndAlso main.ReadyModder.Image IsNot Nothing
                    busy = main.BusyModder.Visible
                    tabs = main.TabPage1.Text & "," & main.TabPage2.Text & "," & main.XBInput.AccessibleDescription
                    ' Closing the main form ends the message loop that Main runs.
                    main.Close()
                Next
            End Sub
        timer.Start()
        MainForm.Main()
        timer.Dispose()
        Assert.True(ready)
        Assert.False(busy)
        Assert.Equal("Tools,Options,First byte used when compressing PCK files", tabs)
    End Sub

End Class
