''' <summary>
''' Tests the form's DAT unpack, repack and catalog rebuild end to end. MakeArchive writes a small
''' encrypted .cat and XOR-ed .dat pair into the test folder. Unpack builds a three-entry archive
''' and clicks the unpack button, answering the file dialog with its path. The repack and rebuild
''' tests then work on the folder and the plain catalog that unpacking leaves. Each test checks the
''' written bytes and the status bar text.
''' </summary>
Public Class DatToolsTests
    Inherits FormTest

    ''' <summary>
    ''' Folder that unpacking TShips.cat is expected to create beside it: the catalog name with
    ''' "cat" dropped, so the dot stays.
    ''' </summary>
    Private ReadOnly unpacked As String = Path.Combine(folder, "TShips.")
    Private ReadOnly catd As String = Path.Combine(unpacked, "TShips.catd")

    ''' <summary>Writes name.cat (its text XOR'd with a key from DB up) and name.dat (each byte XOR 33)
    ''' for the entries given as pairs of name and content.</summary>
    Private Function MakeArchive(ByVal name As String, ByVal ParamArray entries() As String) As String
        ' The catalog's first line names the data file, then one "name size" line follows per
        ' entry; since Latin1 maps each char to one byte, string lengths equal byte counts.
        Dim catalog As String = name & ".dat" & vbCrLf
        Dim data As String = ""
        ' Entries come as name, content pairs, so i walks the names and i + 1 is the content.
        For i = 0 To entries.Length - 1 Step 2
            catalog &= entries(i) & " " & entries(i + 1).Length & vbCrLf
            data &= entries(i + 1)
        Next
        Dim cat = Latin1.GetBytes(catalog)
        For i = 0 To cat.Length - 1
            ' The key rises by one per byte and wraps: byte 0 is XOR DB, and byte 37 is XOR 0,
            ' since DB + 37 = 256.
            cat(i) = cat(i) Xor CByte((&HDB + i) Mod 256)
        Next
        File.WriteAllBytes(Path.Combine(folder, name & ".cat"), cat)
        File.WriteAllBytes(Path.Combine(folder, name & ".dat"), Latin1.GetBytes(data).Select(Function(b) b Xor CByte(&H33)).ToArray())
        Return Path.Combine(folder, name & ".cat")
    End Function

    Private Function Unpack() As String
        ' The entries mix backslash and slash separators, and one holds the byte E9, to check
        ' paths and raw bytes.
        Dim cat = MakeArchive("TShips", "types\TShips.txt", "ships" & Chr(233), "maps/Sector.xml", "<x/>", "readme.txt", "read")
        ' An empty list means no message box appeared.
        Assert.Empty(Dialogs.Click(form.Button1, cat))
        Return cat
    End Function

    <Fact>
    Public Sub UnpackDatWritesEachEntryInTheFolderBesideTheCatalog()
        Unpack()
        Assert.Equal("DAT unpack done.", form.ModderStatus.Panels(0).Text)
        ' Compared as bytes, so the E9 byte must come out unchanged rather than re-encoded.
        Assert.Equal(Latin1.GetBytes("ships" & Chr(233)), File.ReadAllBytes(Path.Combine(unpacked, "types", "TShips.txt")))
        Assert.Equal("<x/>", File.ReadAllText(Path.Combine(unpacked, "maps", "Sector.xml")))
        Assert.Equal("read", File.ReadAllText(Path.Combine(unpacked, "readme.txt")))
    End Sub

    <Fact>
    Public Sub RepackDatWritesTheOriginalCatAndDat()
        Dim cat = Unpack()
        Assert.Empty(Dialogs.Click(form.Button2, catd))
        Assert.Equal("DAT repack done.", form.ModderStatus.Panels(0).Text)
        ' Repacking must reproduce both files byte for byte, including the catalog's key stream
        ' and each entry's own separator.
        Assert.Equal(File.ReadAllBytes(cat), File.ReadAllBytes(Path.Combine(unpacked, "TShips.cat")))
        Assert.Equal(File.ReadAllBytes(Path.ChangeExtension(cat, "dat")), File.ReadAllBytes(Path.Combine(unpacked, "TShips.dat")))
    End Sub

    <Fact>
    Public Sub RebuildCatdSetsTheSizesAndRepackCanRebuildFirst()
        Unpack()
        ' readme.txt grows from 4 to 6 bytes while the catalog still says 4.
        File.AppendAllText(Path.Combine(unpacked, "readme.txt"), "me")
        Assert.Empty(Dialogs.Click(form.Button5, catd))
        ' The rebuild takes each size from the file on disk (6, 4 and 4 + 2) and keeps the entry
        ' order and separators.
        Assert.Equal("TShips.dat" & vbCrLf & "types\TShips.txt 6" & vbCrLf & "maps/Sector.xml 4" & vbCrLf & "readme.txt 6" & vbCrLf, File.ReadAllText(catd))

        File.AppendAllText(Path.Combine(unpacked, "maps", "Sector.xml"), "<y/>")
        ' With this option on, repack rebuilds the catalog first, so Sector.xml's new size of 8 is
        ' used.
        form.RepackOption1.Checked = True
        Assert.Empty(Dialogs.Click(form.Button2, catd))
        Assert.Contains("maps/Sector.xml 8", File.ReadAllText(catd))
        Dim dat = File.ReadAllBytes(Path.Combine(unpacked, "TShips.dat")).Select(Function(b) b Xor CByte(&H33)).ToArray()
        ' The data is the entries concatenated in catalog order: 6 + 8 + 6 = 20 bytes.
        Assert.Equal(Latin1.GetBytes("ships" & Chr(233) & "<x/><y/>readme"), dat)
    End Sub

    <Fact>
    Public Sub DatErrorsStopTheJobWithTheirMessageAndStatus()
        Dim corrupt = "Error: File {0} is corrupt, or has invalid entries."
        Dim short_ = MakeArchive("Short", "a.txt", "abc")
        ' One data byte where the catalog promises 3, so unpack must report the archive as
        ' corrupt.
        File.WriteAllBytes(Path.ChangeExtension(short_, "dat"), {&H52})
        Assert.Equal({String.Format(corrupt, short_)}, Dialogs.Click(form.Button1, short_))
        Assert.Equal("DAT unpack failed.", form.ModderStatus.Panels(0).Text)

        ' An entry that climbs out of the unpack folder is rejected as corrupt, and nothing is
        ' written outside it.
        Dim escaping = MakeArchive("Escaping", "..\..\evil.txt", "evil")
        Assert.Equal({String.Format(corrupt, escaping)}, Dialogs.Click(form.Button1, escaping))
        Assert.Equal("DAT unpack failed.", form.ModderStatus.Panels(0).Text)
        Assert.False(File.Exists(Path.Combine(folder, "evil.txt")))

        Dim cat = Unpack()
        ' A second unpack into an existing folder asks first; "No" cancels the job.
        Assert.EndsWith("is allready unpacked. Proceed?", Dialogs.Click(form.Button1, cat, "No").Single())
        Assert.Equal("DAT unpack canceled.", form.ModderStatus.Panels(0).Text)

        File.AppendAllText(Path.Combine(unpacked, "readme.txt"), "me")
        ' The repack targets are replaced by Short's files, to show that a failed repack leaves
        ' them unchanged.
        File.Copy(short_, Path.Combine(unpacked, "TShips.cat"))
        File.Copy(Path.ChangeExtension(short_, "dat"), Path.Combine(unpacked, "TShips.dat"))
        ' readme.txt is now 6 bytes against 4 in the catalog, so repack stops; "OK" closes the
        ' error box.
        Assert.StartsWith("Error: Incorrect file sizes", Dialogs.Click(form.Button2, catd, "OK").Single())
        Assert.Equal("DAT repack failed.", form.ModderStatus.Panels(0).Text)
        Assert.Equal(File.ReadAllBytes(short_), File.ReadAllBytes(Path.Combine(unpacked, "TShips.cat")))
        Assert.Equal({CByte(&H52)}, File.ReadAllBytes(Path.Combine(unpacked, "TShips.dat")))

        File.Delete(Path.Combine(unpacked, "readme.txt"))
        ' Rebuild names the first entry whose file is missing.
        Dim missing = Dialogs.Click(form.Button5, catd, "OK").Single()
        Assert.StartsWith("Error: File readme.txt", missing)
        Assert.EndsWith("does not exist.", missing)
    End Sub

End Class
