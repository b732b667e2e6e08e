Imports System.IO

Public Class MainForm

    ''' <summary>
    ''' zlib return codes that the results of ZlibNative.uncompress and compress2 are compared
    ''' against.
    ''' </summary>
    Private Const Z_OK As Integer = 0
    Private Const Z_DATA_ERROR As Integer = -3
    Private Const Z_MEM_ERROR As Integer = -4
    Private Const Z_BUF_ERROR As Integer = -5

    ''' <summary>
    ''' Byte that Compress_TXT writes unchanged at the start of every packed file. XORed with
    ''' &amp;HC8, it gives the key for all the bytes that follow, so the &amp;HC8 set at load means
    ''' a key of zero. Decompress_PCK reads this byte back from each file instead, so changing it
    ''' only affects packing.
    ''' </summary>
    Private xc_default As Byte

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for the common file and folder dialogs this
    ''' form opens.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New MainForm())
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub ModderStatus_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles ModderStatus.PanelClick

    End Sub

    ''' <summary>
    ''' Unpacks a .cat/.dat pair. It decodes the catalog and writes a decoded .catd copy, then
    ''' copies every listed entry out of the .dat into a folder named after the catalog, undoing
    ''' each entry's byte XOR.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OpenCAT.ShowDialog = DialogResult.OK Then
            X2ModderBusy()
            Me.Refresh()
            Dim Location, outy As String
            Dim encodec, x2byte As Object
            Dim OverWriteAll As Integer
            outy = OpenCAT.FileName

            ' Keeps the path up to and including the dot before "cat", so "C:\g\01.cat" gives
            ' "C:\g\01.". The folder, the .catd copy and the .dat name are all built from this
            ' prefix.
            Location = Mid(outy, 1, InStrRev(outy, ".cat"))
            Directory.CreateDirectory(Location)

            Dim x2filer As New System.IO.FileStream(outy, IO.FileMode.Open)
            ' Mid from the last separator keeps that separator, so the copy lands inside the new
            ' folder under the catalog's own name plus "d", e.g. "01.catd".
            Dim x2filew As New System.IO.FileStream(Location & "\" & Mid(outy, InStrRev(outy, Path.DirectorySeparatorChar)) & "d", IO.FileMode.Create)
            ' The catalog key starts at &HDB and rises by one per byte, wrapping after &HFF to
            ' &H00. Byte 0 is XORed with &HDB, byte 36 with &HFF and byte 37 with &H00.
            ' Button2_Click encodes with the same sequence, so the two must stay identical.
            encodec = &HDB : Dim stlen As Long = x2filer.Length
            Dim totalstreamd As Object = ""
            Dim i As Object

            For i = 0 To stlen - 1
                x2byte = x2filer.ReadByte Xor encodec

                If encodec <> &HFF Then
                    encodec += 1
                Else
                    encodec = &H0
                End If
                ' Each decoded byte is also kept as a character so the catalog can be read line by
                ' line below.
                totalstreamd = totalstreamd & Chr(x2byte)
                x2filew.WriteByte(x2byte)
            Next

            x2filer.Close()
            x2filew.Close()
            Me.Refresh()

            Dim reader = New System.IO.StringReader(totalstreamd)
            Dim datp As String = " "
            Dim pos As Object = 1
            Dim filesize As Long = 0
            Dim x2datarec As datrec
            Dim dataset = New Microsoft.VisualBasic.Collection
            Dim datsize As Object

            ' The first line is skipped because pos starts at 1. Reading stops at the first empty
            ' line or at end of text, where ReadLine returns Nothing and Len gives 0. Every other
            ' line of two or more characters is "name size". Entries follow each other in the
            ' .dat, so each start is the running total of the sizes before it: "a.txt 10" then
            ' "b.txt 5" start at 0 and 10.
            Do While Len(datp) <> 0  'enumerates catalog entries
                datp = reader.ReadLine()
                If Len(datp) > 1 And pos > 1 Then
                    ' The size text begins at the space itself; the leading blank is dropped when
                    ' it is converted to a number.
                    datsize = Mid(datp, InStr(datp, " ", CompareMethod.Text))
                    x2datarec = New datrec
                    datp = Mid(datp, 1, InStr(datp, " ", CompareMethod.Text) - 1)
                    x2datarec.FileName = datp
                    x2datarec.Size = datsize
                    x2datarec.StartPosition = filesize
                    filesize = filesize + datsize
                    dataset.Add(x2datarec)
                End If
                pos = pos + 1
            Loop
            ' Same prefix as Location, so the archive read is "01.dat" and the entries go under
            ' the "01." folder.
            datp = Mid(outy, 1, InStrRev(outy, ".cat"))
            Dim x2datar As New System.IO.FileStream(datp & "dat", IO.FileMode.Open)

            For Each x2datarec In dataset
                ModderStatus.Panels(0).Text = x2datarec.FileName
                ModderStatus.Panels(1).Text = x2datarec.Size
                Me.Refresh()

                ' Stops the whole unpack as soon as an entry name would resolve outside the output
                ' folder, e.g. a name starting with "..\".
                If Not IsInsideFolder(datp, datp & "\" & x2datarec.FileName) Then
                    MsgBox("File " & outy & " is corrupt, or has invalid entries.", MsgBoxStyle.Critical, "Error")
                    ModderStatus.Panels(0).Text = "DAT unpack failed."
                    Exit For
                End If

                ' CreateDirectory also makes every missing parent. Creating the folder up to the
                ' first and the last separator, for both "\" and "/", therefore covers any depth
                ' of nesting in the entry name.
                If InStr(x2datarec.FileName, "\") Then
                    Directory.CreateDirectory(datp & "\" & Mid(x2datarec.FileName, 1, InStr(x2datarec.FileName, "\")))
                End If
                If InStr(x2datarec.FileName, "\") <> InStrRev(x2datarec.FileName, "\") Then
                    Directory.CreateDirectory(datp & "\" & Mid(x2datarec.FileName, 1, InStrRev(x2datarec.FileName, "\")))
                End If
                If InStr(x2datarec.FileName, "/") Then
                    Directory.CreateDirectory(datp & "\" & Mid(x2datarec.FileName, 1, InStr(x2datarec.FileName, "/")))
                End If
                If InStr(x2datarec.FileName, "/") <> InStrRev(x2datarec.FileName, "/") Then
                    Directory.CreateDirectory(datp & "\" & Mid(x2datarec.FileName, 1, InStrRev(x2datarec.FileName, "/")))
                End If

                ' The overwrite question is asked only once, at the first entry that already
                ' exists. A Yes is remembered in OverWriteAll and silences later prompts, while a
                ' No ends the loop before anything is overwritten.
                If File.Exists(datp & "\" & x2datarec.FileName) And OverWriteAll = 0 Then
                    OverWriteAll = MsgBox("The file " & datp & "dat is allready unpacked. Proceed?", MsgBoxStyle.YesNo, "Attention!")
                End If
                If OverWriteAll = MsgBoxResult.No Then
                    Exit For
                End If
                Dim Filed As New System.IO.FileStream(datp & "\" & x2datarec.FileName, IO.FileMode.Create)

                x2datar.Seek(x2datarec.StartPosition, SeekOrigin.Begin)
                ' An entry that reaches past the end of the .dat marks the archive as corrupt;
                ' entries already written stay on disk.
                If x2datarec.StartPosition + x2datarec.Size > x2datar.Length Then
                    Filed.Close()
                    MsgBox("File " & outy & " is corrupt, or has invalid entries.", MsgBoxStyle.Critical, "Error")
                    ModderStatus.Panels(0).Text = "DAT unpack failed."
                    Exit For
                End If

                ' Entry bytes are stored XORed with the fixed value &H33, unlike the rolling
                ' catalog key.
                For i = 1 To x2datarec.Size
                    encodec = x2datar.ReadByte
                    Filed.WriteByte(encodec Xor &H33)
                Next
                Filed.Close()
            Next

            x2datar.Close()

            ' The status text doubles as the failure flag. Both failure paths set "DAT unpack
            ' failed.", and that text is left in place here.
            If ModderStatus.Panels(0).Text = "DAT unpack failed." Then
            ElseIf OverWriteAll <> MsgBoxResult.No Then
                ModderStatus.Panels(0).Text = "DAT unpack done."
            Else
                ModderStatus.Panels(0).Text = "DAT unpack canceled."
            End If

            ModderStatus.Panels(1).Text = ""
            X2ModderReady()
        End If
    End Sub

    ''' <summary>
    ''' Resolves both paths and checks that the target starts with the base folder plus exactly one
    ''' separator. The separator stops a sibling folder such as "01x" from passing as inside "01".
    ''' The comparison ignores case.
    ''' </summary>
    Private Function IsInsideFolder(ByVal baseFolder As String, ByVal target As String) As Boolean
        Dim root As String = Path.GetFullPath(baseFolder & "\").TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim full As String = Path.GetFullPath(target)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Splits the status bar 70/30 between the current item and its detail.
    ''' </summary>
    Private Sub MainForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ModderStatus.Panels(0).Width = sender.Width * 0.7
        ModderStatus.Panels(1).Width = sender.Width * 0.3
    End Sub

    ''' <summary>
    ''' Repacks a decoded .catd and the files it lists into new .cat and .dat files beside it. Both
    ''' are written to .tmp files first and moved into place only if every entry matched its listed
    ''' size.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If OpenCATd.ShowDialog = DialogResult.OK Then
            X2ModderBusy()
            Me.Refresh()
            Dim newdat, outy, newcat As String
            Dim encodec, x2byte As Object
            outy = OpenCATd.FileName
            ' With this option set, the listed sizes are first rewritten from the files on disk,
            ' so edited files no longer fail the size check below.
            If RepackOption1.Checked Then
                RebuildCATd(outy)
            End If
            ' InStr finds the first ".catd", so "01.catd" yields "01.cat" and "01.dat".
            newcat = Mid(outy, 1, InStr(outy, ".catd")) & "cat"
            newdat = Mid(outy, 1, InStr(outy, ".catd")) & "dat"
            Dim x2filer As New System.IO.FileStream(outy, FileMode.Open)
            Dim x2filew As New System.IO.FileStream(newcat & ".tmp", FileMode.Create)
            Dim x2datp As New System.IO.FileStream(newdat & ".tmp", FileMode.Create)
            encodec = &HDB : Dim stlen As Long = x2filer.Length
            Dim totalstreamd As Object = ""
            Dim i As Object

            ' Same rolling key as Button1_Click but applied on the way out, so unpacking and then
            ' repacking an unchanged catalog gives back the original bytes.
            For i = 0 To stlen - 1
                x2byte = x2filer.ReadByte
                totalstreamd = totalstreamd & Chr(x2byte)
                x2filew.WriteByte(x2byte Xor encodec)

                If encodec <> &HFF Then
                    encodec += 1
                Else
                    encodec = &H0
                End If

            Next

            x2filew.Close()
            x2filer.Close()
            Me.Refresh()

            Dim reader = New System.IO.StringReader(totalstreamd)
            Dim datp As String = " "
            Dim pos As Object = 1
            Dim filesize As Long = 0
            Dim x2datarec As datrec
            Dim dataset = New Microsoft.VisualBasic.Collection
            Dim datsize As Object

            ' Parsed exactly as in Button1_Click. Only the names and sizes are used here, since
            ' entries are appended to the .dat in catalog order.
            Do While Len(datp) <> 0  'enumerates catalog entries
                datp = reader.ReadLine()
                If Len(datp) > 1 And pos > 1 Then
                    datsize = Mid(datp, InStr(datp, " ", CompareMethod.Text))
                    x2datarec = New datrec
                    datp = Mid(datp, 1, InStr(datp, " ", CompareMethod.Text) - 1)
                    x2datarec.FileName = datp
                    x2datarec.Size = datsize
                    x2datarec.StartPosition = filesize
                    filesize = filesize + datsize
                    dataset.Add(x2datarec)
                End If
                pos = pos + 1
            Loop

            ' Entry files are looked up relative to the folder holding the .catd, and this path
            ' keeps its trailing separator.
            datp = Mid(outy, 1, InStrRev(outy, Path.DirectorySeparatorChar))

            Dim x2datae As System.IO.FileStream

            For Each x2datarec In dataset

                ModderStatus.Panels(0).Text = x2datarec.FileName
                ModderStatus.Panels(1).Text = x2datarec.Size
                Me.Refresh()

                x2datae = New System.IO.FileStream(datp & "\" & x2datarec.FileName, IO.FileMode.Open)

                ' The on-disk length must equal the listed size, because the .dat has no other
                ' record of where one entry ends. On a mismatch the loop stops and the .tmp files
                ' are discarded below.
                If x2datae.Length = x2datarec.Size Then
                    For i = 1 To x2datarec.Size
                        encodec = x2datae.ReadByte
                        x2datp.WriteByte(encodec Xor &H33)
                    Next
                    x2datae.Close()
                Else
                    x2datae.Close()
                    MsgBox("Incorrect file sizes in " & outy & " specified. You need to rebuild it.", MsgBoxStyle.Critical, "Error")
                    ModderStatus.Panels(0).Text = "DAT repack failed."
                    ModderStatus.Panels(1).Text = ""
                    Exit For
                End If

            Next
            x2datp.Close()
            ' On success the old file is deleted and the .tmp renamed over it. The .tmp is then
            ' deleted in both cases: after a successful move there is nothing left to remove, and
            ' on failure this leaves the original .cat and .dat untouched.
            For Each outf As String In {newcat, newdat}
                If ModderStatus.Panels(0).Text <> "DAT repack failed." Then File.Delete(outf) : File.Move(outf & ".tmp", outf)
                File.Delete(outf & ".tmp")
            Next
            If ModderStatus.Panels(0).Text <> "DAT repack failed." Then ModderStatus.Panels(0).Text = "DAT repack done."
            ModderStatus.Panels(1).Text = ""
            X2ModderReady()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If OpenPCK.ShowDialog = DialogResult.OK Then
            X2ModderBusy()
            Me.Refresh()
            Decompress_PCK(OpenPCK.FileName)
            X2ModderReady()
        End If
    End Sub

    ''' <summary>
    ''' Unpacks one .pck or .pbd file into a .xml or .txt file beside it, reversing the layout
    ''' Compress_TXT writes.
    ''' </summary>
    Private Sub Decompress_PCK(ByVal file_name As String)

        Dim old_file_name As String
        Dim file_stream As System.IO.FileStream
        Dim xml_stream As System.IO.MemoryStream
        Dim i As System.Int64
        Dim xmlfilep As Integer
        Dim gzimage As System.Byte()
        Dim dcxml As System.Byte()
        Dim zlength, origlen, zresult As Int64
        Dim xc, xb As Object

        old_file_name = file_name
        Me.Refresh()
        ModderStatus.Panels(0).Text = file_name

        'reads file and stores it in memory
        file_stream = New System.IO.FileStream(file_name, System.IO.FileMode.Open)
        ' The first byte is stored unencoded; XORed with &HC8 it gives the key for the rest. For
        ' example, &HC8 gives 0 and leaves the data as is, while &HC9 gives 1. The hex of this
        ' byte is shown in the status bar on success.
        xc = CByte(file_stream.ReadByte)
        xb = "First byte " & tohex(xc)
        xc = xc Xor &HC8
        origlen = file_stream.Length - 1
        ReDim gzimage(origlen - 1)
        file_stream.Read(gzimage, 0, origlen)
        For i = 0 To (origlen - 1)
            gzimage(i) = gzimage(i) Xor xc
        Next
        ' After the key is removed, bytes 8 and 9 begin the compressed stream. They are replaced
        ' with fixed values, so uncompress always sees the same two leading bytes whatever was
        ' stored there.
        gzimage(8) = &H78
        gzimage(9) = &H9C
        ' The last four bytes hold the original length, least significant byte first.
        zlength = gzimage(origlen - 4) + gzimage(origlen - 3) * &H100 + gzimage(origlen - 2) * &H10000 + gzimage(origlen - 1) * &H1000000
        ' The rebuilt stream is bytes 8 through N-9 followed by the four bytes at offsets 4 to 7.
        ' For a 100-byte file, 99 bytes remain after byte 0; bytes 8 to 90 (83 bytes) plus those
        ' four make the 87 = 99 - 12 bytes handed to uncompress.
        origlen = origlen - 12

        ' Writes the body first, stopping before the last eight bytes (the CRC and length that
        ' Compress_TXT appends), then moves the four bytes from offsets 4 to 7 to the end.
        xml_stream = New System.IO.MemoryStream(zlength)
        xml_stream.Write(gzimage, 8, origlen - 4)
        xml_stream.Write(gzimage, 4, 4)
        xml_stream.Seek(0, IO.SeekOrigin.Begin)
        ReDim gzimage(origlen - 1)
        xml_stream.Read(gzimage, 0, origlen)

        ' One byte larger than the stored length, so UBound(dcxml) equals that length and serves
        ' as the reference in the check below.
        ReDim dcxml(zlength)
        zresult = ZlibNative.uncompress(dcxml, zlength, gzimage, origlen)
        file_stream.Close()
        ' zlib's adler32 is taken from the gzip frame's time field, which other packers fill
        ' otherwise: a data check error that still gave the whole length is no fault.
        If zresult <> Z_OK And (zresult <> Z_DATA_ERROR Or zlength <> UBound(dcxml)) Then
            MsgBox("File " & file_name & " is corrupt.", MsgBoxStyle.Critical, "Error")
            ModderStatus.Panels(0).Text = file_name & " decompression failed."
            Exit Sub
        End If
        ' The output extension is chosen by content: text starting with "<?xml" becomes .xml,
        ' anything else .txt, replacing the part after the last dot.
        Dim fileheader As String = Chr(dcxml(0)) & Chr(dcxml(1)) & Chr(dcxml(2)) & Chr(dcxml(3)) & Chr(dcxml(4))

        If fileheader = "<?xml" Then
            file_name = Mid(file_name, 1, InStrRev(file_name, ".")) & "xml"
        Else : file_name = Mid(file_name, 1, InStrRev(file_name, ".")) & "txt"
        End If

        ' Without the safety option an existing output is overwritten silently. With it, a No
        ' answer skips writing and leaves the source file in place.
        If DecompressSafety.Checked = True Then
            If File.Exists(file_name) Then
                xmlfilep = MsgBox("The file " & file_name & " already exists. Overwrite?", MsgBoxStyle.YesNo, "Attention!")
            Else : xmlfilep = MsgBoxResult.Yes
            End If
        Else
            xmlfilep = MsgBoxResult.Yes
        End If

        If xmlfilep = MsgBoxResult.Yes Then
            file_stream = New System.IO.FileStream(file_name, System.IO.FileMode.Create)
            file_stream.Write(dcxml, 0, zlength)
            file_stream.Close()

            ' The source is deleted only after the output has been written.
            If DeleteOriginal.Checked = True Then
                File.Delete(old_file_name)
            End If
            ModderStatus.Panels(0).Text = file_name & " decompressed."
            ModderStatus.Panels(1).Text = xb
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If OpenPCKt.ShowDialog = DialogResult.OK Then
            X2ModderBusy()
            Me.Refresh()
            Compress_TXT(OpenPCKt.FileName)
            X2ModderReady()
        End If
    End Sub


    ''' <summary>
    ''' Packs one text file into .pck or .pbd, producing the layout Decompress_PCK reads back.
    ''' </summary>
    Private Sub Compress_TXT(ByVal file_name As String)

        Dim x2xmlc As System.Byte()
        Dim pcxml As System.Byte()
        Dim zlength, ydestlen As System.Int64
        Dim crx32 As System.Int64
        Dim txt_file_stream As System.IO.FileStream
        Dim serr As System.Int16
        Dim first_char As Object
        Dim old_file_name, crxstr As String
        Dim pcStream As System.IO.FileStream

        Dim xc2 As Integer


        old_file_name = file_name
        ModderStatus.Panels(0).Text = file_name

        Dim txt_body As System.Byte()

        txt_file_stream = New System.IO.FileStream(file_name, System.IO.FileMode.Open)
        ydestlen = txt_file_stream.Length
        ' Output buffer estimate with a margin: 1000 input bytes give zlength 1022 and a 1023-byte
        ' buffer. From the compress2 call on, zlength is used as the compressed length.
        zlength = ydestlen * 1.01 + 12 'estimate compressed data length
        ReDim txt_body(ydestlen - 1)
        ReDim x2xmlc(zlength) 'oversize stream to fit compressed data

        ModderStatus.Panels(1).Text = ydestlen
        txt_file_stream.Read(txt_body, 0, ydestlen)
        ' CRC of the uncompressed text, stored in the trailer and shown in the status bar.
        crx32 = ZlibNative.crc32(0, txt_body, ydestlen)
        txt_file_stream.Close()
        serr = ZlibNative.compress2(x2xmlc, zlength, txt_body, ydestlen, 5)
        If serr = Z_OK Then

            first_char = Chr(txt_body(0))
            ' A leading "/" selects .pbd; anything else gives .pck.
            If first_char = "/" Then
                file_name = Mid(file_name, 1, InStrRev(file_name, ".")) & "pbd"
            Else : file_name = Mid(file_name, 1, InStrRev(file_name, ".")) & "pck"
            End If

            Dim fileBoth As Integer
            If CompressSafety.Checked = True Then
                If File.Exists(file_name) Then
                    fileBoth = MsgBox("The file " & file_name & " already exists. Overwrite?", MsgBoxStyle.YesNo, "Attention!")
                Else : fileBoth = MsgBoxResult.Yes
                End If
            Else
                fileBoth = MsgBoxResult.Yes
            End If

            If fileBoth = MsgBoxResult.Yes Then
                pcStream = New System.IO.FileStream(file_name, System.IO.FileMode.Create)
                ' The layout is: byte 0 holds the unencoded xc_default, bytes 1 to 4 fixed header
                ' bytes, and bytes 5 to 8 the last four bytes of the compressed stream. Then come
                ' the stream without those four bytes, then the CRC and the input length, each
                ' least significant byte first. Only the first zlength + 13 bytes are written,
                ' though the buffer is slightly larger.
                ReDim pcxml(zlength + 18)
                pcxml(0) = xc_default
                pcxml(1) = &H1F
                pcxml(2) = &H8B
                pcxml(3) = &H8
                pcxml(4) = &H0
                ' The last four bytes of the stream move to the front; Decompress_PCK moves the
                ' bytes at these offsets back to the end.
                pcxml(5) = x2xmlc(zlength - 4)
                pcxml(6) = x2xmlc(zlength - 3)
                pcxml(7) = x2xmlc(zlength - 2)
                pcxml(8) = x2xmlc(zlength - 1)
                ' With zlength compressed bytes, positions 9 to zlength + 4 receive stream bytes 0
                ' to zlength - 5, which is everything except the four bytes moved above.
                For i As Int64 = 9 To zlength + 4
                    pcxml(i) = x2xmlc(i - 9)
                Next
                ' Little-endian split: a CRC of &H12345678 is stored as &H78, &H56, &H34, &H12.
                ' The masks keep each division exact.
                pcxml(zlength + 5) = crx32 And &HFF
                pcxml(zlength + 6) = (crx32 And &HFF00) / &H100
                pcxml(zlength + 7) = (crx32 And &HFF0000) / &H10000
                pcxml(zlength + 8) = (crx32 And &HFF000000L) / &H1000000
                ' Same split for the input length, e.g. 1000 (&H3E8) becomes &HE8, &H03, 0, 0.
                pcxml(zlength + 9) = ydestlen And &HFF
                pcxml(zlength + 10) = (ydestlen And &HFF00) / &H100
                pcxml(zlength + 11) = (ydestlen And &HFF0000) / &H10000
                pcxml(zlength + 12) = (ydestlen And &HFF000000L) / &H1000000
                ' Every byte except byte 0 is XORed with the key, so the reader can recover the
                ' key from byte 0 alone.
                xc2 = (xc_default Xor &HC8)

                For i As Int64 = 1 To zlength + 12
                    pcxml(i) = pcxml(i) Xor xc2
                Next
                ' 13 counts byte 0, the four header bytes and the eight trailer bytes; the four
                ' moved bytes are already counted within zlength.
                zlength = zlength + 13
                pcStream.Write(pcxml, 0, zlength)
                pcStream.Close()
                If DeleteOriginal.Checked = True Then
                    File.Delete(old_file_name)
                End If
                crxstr = tohex32(crx32)
                ModderStatus.Panels(0).Text = file_name & " compressed."
                ModderStatus.Panels(1).Text = "CRC " & crxstr
                Me.Refresh()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the label's first link with one covering its whole text, whose data
    ''' LibLink_LinkClicked starts as a process. It then sets the default key byte and shows the
    ''' ready state.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LibLink.Links.Remove(LibLink.Links.Item(0))
        LibLink.Links.Add(0, LibLink.Text.Length, "mailto:Jonas Sample <jsample@mail.example>")
        xc_default = &HC8
        X2ModderReady()
    End Sub

    ''' <summary>
    ''' X2ModderReady and X2ModderBusy swap which of the two indicators is shown. The button
    ''' handlers call Busy before their work and Ready after it returns, whatever the outcome.
    ''' </summary>
    Private Sub X2ModderReady()
        BusyModder.Enabled = False
        BusyModder.Visible = False
        ReadyModder.Enabled = True
        ReadyModder.Visible = True
    End Sub

    Private Sub X2ModderBusy()
        ReadyModder.Enabled = False
        ReadyModder.Visible = False
        BusyModder.Enabled = True
        BusyModder.Visible = True
    End Sub

    ''' <summary>
    ''' Clicking the form commits a pending key edit, as the tab, label and option handlers at the
    ''' end of the file also do.
    ''' </summary>
    Private Sub MainForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        XBInput_Leave(sender, e)
    End Sub


    Private Sub LibLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LibLink.LinkClicked
        Dim info As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo(e.Link.LinkData.ToString())
        System.Diagnostics.Process.Start(info)
    End Sub

    ''' <summary>
    ''' Clicking the key label shows the input box for a new key byte; the value is committed by
    ''' XBInput_Leave.
    ''' </summary>
    Private Sub XCL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XCL.Click
        XBInput.Visible = True
    End Sub

    ''' <summary>
    ''' Normalizes the entry to two uppercase hex digits and stores it as the key byte, so "c9"
    ''' becomes "C9" and &amp;HC9. Only the first two characters count, and any character that is
    ''' not a hex digit counts as 0, so "Z1" becomes "01" and an empty box "00". The Visible check
    ''' makes calls after the box is hidden do nothing.
    ''' </summary>
    Private Sub XBInput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles XBInput.Leave
        If XBInput.Visible = True Then
            XBInput.Text = tohex(todec(UCase(XBInput.Text)))
            xc_default = todec(UCase(XBInput.Text))
            XCL.Text = XBInput.Text
            XBInput.Visible = False
        End If
    End Sub

    Private Sub XBInput_TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles XBInput.TabStopChanged
        XBInput_Leave(sender, e)
    End Sub

    ''' <summary>
    ''' Returns the value of one uppercase hex digit. Any other string falls through the Select and
    ''' returns 0, the Byte default.
    ''' </summary>
    Private Function hb(ByVal s As String) As Byte
        Select Case s
            Case "0"
                Return &H0
            Case "1"
                Return &H1
            Case "2"
                Return &H2
            Case "3"
                Return &H3
            Case "4"
                Return &H4
            Case "5"
                Return &H5
            Case "6"
                Return &H6
            Case "7"
                Return &H7
            Case "8"
                Return &H8
            Case "9"
                Return &H9
            Case "A"
                Return &HA
            Case "B"
                Return &HB
            Case "C"
                Return &HC
            Case "D"
                Return &HD
            Case "E"
                Return &HE
            Case "F"
                Return &HF
        End Select
    End Function

    ''' <summary>
    ''' Inverse of hb for 0 to 15; callers only pass values already masked to four bits.
    ''' </summary>
    Private Function hs(ByVal b As Byte) As String
        Select Case b
            Case &H0
                Return "0"
            Case &H1
                Return "1"
            Case &H2
                Return "2"
            Case &H3
                Return "3"
            Case &H4
                Return "4"
            Case &H5
                Return "5"
            Case &H6
                Return "6"
            Case &H7
                Return "7"
            Case &H8
                Return "8"
            Case &H9
                Return "9"
            Case &HA
                Return "A"
            Case &HB
                Return "B"
            Case &HC
                Return "C"
            Case &HD
                Return "D"
            Case &HE
                Return "E"
            Case &HF
                Return "F"
        End Select
    End Function

    ''' <summary>
    ''' Two hex digits, high nibble first: &amp;HC9 gives hs(12) &amp; hs(9) = "C9".
    ''' </summary>
    Private Function tohex(ByVal b As Byte) As String
        Return hs((b And &HF0) / &H10) & hs(b And &HF)
    End Function

    ''' <summary>
    ''' Four bytes, most significant first, separated by spaces: &amp;H12345678 gives "12 34 56 78".
    ''' Integer division shifts each byte down before masking.
    ''' </summary>
    Private Function tohex32(ByVal b As Int64) As String
        Return hs(((b \ &H1000000) And &HF0) / &H10) & hs((b \ &H1000000) And &HF) & " " & hs(((b \ &H10000) And &HF0) / &H10) & hs((b \ &H10000) And &HF) & " " & hs(((b \ &H100) And &HF0) / &H10) & hs((b \ &H100) And &HF) & " " & hs(((b) And &HF0) / &H10) & hs(b And &HF)
    End Function

    ''' <summary>
    ''' Reads the first two characters as the high and low digit: "C9" gives 12 * 16 + 9 = 201.
    ''' </summary>
    Private Function todec(ByVal h As String) As Byte
        Return hb(Mid(h, 1, 1)) * &H10 + hb(Mid(h, 2, 1))
    End Function

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If OpenCATd.ShowDialog = DialogResult.OK Then
            X2ModderBusy()
            RebuildCATd(OpenCATd.FileName)
            X2ModderReady()
        End If
    End Sub

    ''' <summary>
    ''' Rewrites a .catd in place so each entry's size matches the file on disk beside it, keeping
    ''' the first line and the entry order unchanged.
    ''' </summary>
    Private Sub RebuildCATd(ByVal FileName As String)
        Dim x2file As New System.IO.FileStream(FileName, IO.FileMode.Open)
        Dim filesize As Long = x2file.Length
        Dim fileAry(filesize - 1) As Byte
        Dim ReadCATd As System.IO.StringReader

        x2file.Read(fileAry, 0, filesize)
        x2file.Close()

        Dim CATdText As String = ""
        Dim BuCATd As String = ""
        Dim i As Long
        ' Bytes become characters one by one here and are turned back with Asc before writing.
        For i = 0 To filesize - 1
            CATdText = CATdText & Chr(fileAry(i))
        Next

        ReadCATd = New System.IO.StringReader(CATdText)
        Dim catline As String = " "
        Dim filesize_s As String = ""
        Dim EntryFile As IO.FileStream
        Dim pos As Long = 1
        Dim ccount As Long

        Do While Len(catline) <> 0  'enumerates catalog entries
            catline = ReadCATd.ReadLine()

            ' The first line passes through unchanged, since filesize_s is still empty at that
            ' point. For later lines the name is cut just after the first space, so "a.txt 10"
            ' becomes "a.txt ". It is then rebuilt with the file's current length, e.g. "a.txt
            ' 12".
            If Len(catline) > 1 And pos > 1 Then
                catline = Mid(catline, 1, InStr(catline, " ", CompareMethod.Text))
                Dim entry As String = Mid(FileName, 1, InStrRev(FileName, Path.DirectorySeparatorChar)) & RTrim(catline)
                If IO.File.Exists(entry) Then
                    EntryFile = New IO.FileStream(entry, IO.FileMode.Open)
                Else
                    ' A missing file aborts before anything is written, so the .catd stays as it
                    ' was.
                    MsgBox("File " & catline & " does not exist.", MsgBoxStyle.Critical, "Error")
                    ModderStatus.Panels(0).Text = FileName & " rebuid failed."
                    Exit Sub

                End If
                filesize_s = CStr(EntryFile.Length)
                EntryFile.Close()
            End If

            If Len(catline) > 0 Then
                BuCATd = BuCATd & catline & filesize_s & Chr(13) & Chr(10)
            End If

            pos = pos + 1
        Loop

        ' Written back with CRLF line ends; lines after the first empty line are not carried over.
        filesize = Len(BuCATd)
        ReDim fileAry(filesize - 1)
        For ccount = 0 To filesize - 1
            fileAry(ccount) = Asc(Mid(BuCATd, ccount + 1, 1))
        Next
        x2file = New IO.FileStream(FileName, IO.FileMode.Create)
        x2file.Write(fileAry, 0, filesize)
        x2file.Close()

        ModderStatus.Panels(0).Text = FileName & " rebuilt."

        ' From 100 bytes on, the size is shown in kB with one decimal, so 2345 gives "2.3 kB" and
        ' 150 gives "0.2 kB". Smaller sizes are shown in bytes, e.g. "57 B".
        If filesize >= 100 Then
            BuCATd = Math.Round(filesize / 1000, 1) & " kB"
        Else : BuCATd = filesize & " B"
        End If
        ModderStatus.Panels(1).Text = "Size " & BuCATd

    End Sub

    ''' <summary>
    ''' Unpacks every .pck and .pbd file directly in the chosen folder, matching the extension after
    ''' the last dot regardless of case. Subfolders are not searched.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        OpenFolder.Description = "Select a folder where PCK or PBD files are stored."
        If OpenFolder.ShowDialog = DialogResult.OK Then
            X2ModderBusy()
            Me.Refresh()
            ' GetFiles lists the folder once, so files written during the loop are not visited.
            Dim FileData() As String = Directory.GetFiles(OpenFolder.SelectedPath)
            Dim FileExt As String

            Dim i As Integer

            For i = 0 To FileData.Length - 1
                FileExt = Mid(FileData(i), InStrRev(FileData(i), "."))
                FileExt = FileExt.ToUpper
                If FileExt = ".PCK" Or FileExt = ".PBD" Then
                    Decompress_PCK(FileData(i))
                End If
            Next

            X2ModderReady()
            ModderStatus.Panels(0).Text = OpenFolder.SelectedPath & " processed."
            ModderStatus.Panels(1).Text = ""

        End If
    End Sub

    ''' <summary>
    ''' Same batch run for .txt and .xml files through Compress_TXT. The .pck and .pbd files it
    ''' creates are not picked up, because the list was taken before the loop.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        OpenFolder.Description = "Select a folder where TXT or XML files are stored."
        If OpenFolder.ShowDialog = DialogResult.OK Then
            X2ModderBusy()
            Me.Refresh()
            Dim FileData() As String = Directory.GetFiles(OpenFolder.SelectedPath)
            Dim FileExt As String

            Dim i As Integer

            For i = 0 To FileData.Length - 1
                FileExt = Mid(FileData(i), InStrRev(FileData(i), "."))
                FileExt = FileExt.ToUpper
                If FileExt = ".TXT" Or FileExt = ".XML" Then
                    Compress_TXT(FileData(i))
                End If
                ModderStatus.Panels(0).Text = OpenFolder.SelectedPath & " processed."
                ModderStatus.Panels(1).Text = ""
            Next
            X2ModderReady()
        End If
    End Sub

    ''' <summary>
    ''' Clicking a tab commits a pending key edit, as the handlers below do for the label and option
    ''' changes.
    ''' </summary>
    Private Sub TabPage2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage2.Click
        XBInput_Leave(sender, e)
    End Sub

    Private Sub TabPage1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.Click
        XBInput_Leave(sender, e)
    End Sub

    Private Sub DecompressSafety_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecompressSafety.CheckedChanged
        XBInput_Leave(sender, e)
    End Sub

    Private Sub Label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        XBInput_Leave(sender, e)
    End Sub

    Private Sub CompressSafety_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompressSafety.CheckedChanged
        XBInput_Leave(sender, e)
    End Sub

    Private Sub RepackOption1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepackOption1.CheckedChanged
        XBInput_Leave(sender, e)
    End Sub

    Private Sub DeleteOriginal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteOriginal.CheckedChanged
        XBInput_Leave(sender, e)
    End Sub
End Class
