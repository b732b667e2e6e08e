Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OpenCAT As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ModderStatus As System.Windows.Forms.StatusBar
    Friend WithEvents FileName As System.Windows.Forms.StatusBarPanel
    Friend WithEvents OpenCATd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenPCK As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenPCKt As System.Windows.Forms.OpenFileDialog
    Friend WithEvents XBInput As System.Windows.Forms.TextBox
    Friend WithEvents XCL As System.Windows.Forms.Label
    Friend WithEvents LibLink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents XCTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents CRC_FileSize As System.Windows.Forms.StatusBarPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DeleteOriginal As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents BusyModder As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents OpenFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DecompressSafety As System.Windows.Forms.CheckBox
    Friend WithEvents CompressSafety As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RepackOption1 As System.Windows.Forms.CheckBox
    Friend WithEvents ReadyModder As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources0 As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.ModderStatus = New System.Windows.Forms.StatusBar()
        Me.FileName = New System.Windows.Forms.StatusBarPanel()
        Me.CRC_FileSize = New System.Windows.Forms.StatusBarPanel()
        Me.OpenCAT = New System.Windows.Forms.OpenFileDialog()
        Me.OpenCATd = New System.Windows.Forms.OpenFileDialog()
        Me.OpenPCK = New System.Windows.Forms.OpenFileDialog()
        Me.OpenPCKt = New System.Windows.Forms.OpenFileDialog()
        Me.XBInput = New System.Windows.Forms.TextBox()
        Me.XCL = New System.Windows.Forms.Label()
        Me.LibLink = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.XCTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button5 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.DeleteOriginal = New System.Windows.Forms.CheckBox()
        Me.RepackOption1 = New System.Windows.Forms.CheckBox()
        Me.CompressSafety = New System.Windows.Forms.CheckBox()
        Me.DecompressSafety = New System.Windows.Forms.CheckBox()
        Me.ReadyModder = New System.Windows.Forms.PictureBox()
        Me.BusyModder = New System.Windows.Forms.PictureBox()
        Me.OpenFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.FileName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CRC_FileSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ModderStatus
        '
        Me.ModderStatus.Font = New Font("Arial Narrow", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(186, Byte))
        Me.ModderStatus.Location = New System.Drawing.Point(0, 300)
        Me.ModderStatus.Name = "ModderStatus"
        Me.ModderStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.FileName, Me.CRC_FileSize})
        Me.ModderStatus.ShowPanels = True
        Me.ModderStatus.Size = New System.Drawing.Size(372, 16)
        Me.ModderStatus.TabIndex = 0
        '
        'FileName
        '
        Me.FileName.MinWidth = 1
        Me.FileName.ToolTipText = "File Name"
        Me.FileName.Width = 260
        '
        'CRC_FileSize
        '
        Me.CRC_FileSize.MinWidth = 1
        Me.CRC_FileSize.ToolTipText = "File Info"
        Me.CRC_FileSize.Width = 120
        '
        'OpenCAT
        '
        Me.OpenCAT.Filter = "X2 CAT files (*.cat)|*.cat|All files (*.*)| *.*"
        '
        'OpenCATd
        '
        Me.OpenCATd.Filter = "X2 CAT decoded files (*.catd)|*.catd|All files (*.*)| *.*"
        '
        'OpenPCK
        '
        Me.OpenPCK.Filter = "X2 PCK compressed files (*.pck, *.pbd)|*.pck;*.pbd|All files (*.*)| *.*"
        '
        'OpenPCKt
        '
        Me.OpenPCKt.Filter = "X2 XML,TXT  files (*.txt, *.xml)|*.txt;*.xml|All files (*.*)| *.*"
        '
        'XBInput
        '
        Me.XBInput.AcceptsReturn = True
        Me.XBInput.AcceptsTab = True
        Me.XBInput.AccessibleDescription = CType(resources0.GetValue("XBInput.AccessibleDescription", GetType(System.String)), String)
        Me.XBInput.AccessibleName = "First byte of PCK"
        Me.XBInput.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolTip
        Me.XBInput.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.XBInput.Location = New System.Drawing.Point(8, 6)
        Me.XBInput.MaxLength = 2
        Me.XBInput.Name = "XBInput"
        Me.XBInput.Size = New System.Drawing.Size(26, 20)
        Me.XBInput.TabIndex = 9
        Me.XBInput.Text = "C8"
        Me.XBInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.XCTooltip.SetToolTip(Me.XBInput, "First Byte of PCK")
        Me.XBInput.Visible = False
        '
        'XCL
        '
        Me.XCL.AccessibleDescription = "First byte value for compression"
        Me.XCL.AccessibleName = "First byte value for compression"
        Me.XCL.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolTip
        Me.XCL.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.XCL.Location = New System.Drawing.Point(12, 9)
        Me.XCL.Name = "XCL"
        Me.XCL.Size = New System.Drawing.Size(24, 16)
        Me.XCL.TabIndex = 8
        Me.XCL.Tag = "1"
        Me.XCL.Text = "C8"
        Me.XCTooltip.SetToolTip(Me.XCL, "First Byte of PCK (click to change)")
        '
        'LibLink
        '
        Me.LibLink.Location = New System.Drawing.Point(96, 272)
        Me.LibLink.Name = "LibLink"
        Me.LibLink.Size = New System.Drawing.Size(176, 16)
        Me.LibLink.TabIndex = 7
        Me.LibLink.TabStop = True
        Me.LibLink.Text = "Jonas Sample"
        Me.LibLink.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.XCTooltip.SetToolTip(Me.LibLink, "For bugreport and other X2 Modder related information contact the author at jsample@" & _
                "mail.example")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(80, 216)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 48)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "X2 Modder v0.2 by JSample designed for X2 - The threat.  Stable build.  You must kn" & _
        "ow what you are doing when canging game files. Use it at your own risk!"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.XCTooltip.SetToolTip(Me.Label1, "Release Info")
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(16, 80)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(104, 24)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "Recompress PCK"
        Me.XCTooltip.SetToolTip(Me.Button4, "Compresses TXT/XML files for use with X2 - The threat")
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(16, 16)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 24)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Decompress PCK"
        Me.XCTooltip.SetToolTip(Me.Button3, "Decompresses X2 - The threat PCK/PBD files")
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(16, 48)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Repack DAT"
        Me.XCTooltip.SetToolTip(Me.Button2, "Creates X2 - The threat DAT/CAT files")
        '
        'Button1
        '
        Me.Button1.AccessibleDescription = "Open X2 CAT file"
        Me.Button1.AccessibleName = "*.cat"
        Me.Button1.Location = New System.Drawing.Point(16, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Unpack DAT"
        Me.XCTooltip.SetToolTip(Me.Button1, "Unpacks X2 -The threat DAT/CAT files")
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(16, 80)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(104, 23)
        Me.Button5.TabIndex = 3
        Me.Button5.Text = "Rebuild CATd"
        Me.XCTooltip.SetToolTip(Me.Button5, "Rebuids decoded CAT files, to match filesizes")
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(296, 232)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 40)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        Me.XCTooltip.SetToolTip(Me.PictureBox1, "JSample insignia")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(136, 152)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "DAT Tools"
        Me.XCTooltip.SetToolTip(Me.GroupBox1, "These are the tools for X2 The threat DAT/CAT file management")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Location = New System.Drawing.Point(192, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(136, 152)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "PCK Tools"
        Me.XCTooltip.SetToolTip(Me.GroupBox2, "These are the tools for X2 The threat PCK/PBD file management")
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(16, 112)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(104, 24)
        Me.Button7.TabIndex = 6
        Me.Button7.Text = "Recompress all"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(16, 48)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 24)
        Me.Button6.TabIndex = 5
        Me.Button6.Text = "Decompress all"
        '
        'DeleteOriginal
        '
        Me.DeleteOriginal.Location = New System.Drawing.Point(8, 80)
        Me.DeleteOriginal.Name = "DeleteOriginal"
        Me.DeleteOriginal.Size = New System.Drawing.Size(296, 24)
        Me.DeleteOriginal.TabIndex = 14
        Me.DeleteOriginal.Text = "Delete Original File after compression/decompression"
        Me.XCTooltip.SetToolTip(Me.DeleteOriginal, "If checked the program will delete original file after sucessfull compression or d" & _
                "ecompression")
        '
        'RepackOption1
        '
        Me.RepackOption1.Location = New System.Drawing.Point(8, 104)
        Me.RepackOption1.Name = "RepackOption1"
        Me.RepackOption1.Size = New System.Drawing.Size(296, 24)
        Me.RepackOption1.TabIndex = 12
        Me.RepackOption1.Text = "Rebuild CATd before repacking DAT"
        Me.XCTooltip.SetToolTip(Me.RepackOption1, "If checked the program will rebuild CATd before repacking DAT")
        '
        'CompressSafety
        '
        Me.CompressSafety.Checked = True
        Me.CompressSafety.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CompressSafety.Location = New System.Drawing.Point(8, 56)
        Me.CompressSafety.Name = "CompressSafety"
        Me.CompressSafety.Size = New System.Drawing.Size(296, 24)
        Me.CompressSafety.TabIndex = 11
        Me.CompressSafety.Text = "Prompt to overwrite while compressing"
        Me.XCTooltip.SetToolTip(Me.CompressSafety, "If checked the program will prompt to overwrite existing file")
        '
        'DecompressSafety
        '
        Me.DecompressSafety.Checked = True
        Me.DecompressSafety.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DecompressSafety.Location = New System.Drawing.Point(8, 32)
        Me.DecompressSafety.Name = "DecompressSafety"
        Me.DecompressSafety.Size = New System.Drawing.Size(296, 24)
        Me.DecompressSafety.TabIndex = 10
        Me.DecompressSafety.Text = "Prompt to overwrite while decompressing"
        Me.XCTooltip.SetToolTip(Me.DecompressSafety, "If checked the program will prompt to overwrite existing file")
        '
        'ReadyModder
        '
        Me.ReadyModder.Enabled = False
        Me.ReadyModder.Image = CType(resources.GetObject("ReadyModder.Image"), System.Drawing.Image)
        Me.ReadyModder.Location = New System.Drawing.Point(4, 282)
        Me.ReadyModder.Name = "ReadyModder"
        Me.ReadyModder.Size = New System.Drawing.Size(16, 16)
        Me.ReadyModder.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ReadyModder.TabIndex = 14
        Me.ReadyModder.TabStop = False
        Me.XCTooltip.SetToolTip(Me.ReadyModder, "X2 Modder Ready")
        Me.ReadyModder.Visible = False
        '
        'BusyModder
        '
        Me.BusyModder.Enabled = False
        Me.BusyModder.Image = CType(resources.GetObject("BusyModder.Image"), System.Drawing.Image)
        Me.BusyModder.Location = New System.Drawing.Point(4, 282)
        Me.BusyModder.Name = "BusyModder"
        Me.BusyModder.Size = New System.Drawing.Size(16, 16)
        Me.BusyModder.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.BusyModder.TabIndex = 15
        Me.BusyModder.TabStop = False
        Me.XCTooltip.SetToolTip(Me.BusyModder, "X2 Modder Busy")
        Me.BusyModder.Visible = False
        '
        'OpenFolder
        '
        Me.OpenFolder.Description = "Select a folder where PCK files are stored."
        Me.OpenFolder.ShowNewFolderButton = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(360, 200)
        Me.TabControl1.TabIndex = 13
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(352, 174)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Tools"
        Me.TabPage1.ToolTipText = "Modding tools"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DeleteOriginal)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.RepackOption1)
        Me.TabPage2.Controls.Add(Me.CompressSafety)
        Me.TabPage2.Controls.Add(Me.DecompressSafety)
        Me.TabPage2.Controls.Add(Me.XBInput)
        Me.TabPage2.Controls.Add(Me.XCL)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(352, 174)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Options"
        Me.TabPage2.ToolTipText = "X2 Modder options"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(32, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(256, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "- Use this value for encoding when compressing"
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(372, 316)
        Me.Controls.Add(Me.BusyModder)
        Me.Controls.Add(Me.ReadyModder)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LibLink)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ModderStatus)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(380, 350)
        Me.MinimumSize = New System.Drawing.Size(380, 350)
        Me.Name = "MainForm"
        Me.Text = "X2 Modder"
        CType(Me.FileName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CRC_FileSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
