''' <summary>
''' A shown MainForm and a new folder for the files of one test; the form's file dialogs open in
''' that folder, since Mono's file dialog refuses a start folder that a test before has deleted.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected Shared ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
    Protected ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly form As New MainForm()

    Protected Sub New()
        Directory.CreateDirectory(folder)
        For Each dialog In {form.OpenCAT, form.OpenCATd, form.OpenPCK, form.OpenPCKt}
            dialog.InitialDirectory = folder
        Next
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        Directory.Delete(folder, True)
    End Sub

End Class
