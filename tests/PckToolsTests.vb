''' <summary>
''' Tests PCK compression and decompression, the folder jobs and the options tab. Pck builds input
''' files in the expected format, and Unpck reads output with .NET's own gzip, so both directions
''' are checked against code outside the program. Make writes each input into the test folder and
''' returns its path for the file dialog. SetFirstByte drives the options tab as a user would before
''' a compression.
''' </summary>
Public Class PckToolsTests
    Inherits FormTest

    ''' <summary>
    ''' The text repeats so that gzip shrinks it. It holds the byte E9 and starts with an XML
    ''' declaration; decompressed, it must come out as .xml.
    ''' </summary>
    Private Shared ReadOnly Xml As Byte() = Latin1.GetBytes("<?xml version=""1.0""?><t>" & StrDup(40, "ships ") & Chr(233) & "</t>")
    ''' <summary>
    ''' The second kind of content: .txt compresses to .pbd, and .pbd decompresses back to .txt.
    ''' </summary>
    Private Shared ReadOnly Script As Byte() = Latin1.GetBytes("/ a script" & vbCrLf & StrDup(30, "text "))

    ''' <summary>A PCK as the game's: a first byte, then a gzip stream XOR (first byte XOR C8).</summary>
    Private Shared Function Pck(ByVal data As Byte(), ByVal first As Byte) As Byte()
        Dim packed As New MemoryStream()
        ' Closing the gzip stream writes its trailer; MemoryStream.ToArray still works after the
        ' stream is closed.
        Using gzip As New Compression.GZipStream(packed, Compression.CompressionMode.Compress)
            gzip.Write(data, 0, data.Length)
        End Using
        ' With first byte C8 the mask is 0 and the body is plain gzip; with 5A each byte is XOR-ed
        ' with 5A XOR C8 = 92.
        Return {first}.Concat(packed.ToArray().Select(Function(b) b Xor first Xor CByte(&HC8))).ToArray()
    End Function

    ''' <summary>Reads a PCK back with .NET's own gzip, which also checks its CRC and size.</summary>
    Private Shared Function Unpck(ByVal pckFile As Byte()) As Byte()
        ' Undoes the mask by using the file's own first byte.
        Dim gzip = pckFile.Skip(1).Select(Function(b) b Xor pckFile(0) Xor CByte(&HC8)).ToArray()
        Dim plain As New MemoryStream()
        Using unzip As New Compression.GZipStream(New MemoryStream(gzip), Compression.CompressionMode.Decompress)
            unzip.CopyTo(plain)
        End Using
        Return plain.ToArray()
    End Function

    Private Function Make(ByVal name As String, ByVal data As Byte()) As String
        File.WriteAllBytes(Path.Combine(folder, name), data)
        Return Path.Combine(folder, name)
    End Function

    <Fact>
    Public Sub RecompressPckWritesTheFirstByteAndAnXorGzipFrame()
        Assert.Empty(Dialogs.Click(form.Button4, Make("TShips.xml", Xml)))
        Dim pckFile = File.ReadAllBytes(Path.Combine(folder, "TShips.pck"))
        ' C8 is the first byte when the options have not set one.
        Assert.Equal(&HC8, pckFile(0))
        Assert.Equal(Xml, Unpck(pckFile))
        ' The gzip trailer's last 8 bytes are the CRC-32 then the size, both little-endian;
        ' reversed, the CRC prints most significant byte first, as the status bar shows it.
        Dim crc = pckFile.Skip(pckFile.Length - 8).Take(4).Reverse().Select(Function(b) b.ToString("X2"))
        Assert.Equal("CRC " & String.Join(" ", crc), form.ModderStatus.Panels(1).Text)
        Assert.Equal(Path.Combine(folder, "TShips.pck") & " compressed.", form.ModderStatus.Panels(0).Text)

        Assert.Empty(Dialogs.Click(form.Button4, Make("Script.txt", Script)))
        Assert.Equal(Script, Unpck(File.ReadAllBytes(Path.Combine(folder, "Script.pbd"))))
    End Sub

    <Fact>
    Public Sub DecompressPckNamesTheOutputByItsContent()
        Assert.Empty(Dialogs.Click(form.Button3, Make("TShips.pck", Pck(Xml, &H5A))))
        Assert.Equal(Xml, File.ReadAllBytes(Path.Combine(folder, "TShips.xml")))
        ' The status bar reports the first byte read from the file.
        Assert.Equal("First byte 5A", form.ModderStatus.Panels(1).Text)

        Assert.Empty(Dialogs.Click(form.Button3, Make("Script.pbd", Pck(Script, &HC8))))
        Assert.Equal(Script, File.ReadAllBytes(Path.Combine(folder, "Script.txt")))

        form.DeleteOriginal.Checked = True
        Dim whole = Pck(Xml, &HC8)
        ' Keeps the first 20 bytes and the 8-byte trailer and drops the middle, so the stream
        ' cannot decode.
        Dim cut = Make("Cut.pck", whole.Take(20).Concat(whole.Skip(whole.Length - 8)).ToArray())
        Assert.Equal({"Error: File " & cut & " is corrupt."}, Dialogs.Click(form.Button3, cut))
        ' Even with the source set for deletion, a failed decompression keeps it and writes no
        ' output.
        Assert.Equal({"Cut.pck"}, Directory.GetFiles(folder, "Cut.*").Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub FolderJobsTakeEveryFileOfTheirKindAlone()
        ' c.dat is neither kind and must come through the folder jobs unchanged.
        Make("a.pck", Pck(Xml, &HC8)) : Make("b.pbd", Pck(Script, &H11)) : Make("c.dat", Xml)
        form.OpenFolder.SelectedPath = folder
        ' "OK" accepts the folder dialog with the SelectedPath set above.
        Assert.Empty(Dialogs.Click(form.Button6, "OK"))
        Assert.Equal(Xml, File.ReadAllBytes(Path.Combine(folder, "a.xml")))
        Assert.Equal(Script, File.ReadAllBytes(Path.Combine(folder, "b.txt")))
        Assert.Equal(folder & " processed.", form.ModderStatus.Panels(0).Text)

        File.Delete(Path.Combine(folder, "a.pck")) : File.Delete(Path.Combine(folder, "b.pbd"))
        Assert.Empty(Dialogs.Click(form.Button7, "OK"))
        Assert.Equal(Xml, Unpck(File.ReadAllBytes(Path.Combine(folder, "a.pck"))))
        Assert.Equal(Script, Unpck(File.ReadAllBytes(Path.Combine(folder, "b.pbd"))))
        ' Compressing the folder must add only a.pck and b.pbd beside the existing files.
        Assert.Equal({"a.pck", "a.xml", "b.pbd", "b.txt", "c.dat"}, Directory.GetFiles(folder).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Assert.Equal(Xml, File.ReadAllBytes(Path.Combine(folder, "c.dat")))
    End Sub

    Private Sub SetFirstByte(ByVal text As String)
        form.TabControl1.SelectedTab = form.TabPage2
        ' Raises XCL's Click through the protected Control.OnClick, which opens the XBInput
        ' editor.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.XCL, {EventArgs.Empty})
        form.XBInput.Focus()
        form.XBInput.Text = text
        form.DeleteOriginal.Focus()
        form.TabControl1.SelectedTab = form.TabPage1
    End Sub

    <Fact>
    Public Sub OptionsSetTheFirstByteTheOverwritePromptAndTheDeletion()
        SetFirstByte("A5")
        Assert.Equal("A5", form.XCL.Text)
        Assert.False(form.XBInput.Visible)
        Dim source = Make("TShips.xml", Xml)
        Assert.Empty(Dialogs.Click(form.Button4, source))
        Dim pckFile = Path.Combine(folder, "TShips.pck")
        Assert.Equal(&HA5, File.ReadAllBytes(pckFile)(0))
        Assert.Equal(Xml, Unpck(File.ReadAllBytes(pckFile)))

        File.WriteAllText(source, "kept")
        ' The decompressed file would overwrite the source, so a prompt appears, and "No" keeps
        ' "kept".
        Dim asked = Dialogs.Click(form.Button3, pckFile, "No")
        Assert.Equal({"Attention!: The file " & source & " already exists. Overwrite?"}, asked)
        Assert.Equal("kept", File.ReadAllText(source))
        Assert.Single(Dialogs.Click(form.Button3, pckFile, "Yes"))
        Assert.Equal(Xml, File.ReadAllBytes(source))

        form.DeleteOriginal.Checked = True
        File.Delete(pckFile)
        ' With DeleteOriginal checked, the .xml source is removed once its .pck is written.
        Assert.Empty(Dialogs.Click(form.Button4, source))
        Assert.False(File.Exists(source))
        Assert.Equal(Xml, Unpck(File.ReadAllBytes(pckFile)))

        SetFirstByte("ZZ")
        ' Text that is not hex sets the first byte to 00.
        Assert.Equal("00", form.XCL.Text)
    End Sub

End Class
