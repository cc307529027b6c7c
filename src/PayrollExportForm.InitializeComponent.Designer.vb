Partial Friend Class frmLohnEx1
    Inherits System.Windows.Forms.Form
#Region "Windows-Form-Designer-generierter Code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLohnEx1))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ctlOutput = New System.Windows.Forms.Button()
        Me.ctlStImpProc = New System.Windows.Forms.Button()
        Me.ctlStammTest = New System.Windows.Forms.Button()
        Me.ctlStImpFileSel = New System.Windows.Forms.Button()
        Me.ctlSAbrTest = New System.Windows.Forms.Button()
        Me.ctlPrueflauf = New System.Windows.Forms.Button()
        Me.ctlStundenWeitereOK = New System.Windows.Forms.CheckBox()
        Me.ctlStdBasisOK = New System.Windows.Forms.CheckBox()
        Me.ctlVWLOK = New System.Windows.Forms.CheckBox()
        Me.ctlLohnartenOK = New System.Windows.Forms.CheckBox()
        Me.ctlLohnOK = New System.Windows.Forms.CheckBox()
        Me.ctlStammOK = New System.Windows.Forms.CheckBox()
        Me.ctlFormat = New System.Windows.Forms.GroupBox()
        Me.ctlFomatWindows = New System.Windows.Forms.RadioButton()
        Me.ctlFormatUnix = New System.Windows.Forms.RadioButton()
        Me.ctlFormatWebOpti = New System.Windows.Forms.RadioButton()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ctlMsg = New System.Windows.Forms.TextBox()
        Me._SSTab1_1 = New System.Windows.Forms.TabControl()
        Me.__SSTab1_1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ctlOutputFormat = New System.Windows.Forms.ComboBox()
        Me.ctlMonat = New System.Windows.Forms.ComboBox()
        Me.ctlJahr = New System.Windows.Forms.ComboBox()
        Me.__SSTab1_1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.ctlSVNrCheck = New System.Windows.Forms.Button()
        Me.ctlSVNr = New System.Windows.Forms.TextBox()
        Me.ctlNeuanlage = New System.Windows.Forms.GroupBox()
        Me.ctlNA1 = New System.Windows.Forms.RadioButton()
        Me.ctlNA2 = New System.Windows.Forms.RadioButton()
        Me.ctlNA3 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ctlProtokoll = New System.Windows.Forms.ComboBox()
        Me.ctlDatensätze = New System.Windows.Forms.TextBox()
        Me.ctlFil = New System.Windows.Forms.TextBox()
        Me.ctlStammImpFile = New System.Windows.Forms.TextBox()
        Me.ctlStamm1 = New System.Windows.Forms.RadioButton()
        Me.ctlStamm2 = New System.Windows.Forms.RadioButton()
        Me.ctlFil1 = New System.Windows.Forms.Label()
        Me.ctlDatensätze1 = New System.Windows.Forms.Label()
        Me.__SSTab1_1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ctlDatensätzeLA = New System.Windows.Forms.TextBox()
        Me.ctlLAImpProc = New System.Windows.Forms.Button()
        Me.ctlLATest = New System.Windows.Forms.Button()
        Me.ctlLAImpFile = New System.Windows.Forms.TextBox()
        Me.ctlLAImpFileSel = New System.Windows.Forms.Button()
        Me.__SSTab1_1_TabPage3 = New System.Windows.Forms.TabPage()
        Me.ctlAbrechnen = New System.Windows.Forms.Button()
        Me.ctlStdInJahr = New System.Windows.Forms.TextBox()
        Me.ctlStdInMonat = New System.Windows.Forms.TextBox()
        Me.ctlStdFil = New System.Windows.Forms.TextBox()
        Me.ctlStdVerarbeiten = New System.Windows.Forms.Button()
        Me.ctlStdImpProc = New System.Windows.Forms.Button()
        Me.ctlDatensätzeStd = New System.Windows.Forms.TextBox()
        Me.ctlStdTest = New System.Windows.Forms.Button()
        Me.ctlStdImpFile = New System.Windows.Forms.TextBox()
        Me.ctlStdImpFileSel = New System.Windows.Forms.Button()
        Me.StdOptionOne = New System.Windows.Forms.RadioButton()
        Me.StdOptionTwo = New System.Windows.Forms.RadioButton()
        Me.ctlInhalt = New System.Windows.Forms.GroupBox()
        Me.ExKomplett = New System.Windows.Forms.RadioButton()
        Me.ExIRMAZ = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.__SSTab1_1_TabPage4 = New System.Windows.Forms.TabPage()
        Me.ctlDatensätzeVWL = New System.Windows.Forms.TextBox()
        Me.ctlVWLFil = New System.Windows.Forms.TextBox()
        Me.ctlVWLImpProc = New System.Windows.Forms.Button()
        Me.ctlVWLTest = New System.Windows.Forms.Button()
        Me.ctlVWLImpFile = New System.Windows.Forms.TextBox()
        Me.ctlVWLImpFileSel = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.__SSTab1_1_TabPage5 = New System.Windows.Forms.TabPage()
        Me.ctlSAbr = New System.Windows.Forms.Button()
        Me.ctlSAbrJahr = New System.Windows.Forms.TextBox()
        Me.ctlSAbrMonat = New System.Windows.Forms.TextBox()
        Me.ctlSAbrFil = New System.Windows.Forms.TextBox()
        Me.ctlDatensätzeSAbr = New System.Windows.Forms.TextBox()
        Me.ctlSAbrImpProc = New System.Windows.Forms.Button()
        Me.ctlSAbrImpFile = New System.Windows.Forms.TextBox()
        Me.ctlSAbrImpFileSel = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.ctlSAbrOK = New System.Windows.Forms.CheckBox()
        Me.Info = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Info_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Protokoll = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Protokoll_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._Speichern_21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SSTab1 = New Microsoft.VisualBasic.Compatibility.VB6.TabControlArray(Me.components)
        Me.Speichern = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.UpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctlUpdateCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctlVerarbOK = New System.Windows.Forms.CheckBox()
        Me.ctlFormat.SuspendLayout()
        Me._SSTab1_1.SuspendLayout()
        Me.__SSTab1_1_TabPage0.SuspendLayout()
        Me.__SSTab1_1_TabPage1.SuspendLayout()
        Me.ctlNeuanlage.SuspendLayout()
        Me.__SSTab1_1_TabPage2.SuspendLayout()
        Me.__SSTab1_1_TabPage3.SuspendLayout()
        Me.ctlInhalt.SuspendLayout()
        Me.__SSTab1_1_TabPage4.SuspendLayout()
        Me.__SSTab1_1_TabPage5.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.Info, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Protokoll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Speichern, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctlOutput
        '
        Me.ctlOutput.BackColor = System.Drawing.SystemColors.Control
        Me.ctlOutput.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlOutput.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlOutput.Location = New System.Drawing.Point(8, 212)
        Me.ctlOutput.Name = "ctlOutput"
        Me.ctlOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlOutput.Size = New System.Drawing.Size(153, 25)
        Me.ctlOutput.TabIndex = 35
        Me.ctlOutput.Text = "Exportieren"
        Me.ToolTip1.SetToolTip(Me.ctlOutput, "Exportieren Sie die Datei in das gewählte Format!")
        Me.ctlOutput.UseVisualStyleBackColor = False
        '
        'ctlStImpProc
        '
        Me.ctlStImpProc.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStImpProc.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStImpProc.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStImpProc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStImpProc.Location = New System.Drawing.Point(8, 144)
        Me.ctlStImpProc.Name = "ctlStImpProc"
        Me.ctlStImpProc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStImpProc.Size = New System.Drawing.Size(153, 25)
        Me.ctlStImpProc.TabIndex = 36
        Me.ctlStImpProc.Text = "Datei einlesen"
        Me.ToolTip1.SetToolTip(Me.ctlStImpProc, "Übernehmen Sie die Datei in den Zwischenspeicher!")
        Me.ctlStImpProc.UseVisualStyleBackColor = False
        '
        'ctlStammTest
        '
        Me.ctlStammTest.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStammTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStammTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStammTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStammTest.Location = New System.Drawing.Point(8, 112)
        Me.ctlStammTest.Name = "ctlStammTest"
        Me.ctlStammTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStammTest.Size = New System.Drawing.Size(153, 25)
        Me.ctlStammTest.TabIndex = 37
        Me.ctlStammTest.Text = "Datei testen"
        Me.ToolTip1.SetToolTip(Me.ctlStammTest, "Testen Sie das Format der Datei und sehen Sie sich - Zeile für Zeile - den Inhalt" & _
                    " an!")
        Me.ctlStammTest.UseVisualStyleBackColor = False
        '
        'ctlStImpFileSel
        '
        Me.ctlStImpFileSel.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStImpFileSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStImpFileSel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStImpFileSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStImpFileSel.Location = New System.Drawing.Point(8, 80)
        Me.ctlStImpFileSel.Name = "ctlStImpFileSel"
        Me.ctlStImpFileSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStImpFileSel.Size = New System.Drawing.Size(153, 25)
        Me.ctlStImpFileSel.TabIndex = 39
        Me.ctlStImpFileSel.Text = "Datei auswählen"
        Me.ToolTip1.SetToolTip(Me.ctlStImpFileSel, "Wählen Sie eine Datei, die Sie verarbeiten wollen!")
        Me.ctlStImpFileSel.UseVisualStyleBackColor = False
        '
        'ctlSAbrTest
        '
        Me.ctlSAbrTest.BackColor = System.Drawing.SystemColors.Control
        Me.ctlSAbrTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlSAbrTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSAbrTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlSAbrTest.Location = New System.Drawing.Point(8, 112)
        Me.ctlSAbrTest.Name = "ctlSAbrTest"
        Me.ctlSAbrTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSAbrTest.Size = New System.Drawing.Size(153, 25)
        Me.ctlSAbrTest.TabIndex = 66
        Me.ctlSAbrTest.Text = "Datei testen"
        Me.ToolTip1.SetToolTip(Me.ctlSAbrTest, "Testen Sie das Format der Datei und sehen Sie sich - Zeile für Zeile - den Inhalt" & _
                    " an!")
        Me.ctlSAbrTest.UseVisualStyleBackColor = False
        '
        'ctlPrueflauf
        '
        Me.ctlPrueflauf.BackColor = System.Drawing.SystemColors.Control
        Me.ctlPrueflauf.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlPrueflauf.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPrueflauf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlPrueflauf.Location = New System.Drawing.Point(8, 178)
        Me.ctlPrueflauf.Name = "ctlPrueflauf"
        Me.ctlPrueflauf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlPrueflauf.Size = New System.Drawing.Size(153, 25)
        Me.ctlPrueflauf.TabIndex = 54
        Me.ctlPrueflauf.Text = "Prüflauf"
        Me.ToolTip1.SetToolTip(Me.ctlPrueflauf, "Prüfung der Stammdaten auf logische Richtigkeit")
        Me.ctlPrueflauf.UseVisualStyleBackColor = False
        '
        'ctlStundenWeitereOK
        '
        Me.ctlStundenWeitereOK.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStundenWeitereOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStundenWeitereOK.Enabled = False
        Me.ctlStundenWeitereOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStundenWeitereOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStundenWeitereOK.Location = New System.Drawing.Point(185, 34)
        Me.ctlStundenWeitereOK.Name = "ctlStundenWeitereOK"
        Me.ctlStundenWeitereOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStundenWeitereOK.Size = New System.Drawing.Size(63, 17)
        Me.ctlStundenWeitereOK.TabIndex = 59
        Me.ctlStundenWeitereOK.Text = "Std. Weitere"
        Me.ctlStundenWeitereOK.UseVisualStyleBackColor = False
        '
        'ctlStdBasisOK
        '
        Me.ctlStdBasisOK.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStdBasisOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStdBasisOK.Enabled = False
        Me.ctlStdBasisOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStdBasisOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStdBasisOK.Location = New System.Drawing.Point(185, 15)
        Me.ctlStdBasisOK.Name = "ctlStdBasisOK"
        Me.ctlStdBasisOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStdBasisOK.Size = New System.Drawing.Size(89, 20)
        Me.ctlStdBasisOK.TabIndex = 58
        Me.ctlStdBasisOK.Text = "Std. Basis"
        Me.ctlStdBasisOK.UseVisualStyleBackColor = False
        '
        'ctlVWLOK
        '
        Me.ctlVWLOK.BackColor = System.Drawing.SystemColors.Control
        Me.ctlVWLOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlVWLOK.Enabled = False
        Me.ctlVWLOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlVWLOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlVWLOK.Location = New System.Drawing.Point(105, 34)
        Me.ctlVWLOK.Name = "ctlVWLOK"
        Me.ctlVWLOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlVWLOK.Size = New System.Drawing.Size(74, 17)
        Me.ctlVWLOK.TabIndex = 57
        Me.ctlVWLOK.Text = "VWL"
        Me.ctlVWLOK.UseVisualStyleBackColor = False
        '
        'ctlLohnartenOK
        '
        Me.ctlLohnartenOK.BackColor = System.Drawing.SystemColors.Control
        Me.ctlLohnartenOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlLohnartenOK.Enabled = False
        Me.ctlLohnartenOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlLohnartenOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlLohnartenOK.Location = New System.Drawing.Point(105, 15)
        Me.ctlLohnartenOK.Name = "ctlLohnartenOK"
        Me.ctlLohnartenOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlLohnartenOK.Size = New System.Drawing.Size(113, 20)
        Me.ctlLohnartenOK.TabIndex = 56
        Me.ctlLohnartenOK.Text = "Lohnarten"
        Me.ctlLohnartenOK.UseVisualStyleBackColor = False
        '
        'ctlLohnOK
        '
        Me.ctlLohnOK.BackColor = System.Drawing.SystemColors.Control
        Me.ctlLohnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlLohnOK.Enabled = False
        Me.ctlLohnOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlLohnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlLohnOK.Location = New System.Drawing.Point(6, 34)
        Me.ctlLohnOK.Name = "ctlLohnOK"
        Me.ctlLohnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlLohnOK.Size = New System.Drawing.Size(96, 17)
        Me.ctlLohnOK.TabIndex = 55
        Me.ctlLohnOK.Text = "Std.löhne"
        Me.ctlLohnOK.UseVisualStyleBackColor = False
        '
        'ctlStammOK
        '
        Me.ctlStammOK.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStammOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStammOK.Enabled = False
        Me.ctlStammOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStammOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStammOK.Location = New System.Drawing.Point(6, 15)
        Me.ctlStammOK.Name = "ctlStammOK"
        Me.ctlStammOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStammOK.Size = New System.Drawing.Size(105, 20)
        Me.ctlStammOK.TabIndex = 54
        Me.ctlStammOK.Text = "Stammdaten"
        Me.ctlStammOK.UseVisualStyleBackColor = False
        '
        'ctlFormat
        '
        Me.ctlFormat.BackColor = System.Drawing.SystemColors.Control
        Me.ctlFormat.Controls.Add(Me.ctlFomatWindows)
        Me.ctlFormat.Controls.Add(Me.ctlFormatUnix)
        Me.ctlFormat.Controls.Add(Me.ctlFormatWebOpti)
        Me.ctlFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlFormat.Location = New System.Drawing.Point(8, 299)
        Me.ctlFormat.Name = "ctlFormat"
        Me.ctlFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlFormat.Size = New System.Drawing.Size(233, 57)
        Me.ctlFormat.TabIndex = 2
        Me.ctlFormat.TabStop = False
        Me.ctlFormat.Text = "Dateiformat"
        '
        'ctlFomatWindows
        '
        Me.ctlFomatWindows.BackColor = System.Drawing.SystemColors.Control
        Me.ctlFomatWindows.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlFomatWindows.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlFomatWindows.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlFomatWindows.Location = New System.Drawing.Point(87, 16)
        Me.ctlFomatWindows.Name = "ctlFomatWindows"
        Me.ctlFomatWindows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlFomatWindows.Size = New System.Drawing.Size(83, 25)
        Me.ctlFomatWindows.TabIndex = 5
        Me.ctlFomatWindows.TabStop = True
        Me.ctlFomatWindows.Text = "Windows"
        Me.ctlFomatWindows.UseVisualStyleBackColor = False
        '
        'ctlFormatUnix
        '
        Me.ctlFormatUnix.BackColor = System.Drawing.SystemColors.Control
        Me.ctlFormatUnix.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlFormatUnix.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlFormatUnix.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlFormatUnix.Location = New System.Drawing.Point(170, 16)
        Me.ctlFormatUnix.Name = "ctlFormatUnix"
        Me.ctlFormatUnix.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlFormatUnix.Size = New System.Drawing.Size(57, 25)
        Me.ctlFormatUnix.TabIndex = 4
        Me.ctlFormatUnix.TabStop = True
        Me.ctlFormatUnix.Text = "Unix"
        Me.ctlFormatUnix.UseVisualStyleBackColor = False
        '
        'ctlFormatWebOpti
        '
        Me.ctlFormatWebOpti.BackColor = System.Drawing.SystemColors.Control
        Me.ctlFormatWebOpti.Checked = True
        Me.ctlFormatWebOpti.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlFormatWebOpti.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlFormatWebOpti.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlFormatWebOpti.Location = New System.Drawing.Point(9, 16)
        Me.ctlFormatWebOpti.Name = "ctlFormatWebOpti"
        Me.ctlFormatWebOpti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlFormatWebOpti.Size = New System.Drawing.Size(81, 25)
        Me.ctlFormatWebOpti.TabIndex = 3
        Me.ctlFormatWebOpti.TabStop = True
        Me.ctlFormatWebOpti.Text = "WebOpti"
        Me.ctlFormatWebOpti.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(7, 362)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(601, 17)
        Me.ProgressBar1.TabIndex = 1
        Me.ProgressBar1.Visible = False
        '
        'ctlMsg
        '
        Me.ctlMsg.AcceptsReturn = True
        Me.ctlMsg.BackColor = System.Drawing.SystemColors.Window
        Me.ctlMsg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlMsg.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlMsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlMsg.Location = New System.Drawing.Point(7, 385)
        Me.ctlMsg.MaxLength = 0
        Me.ctlMsg.Multiline = True
        Me.ctlMsg.Name = "ctlMsg"
        Me.ctlMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlMsg.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ctlMsg.Size = New System.Drawing.Size(601, 177)
        Me.ctlMsg.TabIndex = 0
        '
        '_SSTab1_1
        '
        Me._SSTab1_1.Controls.Add(Me.__SSTab1_1_TabPage0)
        Me._SSTab1_1.Controls.Add(Me.__SSTab1_1_TabPage1)
        Me._SSTab1_1.Controls.Add(Me.__SSTab1_1_TabPage2)
        Me._SSTab1_1.Controls.Add(Me.__SSTab1_1_TabPage4)
        Me._SSTab1_1.Controls.Add(Me.__SSTab1_1_TabPage3)
        Me._SSTab1_1.Controls.Add(Me.__SSTab1_1_TabPage5)
        Me._SSTab1_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.SetIndex(Me._SSTab1_1, CType(1, Short))
        Me._SSTab1_1.ItemSize = New System.Drawing.Size(42, 18)
        Me._SSTab1_1.Location = New System.Drawing.Point(8, 27)
        Me._SSTab1_1.Name = "_SSTab1_1"
        Me._SSTab1_1.SelectedIndex = 5
        Me._SSTab1_1.Size = New System.Drawing.Size(601, 274)
        Me._SSTab1_1.TabIndex = 0
        '
        '__SSTab1_1_TabPage0
        '
        Me.__SSTab1_1_TabPage0.BackColor = System.Drawing.Color.Pink
        Me.__SSTab1_1_TabPage0.BackgroundImage = CType(resources.GetObject("__SSTab1_1_TabPage0.BackgroundImage"), System.Drawing.Image)
        Me.__SSTab1_1_TabPage0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.__SSTab1_1_TabPage0.Controls.Add(Me.LinkLabel1)
        Me.__SSTab1_1_TabPage0.Controls.Add(Me.Label13)
        Me.__SSTab1_1_TabPage0.Controls.Add(Me.Label14)
        Me.__SSTab1_1_TabPage0.Controls.Add(Me.ctlOutputFormat)
        Me.__SSTab1_1_TabPage0.Controls.Add(Me.ctlMonat)
        Me.__SSTab1_1_TabPage0.Controls.Add(Me.ctlJahr)
        Me.__SSTab1_1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me.__SSTab1_1_TabPage0.Name = "__SSTab1_1_TabPage0"
        Me.__SSTab1_1_TabPage0.Size = New System.Drawing.Size(593, 248)
        Me.__SSTab1_1_TabPage0.TabIndex = 5
        Me.__SSTab1_1_TabPage0.Text = "Allgemein"
        Me.__SSTab1_1_TabPage0.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel1.Location = New System.Drawing.Point(32, 212)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(138, 16)
        Me.LinkLabel1.TabIndex = 83
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.payroll-vendor.example"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(32, 72)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(153, 25)
        Me.Label13.TabIndex = 81
        Me.Label13.Text = "Ausgabeformat"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(32, 104)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(153, 25)
        Me.Label14.TabIndex = 82
        Me.Label14.Text = "Ausgabezeitraum"
        '
        'ctlOutputFormat
        '
        Me.ctlOutputFormat.BackColor = System.Drawing.SystemColors.Window
        Me.ctlOutputFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlOutputFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOutputFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlOutputFormat.Items.AddRange(New Object() {"Datev L&G", "Datev LODAS", "Voks Lohn", "Sage KHK CL", "SBS"})
        Me.ctlOutputFormat.Location = New System.Drawing.Point(192, 72)
        Me.ctlOutputFormat.Name = "ctlOutputFormat"
        Me.ctlOutputFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlOutputFormat.Size = New System.Drawing.Size(377, 24)
        Me.ctlOutputFormat.TabIndex = 1
        '
        'ctlMonat
        '
        Me.ctlMonat.BackColor = System.Drawing.SystemColors.Window
        Me.ctlMonat.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlMonat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlMonat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlMonat.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.ctlMonat.Location = New System.Drawing.Point(192, 104)
        Me.ctlMonat.MaxDropDownItems = 12
        Me.ctlMonat.Name = "ctlMonat"
        Me.ctlMonat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlMonat.Size = New System.Drawing.Size(73, 24)
        Me.ctlMonat.TabIndex = 79
        '
        'ctlJahr
        '
        Me.ctlJahr.BackColor = System.Drawing.SystemColors.Window
        Me.ctlJahr.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlJahr.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlJahr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlJahr.Items.AddRange(New Object() {"2006", "2007", "2008", "2009", "2010"})
        Me.ctlJahr.Location = New System.Drawing.Point(272, 104)
        Me.ctlJahr.Name = "ctlJahr"
        Me.ctlJahr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlJahr.Size = New System.Drawing.Size(65, 24)
        Me.ctlJahr.TabIndex = 80
        '
        '__SSTab1_1_TabPage1
        '
        Me.__SSTab1_1_TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.__SSTab1_1_TabPage1.BackgroundImage = CType(resources.GetObject("__SSTab1_1_TabPage1.BackgroundImage"), System.Drawing.Image)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlSVNrCheck)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlSVNr)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlPrueflauf)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlNeuanlage)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.Label1)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlProtokoll)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlDatensätze)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlFil)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlOutput)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlStImpProc)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlStammTest)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlStammImpFile)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlStImpFileSel)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlStamm1)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlStamm2)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlFil1)
        Me.__SSTab1_1_TabPage1.Controls.Add(Me.ctlDatensätze1)
        Me.__SSTab1_1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.__SSTab1_1_TabPage1.Name = "__SSTab1_1_TabPage1"
        Me.__SSTab1_1_TabPage1.Size = New System.Drawing.Size(593, 248)
        Me.__SSTab1_1_TabPage1.TabIndex = 0
        Me.__SSTab1_1_TabPage1.Text = "Stammdaten"
        Me.__SSTab1_1_TabPage1.UseVisualStyleBackColor = True
        '
        'ctlSVNrCheck
        '
        Me.ctlSVNrCheck.Location = New System.Drawing.Point(337, 181)
        Me.ctlSVNrCheck.Name = "ctlSVNrCheck"
        Me.ctlSVNrCheck.Size = New System.Drawing.Size(21, 21)
        Me.ctlSVNrCheck.TabIndex = 56
        Me.ctlSVNrCheck.Text = "?"
        Me.ctlSVNrCheck.UseVisualStyleBackColor = True
        Me.ctlSVNrCheck.Visible = False
        '
        'ctlSVNr
        '
        Me.ctlSVNr.Location = New System.Drawing.Point(208, 179)
        Me.ctlSVNr.Name = "ctlSVNr"
        Me.ctlSVNr.Size = New System.Drawing.Size(125, 23)
        Me.ctlSVNr.TabIndex = 55
        Me.ctlSVNr.Visible = False
        '
        'ctlNeuanlage
        '
        Me.ctlNeuanlage.BackColor = System.Drawing.Color.Transparent
        Me.ctlNeuanlage.Controls.Add(Me.ctlNA1)
        Me.ctlNeuanlage.Controls.Add(Me.ctlNA2)
        Me.ctlNeuanlage.Controls.Add(Me.ctlNA3)
        Me.ctlNeuanlage.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlNeuanlage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlNeuanlage.Location = New System.Drawing.Point(376, 167)
        Me.ctlNeuanlage.Name = "ctlNeuanlage"
        Me.ctlNeuanlage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlNeuanlage.Size = New System.Drawing.Size(209, 46)
        Me.ctlNeuanlage.TabIndex = 13
        Me.ctlNeuanlage.TabStop = False
        Me.ctlNeuanlage.Text = "Neuanlage"
        '
        'ctlNA1
        '
        Me.ctlNA1.BackColor = System.Drawing.Color.Transparent
        Me.ctlNA1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlNA1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlNA1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlNA1.Location = New System.Drawing.Point(8, 22)
        Me.ctlNA1.Name = "ctlNA1"
        Me.ctlNA1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlNA1.Size = New System.Drawing.Size(49, 23)
        Me.ctlNA1.TabIndex = 16
        Me.ctlNA1.TabStop = True
        Me.ctlNA1.Text = "Ja"
        Me.ctlNA1.UseVisualStyleBackColor = False
        '
        'ctlNA2
        '
        Me.ctlNA2.BackColor = System.Drawing.Color.Transparent
        Me.ctlNA2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlNA2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlNA2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlNA2.Location = New System.Drawing.Point(64, 22)
        Me.ctlNA2.Name = "ctlNA2"
        Me.ctlNA2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlNA2.Size = New System.Drawing.Size(58, 23)
        Me.ctlNA2.TabIndex = 15
        Me.ctlNA2.TabStop = True
        Me.ctlNA2.Text = "Nein"
        Me.ctlNA2.UseVisualStyleBackColor = False
        '
        'ctlNA3
        '
        Me.ctlNA3.BackColor = System.Drawing.Color.Transparent
        Me.ctlNA3.Checked = True
        Me.ctlNA3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlNA3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlNA3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlNA3.Location = New System.Drawing.Point(128, 22)
        Me.ctlNA3.Name = "ctlNA3"
        Me.ctlNA3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlNA3.Size = New System.Drawing.Size(81, 23)
        Me.ctlNA3.TabIndex = 14
        Me.ctlNA3.TabStop = True
        Me.ctlNA3.Text = "Vorgabe"
        Me.ctlNA3.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(384, 216)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(105, 25)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "Protokollformat:"
        '
        'ctlProtokoll
        '
        Me.ctlProtokoll.BackColor = System.Drawing.SystemColors.Window
        Me.ctlProtokoll.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlProtokoll.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlProtokoll.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlProtokoll.Items.AddRange(New Object() {"lang", "kurz"})
        Me.ctlProtokoll.Location = New System.Drawing.Point(504, 216)
        Me.ctlProtokoll.Name = "ctlProtokoll"
        Me.ctlProtokoll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlProtokoll.Size = New System.Drawing.Size(81, 24)
        Me.ctlProtokoll.TabIndex = 32
        '
        'ctlDatensätze
        '
        Me.ctlDatensätze.AcceptsReturn = True
        Me.ctlDatensätze.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlDatensätze.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlDatensätze.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDatensätze.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlDatensätze.Location = New System.Drawing.Point(520, 144)
        Me.ctlDatensätze.MaxLength = 0
        Me.ctlDatensätze.Name = "ctlDatensätze"
        Me.ctlDatensätze.ReadOnly = True
        Me.ctlDatensätze.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlDatensätze.Size = New System.Drawing.Size(65, 23)
        Me.ctlDatensätze.TabIndex = 33
        Me.ctlDatensätze.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlFil
        '
        Me.ctlFil.AcceptsReturn = True
        Me.ctlFil.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlFil.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlFil.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlFil.Location = New System.Drawing.Point(208, 144)
        Me.ctlFil.MaxLength = 0
        Me.ctlFil.Name = "ctlFil"
        Me.ctlFil.ReadOnly = True
        Me.ctlFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlFil.Size = New System.Drawing.Size(65, 23)
        Me.ctlFil.TabIndex = 34
        Me.ctlFil.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlStammImpFile
        '
        Me.ctlStammImpFile.AcceptsReturn = True
        Me.ctlStammImpFile.BackColor = System.Drawing.SystemColors.Window
        Me.ctlStammImpFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlStammImpFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStammImpFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlStammImpFile.Location = New System.Drawing.Point(168, 80)
        Me.ctlStammImpFile.MaxLength = 0
        Me.ctlStammImpFile.Name = "ctlStammImpFile"
        Me.ctlStammImpFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStammImpFile.Size = New System.Drawing.Size(417, 23)
        Me.ctlStammImpFile.TabIndex = 38
        '
        'ctlStamm1
        '
        Me.ctlStamm1.BackColor = System.Drawing.Color.Transparent
        Me.ctlStamm1.Checked = True
        Me.ctlStamm1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStamm1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStamm1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStamm1.Location = New System.Drawing.Point(8, 52)
        Me.ctlStamm1.Name = "ctlStamm1"
        Me.ctlStamm1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStamm1.Size = New System.Drawing.Size(109, 21)
        Me.ctlStamm1.TabIndex = 52
        Me.ctlStamm1.TabStop = True
        Me.ctlStamm1.Text = "Stammdaten"
        Me.ctlStamm1.UseVisualStyleBackColor = False
        '
        'ctlStamm2
        '
        Me.ctlStamm2.BackColor = System.Drawing.Color.Transparent
        Me.ctlStamm2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStamm2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStamm2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStamm2.Location = New System.Drawing.Point(117, 52)
        Me.ctlStamm2.Name = "ctlStamm2"
        Me.ctlStamm2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStamm2.Size = New System.Drawing.Size(132, 21)
        Me.ctlStamm2.TabIndex = 53
        Me.ctlStamm2.TabStop = True
        Me.ctlStamm2.Text = "Stundenlöhne"
        Me.ctlStamm2.UseVisualStyleBackColor = False
        '
        'ctlFil1
        '
        Me.ctlFil1.BackColor = System.Drawing.Color.Transparent
        Me.ctlFil1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlFil1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlFil1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlFil1.Location = New System.Drawing.Point(168, 148)
        Me.ctlFil1.Name = "ctlFil1"
        Me.ctlFil1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlFil1.Size = New System.Drawing.Size(41, 21)
        Me.ctlFil1.TabIndex = 49
        Me.ctlFil1.Text = "Filiale"
        '
        'ctlDatensätze1
        '
        Me.ctlDatensätze1.BackColor = System.Drawing.Color.Transparent
        Me.ctlDatensätze1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlDatensätze1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDatensätze1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlDatensätze1.Location = New System.Drawing.Point(448, 148)
        Me.ctlDatensätze1.Name = "ctlDatensätze1"
        Me.ctlDatensätze1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlDatensätze1.Size = New System.Drawing.Size(73, 21)
        Me.ctlDatensätze1.TabIndex = 48
        Me.ctlDatensätze1.Text = "Datensätze"
        '
        '__SSTab1_1_TabPage2
        '
        Me.__SSTab1_1_TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.__SSTab1_1_TabPage2.BackgroundImage = CType(resources.GetObject("__SSTab1_1_TabPage2.BackgroundImage"), System.Drawing.Image)
        Me.__SSTab1_1_TabPage2.Controls.Add(Me.Label2)
        Me.__SSTab1_1_TabPage2.Controls.Add(Me.ctlDatensätzeLA)
        Me.__SSTab1_1_TabPage2.Controls.Add(Me.ctlLAImpProc)
        Me.__SSTab1_1_TabPage2.Controls.Add(Me.ctlLATest)
        Me.__SSTab1_1_TabPage2.Controls.Add(Me.ctlLAImpFile)
        Me.__SSTab1_1_TabPage2.Controls.Add(Me.ctlLAImpFileSel)
        Me.__SSTab1_1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.__SSTab1_1_TabPage2.Name = "__SSTab1_1_TabPage2"
        Me.__SSTab1_1_TabPage2.Size = New System.Drawing.Size(593, 248)
        Me.__SSTab1_1_TabPage2.TabIndex = 1
        Me.__SSTab1_1_TabPage2.Text = "Lohnarten"
        Me.__SSTab1_1_TabPage2.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(443, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(78, 25)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Datensätze"
        '
        'ctlDatensätzeLA
        '
        Me.ctlDatensätzeLA.AcceptsReturn = True
        Me.ctlDatensätzeLA.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlDatensätzeLA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlDatensätzeLA.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDatensätzeLA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlDatensätzeLA.Location = New System.Drawing.Point(520, 144)
        Me.ctlDatensätzeLA.MaxLength = 0
        Me.ctlDatensätzeLA.Name = "ctlDatensätzeLA"
        Me.ctlDatensätzeLA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlDatensätzeLA.Size = New System.Drawing.Size(65, 23)
        Me.ctlDatensätzeLA.TabIndex = 27
        Me.ctlDatensätzeLA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlLAImpProc
        '
        Me.ctlLAImpProc.BackColor = System.Drawing.SystemColors.Control
        Me.ctlLAImpProc.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlLAImpProc.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlLAImpProc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlLAImpProc.Location = New System.Drawing.Point(8, 144)
        Me.ctlLAImpProc.Name = "ctlLAImpProc"
        Me.ctlLAImpProc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlLAImpProc.Size = New System.Drawing.Size(153, 25)
        Me.ctlLAImpProc.TabIndex = 28
        Me.ctlLAImpProc.Text = "Datei einlesen"
        Me.ctlLAImpProc.UseVisualStyleBackColor = False
        '
        'ctlLATest
        '
        Me.ctlLATest.BackColor = System.Drawing.SystemColors.Control
        Me.ctlLATest.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlLATest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlLATest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlLATest.Location = New System.Drawing.Point(8, 112)
        Me.ctlLATest.Name = "ctlLATest"
        Me.ctlLATest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlLATest.Size = New System.Drawing.Size(153, 25)
        Me.ctlLATest.TabIndex = 29
        Me.ctlLATest.Text = "Datei testen"
        Me.ctlLATest.UseVisualStyleBackColor = False
        '
        'ctlLAImpFile
        '
        Me.ctlLAImpFile.AcceptsReturn = True
        Me.ctlLAImpFile.BackColor = System.Drawing.SystemColors.Window
        Me.ctlLAImpFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlLAImpFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlLAImpFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlLAImpFile.Location = New System.Drawing.Point(168, 80)
        Me.ctlLAImpFile.MaxLength = 0
        Me.ctlLAImpFile.Name = "ctlLAImpFile"
        Me.ctlLAImpFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlLAImpFile.Size = New System.Drawing.Size(417, 23)
        Me.ctlLAImpFile.TabIndex = 30
        '
        'ctlLAImpFileSel
        '
        Me.ctlLAImpFileSel.BackColor = System.Drawing.SystemColors.Control
        Me.ctlLAImpFileSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlLAImpFileSel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlLAImpFileSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlLAImpFileSel.Location = New System.Drawing.Point(8, 80)
        Me.ctlLAImpFileSel.Name = "ctlLAImpFileSel"
        Me.ctlLAImpFileSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlLAImpFileSel.Size = New System.Drawing.Size(153, 25)
        Me.ctlLAImpFileSel.TabIndex = 31
        Me.ctlLAImpFileSel.Text = "Datei auswählen"
        Me.ctlLAImpFileSel.UseVisualStyleBackColor = False
        '
        '__SSTab1_1_TabPage3
        '
        Me.__SSTab1_1_TabPage3.BackColor = System.Drawing.Color.Transparent
        Me.__SSTab1_1_TabPage3.BackgroundImage = CType(resources.GetObject("__SSTab1_1_TabPage3.BackgroundImage"), System.Drawing.Image)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlAbrechnen)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlStdInJahr)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlStdInMonat)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlStdFil)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlStdVerarbeiten)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlStdImpProc)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlDatensätzeStd)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlStdTest)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlStdImpFile)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlStdImpFileSel)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.StdOptionOne)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.StdOptionTwo)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.ctlInhalt)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.Label6)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.Label3)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.Label5)
        Me.__SSTab1_1_TabPage3.Controls.Add(Me.Label4)
        Me.__SSTab1_1_TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.__SSTab1_1_TabPage3.Name = "__SSTab1_1_TabPage3"
        Me.__SSTab1_1_TabPage3.Size = New System.Drawing.Size(593, 248)
        Me.__SSTab1_1_TabPage3.TabIndex = 2
        Me.__SSTab1_1_TabPage3.Text = "Stunden"
        Me.__SSTab1_1_TabPage3.UseVisualStyleBackColor = True
        '
        'ctlAbrechnen
        '
        Me.ctlAbrechnen.BackColor = System.Drawing.SystemColors.Control
        Me.ctlAbrechnen.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlAbrechnen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAbrechnen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlAbrechnen.Location = New System.Drawing.Point(8, 208)
        Me.ctlAbrechnen.Name = "ctlAbrechnen"
        Me.ctlAbrechnen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlAbrechnen.Size = New System.Drawing.Size(153, 25)
        Me.ctlAbrechnen.TabIndex = 17
        Me.ctlAbrechnen.Text = "Exportieren"
        Me.ctlAbrechnen.UseVisualStyleBackColor = False
        '
        'ctlStdInJahr
        '
        Me.ctlStdInJahr.AcceptsReturn = True
        Me.ctlStdInJahr.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlStdInJahr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlStdInJahr.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStdInJahr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlStdInJahr.Location = New System.Drawing.Point(397, 144)
        Me.ctlStdInJahr.MaxLength = 0
        Me.ctlStdInJahr.Name = "ctlStdInJahr"
        Me.ctlStdInJahr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStdInJahr.Size = New System.Drawing.Size(44, 23)
        Me.ctlStdInJahr.TabIndex = 18
        Me.ctlStdInJahr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlStdInMonat
        '
        Me.ctlStdInMonat.AcceptsReturn = True
        Me.ctlStdInMonat.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlStdInMonat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlStdInMonat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStdInMonat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlStdInMonat.Location = New System.Drawing.Point(327, 144)
        Me.ctlStdInMonat.MaxLength = 0
        Me.ctlStdInMonat.Name = "ctlStdInMonat"
        Me.ctlStdInMonat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStdInMonat.Size = New System.Drawing.Size(34, 23)
        Me.ctlStdInMonat.TabIndex = 19
        Me.ctlStdInMonat.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlStdFil
        '
        Me.ctlStdFil.AcceptsReturn = True
        Me.ctlStdFil.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlStdFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlStdFil.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStdFil.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlStdFil.Location = New System.Drawing.Point(208, 144)
        Me.ctlStdFil.MaxLength = 0
        Me.ctlStdFil.Name = "ctlStdFil"
        Me.ctlStdFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStdFil.Size = New System.Drawing.Size(65, 23)
        Me.ctlStdFil.TabIndex = 20
        Me.ctlStdFil.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlStdVerarbeiten
        '
        Me.ctlStdVerarbeiten.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStdVerarbeiten.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStdVerarbeiten.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStdVerarbeiten.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStdVerarbeiten.Location = New System.Drawing.Point(8, 176)
        Me.ctlStdVerarbeiten.Name = "ctlStdVerarbeiten"
        Me.ctlStdVerarbeiten.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStdVerarbeiten.Size = New System.Drawing.Size(153, 25)
        Me.ctlStdVerarbeiten.TabIndex = 21
        Me.ctlStdVerarbeiten.Text = "Verarbeiten"
        Me.ctlStdVerarbeiten.UseVisualStyleBackColor = False
        '
        'ctlStdImpProc
        '
        Me.ctlStdImpProc.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStdImpProc.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStdImpProc.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStdImpProc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStdImpProc.Location = New System.Drawing.Point(8, 144)
        Me.ctlStdImpProc.Name = "ctlStdImpProc"
        Me.ctlStdImpProc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStdImpProc.Size = New System.Drawing.Size(153, 25)
        Me.ctlStdImpProc.TabIndex = 22
        Me.ctlStdImpProc.Text = "Datei einlesen"
        Me.ctlStdImpProc.UseVisualStyleBackColor = False
        '
        'ctlDatensätzeStd
        '
        Me.ctlDatensätzeStd.AcceptsReturn = True
        Me.ctlDatensätzeStd.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlDatensätzeStd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlDatensätzeStd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDatensätzeStd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlDatensätzeStd.Location = New System.Drawing.Point(520, 144)
        Me.ctlDatensätzeStd.MaxLength = 0
        Me.ctlDatensätzeStd.Name = "ctlDatensätzeStd"
        Me.ctlDatensätzeStd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlDatensätzeStd.Size = New System.Drawing.Size(65, 23)
        Me.ctlDatensätzeStd.TabIndex = 23
        Me.ctlDatensätzeStd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlStdTest
        '
        Me.ctlStdTest.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStdTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStdTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStdTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStdTest.Location = New System.Drawing.Point(8, 112)
        Me.ctlStdTest.Name = "ctlStdTest"
        Me.ctlStdTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStdTest.Size = New System.Drawing.Size(153, 25)
        Me.ctlStdTest.TabIndex = 24
        Me.ctlStdTest.Text = "Datei testen"
        Me.ctlStdTest.UseVisualStyleBackColor = False
        '
        'ctlStdImpFile
        '
        Me.ctlStdImpFile.AcceptsReturn = True
        Me.ctlStdImpFile.BackColor = System.Drawing.SystemColors.Window
        Me.ctlStdImpFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlStdImpFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStdImpFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlStdImpFile.Location = New System.Drawing.Point(168, 80)
        Me.ctlStdImpFile.MaxLength = 0
        Me.ctlStdImpFile.Name = "ctlStdImpFile"
        Me.ctlStdImpFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStdImpFile.Size = New System.Drawing.Size(417, 23)
        Me.ctlStdImpFile.TabIndex = 25
        '
        'ctlStdImpFileSel
        '
        Me.ctlStdImpFileSel.BackColor = System.Drawing.SystemColors.Control
        Me.ctlStdImpFileSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlStdImpFileSel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlStdImpFileSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlStdImpFileSel.Location = New System.Drawing.Point(8, 80)
        Me.ctlStdImpFileSel.Name = "ctlStdImpFileSel"
        Me.ctlStdImpFileSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlStdImpFileSel.Size = New System.Drawing.Size(153, 25)
        Me.ctlStdImpFileSel.TabIndex = 26
        Me.ctlStdImpFileSel.Text = "Datei auswählen"
        Me.ctlStdImpFileSel.UseVisualStyleBackColor = False
        '
        'StdOptionOne
        '
        Me.StdOptionOne.BackColor = System.Drawing.Color.Transparent
        Me.StdOptionOne.Cursor = System.Windows.Forms.Cursors.Default
        Me.StdOptionOne.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StdOptionOne.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StdOptionOne.Location = New System.Drawing.Point(8, 52)
        Me.StdOptionOne.Name = "StdOptionOne"
        Me.StdOptionOne.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StdOptionOne.Size = New System.Drawing.Size(153, 21)
        Me.StdOptionOne.TabIndex = 50
        Me.StdOptionOne.TabStop = True
        Me.StdOptionOne.Text = "Basis-Stundendaten"
        Me.StdOptionOne.UseVisualStyleBackColor = False
        '
        'StdOptionTwo
        '
        Me.StdOptionTwo.BackColor = System.Drawing.Color.Transparent
        Me.StdOptionTwo.Cursor = System.Windows.Forms.Cursors.Default
        Me.StdOptionTwo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StdOptionTwo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StdOptionTwo.Location = New System.Drawing.Point(168, 52)
        Me.StdOptionTwo.Name = "StdOptionTwo"
        Me.StdOptionTwo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StdOptionTwo.Size = New System.Drawing.Size(153, 21)
        Me.StdOptionTwo.TabIndex = 51
        Me.StdOptionTwo.TabStop = True
        Me.StdOptionTwo.Text = "Weitere Lohnarten"
        Me.StdOptionTwo.UseVisualStyleBackColor = False
        '
        'ctlInhalt
        '
        Me.ctlInhalt.BackColor = System.Drawing.Color.Transparent
        Me.ctlInhalt.Controls.Add(Me.ExKomplett)
        Me.ctlInhalt.Controls.Add(Me.ExIRMAZ)
        Me.ctlInhalt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlInhalt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlInhalt.Location = New System.Drawing.Point(194, 192)
        Me.ctlInhalt.Name = "ctlInhalt"
        Me.ctlInhalt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlInhalt.Size = New System.Drawing.Size(167, 41)
        Me.ctlInhalt.TabIndex = 61
        Me.ctlInhalt.TabStop = False
        Me.ctlInhalt.Text = "Inhalt"
        '
        'ExKomplett
        '
        Me.ExKomplett.BackColor = System.Drawing.Color.Transparent
        Me.ExKomplett.Checked = True
        Me.ExKomplett.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExKomplett.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExKomplett.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExKomplett.Location = New System.Drawing.Point(8, 16)
        Me.ExKomplett.Name = "ExKomplett"
        Me.ExKomplett.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExKomplett.Size = New System.Drawing.Size(81, 19)
        Me.ExKomplett.TabIndex = 63
        Me.ExKomplett.TabStop = True
        Me.ExKomplett.Text = "Komplett"
        Me.ExKomplett.UseVisualStyleBackColor = False
        '
        'ExIRMAZ
        '
        Me.ExIRMAZ.BackColor = System.Drawing.Color.Transparent
        Me.ExIRMAZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExIRMAZ.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExIRMAZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExIRMAZ.Location = New System.Drawing.Point(89, 16)
        Me.ExIRMAZ.Name = "ExIRMAZ"
        Me.ExIRMAZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExIRMAZ.Size = New System.Drawing.Size(72, 19)
        Me.ExIRMAZ.TabIndex = 62
        Me.ExIRMAZ.TabStop = True
        Me.ExIRMAZ.Text = "IRMAZ"
        Me.ExIRMAZ.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(367, 148)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(39, 21)
        Me.Label6.TabIndex = 42
        Me.Label6.Text = "Jahr"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(448, 148)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(74, 21)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "Datensätze"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(283, 148)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(54, 21)
        Me.Label5.TabIndex = 43
        Me.Label5.Text = "Monat"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(167, 148)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(41, 21)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "Filiale"
        '
        '__SSTab1_1_TabPage4
        '
        Me.__SSTab1_1_TabPage4.BackColor = System.Drawing.Color.Transparent
        Me.__SSTab1_1_TabPage4.BackgroundImage = CType(resources.GetObject("__SSTab1_1_TabPage4.BackgroundImage"), System.Drawing.Image)
        Me.__SSTab1_1_TabPage4.Controls.Add(Me.ctlDatensätzeVWL)
        Me.__SSTab1_1_TabPage4.Controls.Add(Me.ctlVWLFil)
        Me.__SSTab1_1_TabPage4.Controls.Add(Me.ctlVWLImpProc)
        Me.__SSTab1_1_TabPage4.Controls.Add(Me.ctlVWLTest)
        Me.__SSTab1_1_TabPage4.Controls.Add(Me.ctlVWLImpFile)
        Me.__SSTab1_1_TabPage4.Controls.Add(Me.ctlVWLImpFileSel)
        Me.__SSTab1_1_TabPage4.Controls.Add(Me.Label8)
        Me.__SSTab1_1_TabPage4.Controls.Add(Me.Label7)
        Me.__SSTab1_1_TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.__SSTab1_1_TabPage4.Name = "__SSTab1_1_TabPage4"
        Me.__SSTab1_1_TabPage4.Size = New System.Drawing.Size(593, 248)
        Me.__SSTab1_1_TabPage4.TabIndex = 3
        Me.__SSTab1_1_TabPage4.Text = "VWL"
        Me.__SSTab1_1_TabPage4.UseVisualStyleBackColor = True
        '
        'ctlDatensätzeVWL
        '
        Me.ctlDatensätzeVWL.AcceptsReturn = True
        Me.ctlDatensätzeVWL.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlDatensätzeVWL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlDatensätzeVWL.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDatensätzeVWL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlDatensätzeVWL.Location = New System.Drawing.Point(520, 144)
        Me.ctlDatensätzeVWL.MaxLength = 0
        Me.ctlDatensätzeVWL.Name = "ctlDatensätzeVWL"
        Me.ctlDatensätzeVWL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlDatensätzeVWL.Size = New System.Drawing.Size(65, 23)
        Me.ctlDatensätzeVWL.TabIndex = 7
        Me.ctlDatensätzeVWL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlVWLFil
        '
        Me.ctlVWLFil.AcceptsReturn = True
        Me.ctlVWLFil.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlVWLFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlVWLFil.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlVWLFil.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlVWLFil.Location = New System.Drawing.Point(223, 144)
        Me.ctlVWLFil.MaxLength = 0
        Me.ctlVWLFil.Name = "ctlVWLFil"
        Me.ctlVWLFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlVWLFil.Size = New System.Drawing.Size(65, 23)
        Me.ctlVWLFil.TabIndex = 8
        '
        'ctlVWLImpProc
        '
        Me.ctlVWLImpProc.BackColor = System.Drawing.SystemColors.Control
        Me.ctlVWLImpProc.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlVWLImpProc.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlVWLImpProc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlVWLImpProc.Location = New System.Drawing.Point(8, 144)
        Me.ctlVWLImpProc.Name = "ctlVWLImpProc"
        Me.ctlVWLImpProc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlVWLImpProc.Size = New System.Drawing.Size(153, 25)
        Me.ctlVWLImpProc.TabIndex = 9
        Me.ctlVWLImpProc.Text = "Datei einlesen"
        Me.ctlVWLImpProc.UseVisualStyleBackColor = False
        '
        'ctlVWLTest
        '
        Me.ctlVWLTest.BackColor = System.Drawing.SystemColors.Control
        Me.ctlVWLTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlVWLTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlVWLTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlVWLTest.Location = New System.Drawing.Point(8, 112)
        Me.ctlVWLTest.Name = "ctlVWLTest"
        Me.ctlVWLTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlVWLTest.Size = New System.Drawing.Size(153, 25)
        Me.ctlVWLTest.TabIndex = 10
        Me.ctlVWLTest.Text = "Datei testen"
        Me.ctlVWLTest.UseVisualStyleBackColor = False
        '
        'ctlVWLImpFile
        '
        Me.ctlVWLImpFile.AcceptsReturn = True
        Me.ctlVWLImpFile.BackColor = System.Drawing.SystemColors.Window
        Me.ctlVWLImpFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlVWLImpFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlVWLImpFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlVWLImpFile.Location = New System.Drawing.Point(168, 80)
        Me.ctlVWLImpFile.MaxLength = 0
        Me.ctlVWLImpFile.Name = "ctlVWLImpFile"
        Me.ctlVWLImpFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlVWLImpFile.Size = New System.Drawing.Size(417, 23)
        Me.ctlVWLImpFile.TabIndex = 11
        '
        'ctlVWLImpFileSel
        '
        Me.ctlVWLImpFileSel.BackColor = System.Drawing.SystemColors.Control
        Me.ctlVWLImpFileSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlVWLImpFileSel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlVWLImpFileSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlVWLImpFileSel.Location = New System.Drawing.Point(8, 80)
        Me.ctlVWLImpFileSel.Name = "ctlVWLImpFileSel"
        Me.ctlVWLImpFileSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlVWLImpFileSel.Size = New System.Drawing.Size(153, 25)
        Me.ctlVWLImpFileSel.TabIndex = 12
        Me.ctlVWLImpFileSel.Text = "Datei auswählen"
        Me.ctlVWLImpFileSel.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(441, 148)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(80, 21)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "Datensätze"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(168, 148)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(61, 21)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "Filiale"
        '
        '__SSTab1_1_TabPage5
        '
        Me.__SSTab1_1_TabPage5.BackColor = System.Drawing.Color.Transparent
        Me.__SSTab1_1_TabPage5.BackgroundImage = CType(resources.GetObject("__SSTab1_1_TabPage5.BackgroundImage"), System.Drawing.Image)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.ctlSAbr)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.ctlSAbrJahr)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.ctlSAbrMonat)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.ctlSAbrFil)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.ctlDatensätzeSAbr)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.ctlSAbrImpProc)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.ctlSAbrTest)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.ctlSAbrImpFile)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.ctlSAbrImpFileSel)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.Label12)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.Label11)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.Label10)
        Me.__SSTab1_1_TabPage5.Controls.Add(Me.Label9)
        Me.__SSTab1_1_TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.__SSTab1_1_TabPage5.Name = "__SSTab1_1_TabPage5"
        Me.__SSTab1_1_TabPage5.Size = New System.Drawing.Size(593, 248)
        Me.__SSTab1_1_TabPage5.TabIndex = 4
        Me.__SSTab1_1_TabPage5.Text = "Schätz-Abr."
        Me.__SSTab1_1_TabPage5.UseVisualStyleBackColor = True
        '
        'ctlSAbr
        '
        Me.ctlSAbr.BackColor = System.Drawing.SystemColors.Control
        Me.ctlSAbr.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlSAbr.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSAbr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlSAbr.Location = New System.Drawing.Point(8, 176)
        Me.ctlSAbr.Name = "ctlSAbr"
        Me.ctlSAbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSAbr.Size = New System.Drawing.Size(153, 25)
        Me.ctlSAbr.TabIndex = 77
        Me.ctlSAbr.Text = "Exportieren"
        Me.ctlSAbr.UseVisualStyleBackColor = False
        '
        'ctlSAbrJahr
        '
        Me.ctlSAbrJahr.AcceptsReturn = True
        Me.ctlSAbrJahr.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlSAbrJahr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlSAbrJahr.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSAbrJahr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlSAbrJahr.Location = New System.Drawing.Point(392, 144)
        Me.ctlSAbrJahr.MaxLength = 0
        Me.ctlSAbrJahr.Name = "ctlSAbrJahr"
        Me.ctlSAbrJahr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSAbrJahr.Size = New System.Drawing.Size(49, 23)
        Me.ctlSAbrJahr.TabIndex = 72
        Me.ctlSAbrJahr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlSAbrMonat
        '
        Me.ctlSAbrMonat.AcceptsReturn = True
        Me.ctlSAbrMonat.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlSAbrMonat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlSAbrMonat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSAbrMonat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlSAbrMonat.Location = New System.Drawing.Point(320, 144)
        Me.ctlSAbrMonat.MaxLength = 0
        Me.ctlSAbrMonat.Name = "ctlSAbrMonat"
        Me.ctlSAbrMonat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSAbrMonat.Size = New System.Drawing.Size(33, 23)
        Me.ctlSAbrMonat.TabIndex = 71
        Me.ctlSAbrMonat.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlSAbrFil
        '
        Me.ctlSAbrFil.AcceptsReturn = True
        Me.ctlSAbrFil.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlSAbrFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlSAbrFil.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSAbrFil.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlSAbrFil.Location = New System.Drawing.Point(208, 144)
        Me.ctlSAbrFil.MaxLength = 0
        Me.ctlSAbrFil.Name = "ctlSAbrFil"
        Me.ctlSAbrFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSAbrFil.Size = New System.Drawing.Size(65, 23)
        Me.ctlSAbrFil.TabIndex = 70
        Me.ctlSAbrFil.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlDatensätzeSAbr
        '
        Me.ctlDatensätzeSAbr.AcceptsReturn = True
        Me.ctlDatensätzeSAbr.BackColor = System.Drawing.SystemColors.GrayText
        Me.ctlDatensätzeSAbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlDatensätzeSAbr.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDatensätzeSAbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlDatensätzeSAbr.Location = New System.Drawing.Point(520, 144)
        Me.ctlDatensätzeSAbr.MaxLength = 0
        Me.ctlDatensätzeSAbr.Name = "ctlDatensätzeSAbr"
        Me.ctlDatensätzeSAbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlDatensätzeSAbr.Size = New System.Drawing.Size(65, 23)
        Me.ctlDatensätzeSAbr.TabIndex = 68
        Me.ctlDatensätzeSAbr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlSAbrImpProc
        '
        Me.ctlSAbrImpProc.BackColor = System.Drawing.SystemColors.Control
        Me.ctlSAbrImpProc.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlSAbrImpProc.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSAbrImpProc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlSAbrImpProc.Location = New System.Drawing.Point(8, 144)
        Me.ctlSAbrImpProc.Name = "ctlSAbrImpProc"
        Me.ctlSAbrImpProc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSAbrImpProc.Size = New System.Drawing.Size(153, 25)
        Me.ctlSAbrImpProc.TabIndex = 67
        Me.ctlSAbrImpProc.Text = "Datei einlesen"
        Me.ctlSAbrImpProc.UseVisualStyleBackColor = False
        '
        'ctlSAbrImpFile
        '
        Me.ctlSAbrImpFile.AcceptsReturn = True
        Me.ctlSAbrImpFile.BackColor = System.Drawing.SystemColors.Window
        Me.ctlSAbrImpFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ctlSAbrImpFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSAbrImpFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ctlSAbrImpFile.Location = New System.Drawing.Point(168, 80)
        Me.ctlSAbrImpFile.MaxLength = 0
        Me.ctlSAbrImpFile.Name = "ctlSAbrImpFile"
        Me.ctlSAbrImpFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSAbrImpFile.Size = New System.Drawing.Size(409, 23)
        Me.ctlSAbrImpFile.TabIndex = 65
        '
        'ctlSAbrImpFileSel
        '
        Me.ctlSAbrImpFileSel.BackColor = System.Drawing.SystemColors.Control
        Me.ctlSAbrImpFileSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlSAbrImpFileSel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSAbrImpFileSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlSAbrImpFileSel.Location = New System.Drawing.Point(8, 80)
        Me.ctlSAbrImpFileSel.Name = "ctlSAbrImpFileSel"
        Me.ctlSAbrImpFileSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSAbrImpFileSel.Size = New System.Drawing.Size(153, 25)
        Me.ctlSAbrImpFileSel.TabIndex = 64
        Me.ctlSAbrImpFileSel.Text = "Datei auswählen"
        Me.ctlSAbrImpFileSel.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(360, 148)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(33, 21)
        Me.Label12.TabIndex = 75
        Me.Label12.Text = "Jahr"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(280, 148)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(57, 21)
        Me.Label11.TabIndex = 74
        Me.Label11.Text = "Monat"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(168, 148)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(41, 21)
        Me.Label10.TabIndex = 73
        Me.Label10.Text = "Filiale"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(448, 148)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(73, 21)
        Me.Label9.TabIndex = 69
        Me.Label9.Text = "Datensätze"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.ctlVerarbOK)
        Me.Frame1.Controls.Add(Me.ctlStdBasisOK)
        Me.Frame1.Controls.Add(Me.ctlStundenWeitereOK)
        Me.Frame1.Controls.Add(Me.ctlSAbrOK)
        Me.Frame1.Controls.Add(Me.ctlLohnOK)
        Me.Frame1.Controls.Add(Me.ctlLohnartenOK)
        Me.Frame1.Controls.Add(Me.ctlVWLOK)
        Me.Frame1.Controls.Add(Me.ctlStammOK)
        Me.Frame1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(247, 299)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(361, 57)
        Me.Frame1.TabIndex = 60
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Status"
        '
        'ctlSAbrOK
        '
        Me.ctlSAbrOK.BackColor = System.Drawing.SystemColors.Control
        Me.ctlSAbrOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlSAbrOK.Enabled = False
        Me.ctlSAbrOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSAbrOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlSAbrOK.Location = New System.Drawing.Point(266, 34)
        Me.ctlSAbrOK.Name = "ctlSAbrOK"
        Me.ctlSAbrOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlSAbrOK.Size = New System.Drawing.Size(89, 20)
        Me.ctlSAbrOK.TabIndex = 76
        Me.ctlSAbrOK.Text = "Schätzabr."
        Me.ctlSAbrOK.UseVisualStyleBackColor = False
        '
        '_Info_1
        '
        Me.Info.SetIndex(Me._Info_1, CType(1, Short))
        Me._Info_1.Name = "_Info_1"
        Me._Info_1.Size = New System.Drawing.Size(40, 20)
        Me._Info_1.Text = "Info"
        '
        '_Protokoll_2
        '
        Me._Protokoll_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Speichern_21})
        Me.Protokoll.SetIndex(Me._Protokoll_2, CType(2, Short))
        Me._Protokoll_2.Name = "_Protokoll_2"
        Me._Protokoll_2.Size = New System.Drawing.Size(67, 20)
        Me._Protokoll_2.Text = "Protokoll"
        '
        '_Speichern_21
        '
        Me.Speichern.SetIndex(Me._Speichern_21, CType(21, Short))
        Me._Speichern_21.Name = "_Speichern_21"
        Me._Speichern_21.Size = New System.Drawing.Size(126, 22)
        Me._Speichern_21.Text = "Speichern"
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Info_1, Me._Protokoll_2, Me.UpdatesToolStripMenuItem})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(618, 24)
        Me.MainMenu1.TabIndex = 61
        '
        'UpdatesToolStripMenuItem
        '
        Me.UpdatesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctlUpdateCheck})
        Me.UpdatesToolStripMenuItem.Name = "UpdatesToolStripMenuItem"
        Me.UpdatesToolStripMenuItem.Size = New System.Drawing.Size(62, 20)
        Me.UpdatesToolStripMenuItem.Text = "Updates"
        '
        'ctlUpdateCheck
        '
        Me.ctlUpdateCheck.Name = "ctlUpdateCheck"
        Me.ctlUpdateCheck.Size = New System.Drawing.Size(187, 22)
        Me.ctlUpdateCheck.Text = "nach Updates suchen"
        '
        'ctlVerarbOK
        '
        Me.ctlVerarbOK.BackColor = System.Drawing.SystemColors.Control
        Me.ctlVerarbOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlVerarbOK.Enabled = False
        Me.ctlVerarbOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlVerarbOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlVerarbOK.Location = New System.Drawing.Point(266, 15)
        Me.ctlVerarbOK.Name = "ctlVerarbOK"
        Me.ctlVerarbOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ctlVerarbOK.Size = New System.Drawing.Size(89, 20)
        Me.ctlVerarbOK.TabIndex = 77
        Me.ctlVerarbOK.Text = "Verarb."
        Me.ctlVerarbOK.UseVisualStyleBackColor = False
        '
        'PayrollExportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(618, 570)
        Me.Controls.Add(Me._SSTab1_1)
        Me.Controls.Add(Me.ctlFormat)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ctlMsg)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(11, 57)
        Me.MaximizeBox = False
        Me.Name = "PayrollExportForm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Opti.PM LohnEx .NET"
        Me.ctlFormat.ResumeLayout(False)
        Me._SSTab1_1.ResumeLayout(False)
        Me.__SSTab1_1_TabPage0.ResumeLayout(False)
        Me.__SSTab1_1_TabPage0.PerformLayout()
        Me.__SSTab1_1_TabPage1.ResumeLayout(False)
        Me.__SSTab1_1_TabPage1.PerformLayout()
        Me.ctlNeuanlage.ResumeLayout(False)
        Me.__SSTab1_1_TabPage2.ResumeLayout(False)
        Me.__SSTab1_1_TabPage2.PerformLayout()
        Me.__SSTab1_1_TabPage3.ResumeLayout(False)
        Me.__SSTab1_1_TabPage3.PerformLayout()
        Me.ctlInhalt.ResumeLayout(False)
        Me.__SSTab1_1_TabPage4.ResumeLayout(False)
        Me.__SSTab1_1_TabPage4.PerformLayout()
        Me.__SSTab1_1_TabPage5.ResumeLayout(False)
        Me.__SSTab1_1_TabPage5.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        CType(Me.Info, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Protokoll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Speichern, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
