Partial Class frmIQK
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIQK))
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Grid1 = New System.Windows.Forms.DataGridView
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblStern = New System.Windows.Forms.Label
        Me.lblStandard2 = New System.Windows.Forms.Label
        Me.lblTest2 = New System.Windows.Forms.Label
        Me.lstStandard2 = New System.Windows.Forms.ComboBox
        Me.lstTest2 = New System.Windows.Forms.ComboBox
        Me.lbltxtMethode = New System.Windows.Forms.Label
        Me.lbltxtBereichVon = New System.Windows.Forms.Label
        Me.lbltxtBereichBis = New System.Windows.Forms.Label
        Me.lbltxtGrenzeBis = New System.Windows.Forms.Label
        Me.lbltxtGrenzeVon = New System.Windows.Forms.Label
        Me.lbltxtStandardLOT = New System.Windows.Forms.Label
        Me.lbltxtTestLOT = New System.Windows.Forms.Label
        Me.lbltxtMesswert = New System.Windows.Forms.Label
        Me.lbltxtEinheit = New System.Windows.Forms.Label
        Me.lbltxtSollwert = New System.Windows.Forms.Label
        Me.txtAnlage = New System.Windows.Forms.TextBox
        Me.lblAnlage = New System.Windows.Forms.Label
        Me.lblEinheit = New System.Windows.Forms.Label
        Me.txtStandard = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblLOTStandard = New System.Windows.Forms.Label
        Me.lblLOTTest = New System.Windows.Forms.Label
        Me.lblMesswert = New System.Windows.Forms.Label
        Me.lblGrenzen = New System.Windows.Forms.Label
        Me.lblSollwert = New System.Windows.Forms.Label
        Me.lblStandard = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblBereich = New System.Windows.Forms.Label
        Me.lblMethode = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.chkDatum = New System.Windows.Forms.CheckBox
        Me.rbtSelectedUser = New System.Windows.Forms.RadioButton
        Me.rbtAllUsers = New System.Windows.Forms.RadioButton
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.lblBis = New System.Windows.Forms.Label
        Me.lblAb = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.rbtMonatTagJahr = New System.Windows.Forms.RadioButton
        Me.rbtTagMonatJahr = New System.Windows.Forms.RadioButton
        Me.rbtJahrMonatTag = New System.Windows.Forms.RadioButton
        Me.cmdPreview = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.lstAuswertung = New System.Windows.Forms.ComboBox
        Me.lblEinheit3 = New System.Windows.Forms.Label
        Me.lblToleranz = New System.Windows.Forms.Label
        Me.txtToleranz = New System.Windows.Forms.TextBox
        Me.lblEinheit2 = New System.Windows.Forms.Label
        Me.lblGrenzwert = New System.Windows.Forms.Label
        Me.txtGrenzwert = New System.Windows.Forms.TextBox
        Me.chkUnterschrift = New System.Windows.Forms.CheckBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.lstAuswahl = New System.Windows.Forms.ComboBox
        Me.rbtProbeort = New System.Windows.Forms.RadioButton
        Me.rbtAnwender = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Grid1)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(12, 7)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(885, 250)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Vorhandene Standardmessungen"
        '
        'Grid1
        '
        Me.Grid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid1.Location = New System.Drawing.Point(9, 20)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Grid1.Size = New System.Drawing.Size(865, 223)
        Me.Grid1.TabIndex = 1000
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblStern)
        Me.GroupBox2.Controls.Add(Me.lblStandard2)
        Me.GroupBox2.Controls.Add(Me.lblTest2)
        Me.GroupBox2.Controls.Add(Me.lstStandard2)
        Me.GroupBox2.Controls.Add(Me.lstTest2)
        Me.GroupBox2.Controls.Add(Me.lbltxtMethode)
        Me.GroupBox2.Controls.Add(Me.lbltxtBereichVon)
        Me.GroupBox2.Controls.Add(Me.lbltxtBereichBis)
        Me.GroupBox2.Controls.Add(Me.lbltxtGrenzeBis)
        Me.GroupBox2.Controls.Add(Me.lbltxtGrenzeVon)
        Me.GroupBox2.Controls.Add(Me.lbltxtStandardLOT)
        Me.GroupBox2.Controls.Add(Me.lbltxtTestLOT)
        Me.GroupBox2.Controls.Add(Me.lbltxtMesswert)
        Me.GroupBox2.Controls.Add(Me.lbltxtEinheit)
        Me.GroupBox2.Controls.Add(Me.lbltxtSollwert)
        Me.GroupBox2.Controls.Add(Me.txtAnlage)
        Me.GroupBox2.Controls.Add(Me.lblAnlage)
        Me.GroupBox2.Controls.Add(Me.lblEinheit)
        Me.GroupBox2.Controls.Add(Me.txtStandard)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.lblLOTStandard)
        Me.GroupBox2.Controls.Add(Me.lblLOTTest)
        Me.GroupBox2.Controls.Add(Me.lblMesswert)
        Me.GroupBox2.Controls.Add(Me.lblGrenzen)
        Me.GroupBox2.Controls.Add(Me.lblSollwert)
        Me.GroupBox2.Controls.Add(Me.lblStandard)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.lblBereich)
        Me.GroupBox2.Controls.Add(Me.lblMethode)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(12, 264)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(696, 177)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Testdaten"
        '
        'lblStern
        '
        Me.lblStern.AutoSize = True
        Me.lblStern.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStern.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblStern.Location = New System.Drawing.Point(677, 15)
        Me.lblStern.Name = "lblStern"
        Me.lblStern.Size = New System.Drawing.Size(17, 22)
        Me.lblStern.TabIndex = 5345
        Me.lblStern.Text = "*"
        '
        'lblStandard2
        '
        Me.lblStandard2.AutoSize = True
        Me.lblStandard2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStandard2.ForeColor = System.Drawing.Color.Black
        Me.lblStandard2.Location = New System.Drawing.Point(412, 124)
        Me.lblStandard2.Name = "lblStandard2"
        Me.lblStandard2.Size = New System.Drawing.Size(36, 16)
        Me.lblStandard2.TabIndex = 5344
        Me.lblStandard2.Text = "Std.:"
        '
        'lblTest2
        '
        Me.lblTest2.AutoSize = True
        Me.lblTest2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest2.ForeColor = System.Drawing.Color.Black
        Me.lblTest2.Location = New System.Drawing.Point(411, 96)
        Me.lblTest2.Name = "lblTest2"
        Me.lblTest2.Size = New System.Drawing.Size(36, 16)
        Me.lblTest2.TabIndex = 5343
        Me.lblTest2.Text = "Test:"
        '
        'lstStandard2
        '
        Me.lstStandard2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstStandard2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstStandard2.FormattingEnabled = True
        Me.lstStandard2.Location = New System.Drawing.Point(451, 121)
        Me.lstStandard2.Name = "lstStandard2"
        Me.lstStandard2.Size = New System.Drawing.Size(228, 22)
        Me.lstStandard2.TabIndex = 5342
        '
        'lstTest2
        '
        Me.lstTest2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstTest2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTest2.FormattingEnabled = True
        Me.lstTest2.Location = New System.Drawing.Point(450, 93)
        Me.lstTest2.Name = "lstTest2"
        Me.lstTest2.Size = New System.Drawing.Size(229, 22)
        Me.lstTest2.TabIndex = 5341
        '
        'lbltxtMethode
        '
        Me.lbltxtMethode.AutoSize = True
        Me.lbltxtMethode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtMethode.ForeColor = System.Drawing.Color.Black
        Me.lbltxtMethode.Location = New System.Drawing.Point(229, 41)
        Me.lbltxtMethode.Name = "lbltxtMethode"
        Me.lbltxtMethode.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtMethode.TabIndex = 5050
        Me.lbltxtMethode.Text = "Einheit"
        '
        'lbltxtBereichVon
        '
        Me.lbltxtBereichVon.AutoSize = True
        Me.lbltxtBereichVon.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtBereichVon.ForeColor = System.Drawing.Color.Black
        Me.lbltxtBereichVon.Location = New System.Drawing.Point(296, 124)
        Me.lbltxtBereichVon.Name = "lbltxtBereichVon"
        Me.lbltxtBereichVon.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtBereichVon.TabIndex = 5170
        Me.lbltxtBereichVon.Text = "Einheit"
        '
        'lbltxtBereichBis
        '
        Me.lbltxtBereichBis.AutoSize = True
        Me.lbltxtBereichBis.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtBereichBis.ForeColor = System.Drawing.Color.Black
        Me.lbltxtBereichBis.Location = New System.Drawing.Point(354, 124)
        Me.lbltxtBereichBis.Name = "lbltxtBereichBis"
        Me.lbltxtBereichBis.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtBereichBis.TabIndex = 5210
        Me.lbltxtBereichBis.Text = "Einheit"
        '
        'lbltxtGrenzeBis
        '
        Me.lbltxtGrenzeBis.AutoSize = True
        Me.lbltxtGrenzeBis.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtGrenzeBis.ForeColor = System.Drawing.Color.Black
        Me.lbltxtGrenzeBis.Location = New System.Drawing.Point(354, 96)
        Me.lbltxtGrenzeBis.Name = "lbltxtGrenzeBis"
        Me.lbltxtGrenzeBis.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtGrenzeBis.TabIndex = 5200
        Me.lbltxtGrenzeBis.Text = "Einheit"
        '
        'lbltxtGrenzeVon
        '
        Me.lbltxtGrenzeVon.AutoSize = True
        Me.lbltxtGrenzeVon.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtGrenzeVon.ForeColor = System.Drawing.Color.Black
        Me.lbltxtGrenzeVon.Location = New System.Drawing.Point(296, 96)
        Me.lbltxtGrenzeVon.Name = "lbltxtGrenzeVon"
        Me.lbltxtGrenzeVon.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtGrenzeVon.TabIndex = 5160
        Me.lbltxtGrenzeVon.Text = "Einheit"
        '
        'lbltxtStandardLOT
        '
        Me.lbltxtStandardLOT.AutoSize = True
        Me.lbltxtStandardLOT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtStandardLOT.ForeColor = System.Drawing.Color.Black
        Me.lbltxtStandardLOT.Location = New System.Drawing.Point(563, 151)
        Me.lbltxtStandardLOT.Name = "lbltxtStandardLOT"
        Me.lbltxtStandardLOT.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtStandardLOT.TabIndex = 5190
        Me.lbltxtStandardLOT.Text = "Einheit"
        '
        'lbltxtTestLOT
        '
        Me.lbltxtTestLOT.AutoSize = True
        Me.lbltxtTestLOT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtTestLOT.ForeColor = System.Drawing.Color.Black
        Me.lbltxtTestLOT.Location = New System.Drawing.Point(296, 151)
        Me.lbltxtTestLOT.Name = "lbltxtTestLOT"
        Me.lbltxtTestLOT.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtTestLOT.TabIndex = 5150
        Me.lbltxtTestLOT.Text = "Einheit"
        '
        'lbltxtMesswert
        '
        Me.lbltxtMesswert.AutoSize = True
        Me.lbltxtMesswert.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtMesswert.ForeColor = System.Drawing.Color.Black
        Me.lbltxtMesswert.Location = New System.Drawing.Point(96, 151)
        Me.lbltxtMesswert.Name = "lbltxtMesswert"
        Me.lbltxtMesswert.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtMesswert.TabIndex = 5110
        Me.lbltxtMesswert.Text = "Einheit"
        '
        'lbltxtEinheit
        '
        Me.lbltxtEinheit.AutoSize = True
        Me.lbltxtEinheit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtEinheit.ForeColor = System.Drawing.Color.Black
        Me.lbltxtEinheit.Location = New System.Drawing.Point(96, 124)
        Me.lbltxtEinheit.Name = "lbltxtEinheit"
        Me.lbltxtEinheit.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtEinheit.TabIndex = 5100
        Me.lbltxtEinheit.Text = "Einheit"
        '
        'lbltxtSollwert
        '
        Me.lbltxtSollwert.AutoSize = True
        Me.lbltxtSollwert.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltxtSollwert.ForeColor = System.Drawing.Color.Black
        Me.lbltxtSollwert.Location = New System.Drawing.Point(96, 96)
        Me.lbltxtSollwert.Name = "lbltxtSollwert"
        Me.lbltxtSollwert.Size = New System.Drawing.Size(48, 16)
        Me.lbltxtSollwert.TabIndex = 5090
        Me.lbltxtSollwert.Text = "Einheit"
        '
        'txtAnlage
        '
        Me.txtAnlage.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAnlage.Location = New System.Drawing.Point(231, 12)
        Me.txtAnlage.Name = "txtAnlage"
        Me.txtAnlage.Size = New System.Drawing.Size(448, 22)
        Me.txtAnlage.TabIndex = 100
        Me.txtAnlage.Text = "XXXXX"
        '
        'lblAnlage
        '
        Me.lblAnlage.AutoSize = True
        Me.lblAnlage.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnlage.ForeColor = System.Drawing.Color.Black
        Me.lblAnlage.Location = New System.Drawing.Point(14, 18)
        Me.lblAnlage.Name = "lblAnlage"
        Me.lblAnlage.Size = New System.Drawing.Size(156, 16)
        Me.lblAnlage.TabIndex = 5020
        Me.lblAnlage.Text = "Abwasseranlage / Firma :"
        '
        'lblEinheit
        '
        Me.lblEinheit.AutoSize = True
        Me.lblEinheit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEinheit.ForeColor = System.Drawing.Color.Black
        Me.lblEinheit.Location = New System.Drawing.Point(14, 124)
        Me.lblEinheit.Name = "lblEinheit"
        Me.lblEinheit.Size = New System.Drawing.Size(48, 16)
        Me.lblEinheit.TabIndex = 5070
        Me.lblEinheit.Text = "Einheit"
        '
        'txtStandard
        '
        Me.txtStandard.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStandard.Location = New System.Drawing.Point(231, 62)
        Me.txtStandard.Name = "txtStandard"
        Me.txtStandard.Size = New System.Drawing.Size(448, 22)
        Me.txtStandard.TabIndex = 110
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(342, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(12, 16)
        Me.Label10.TabIndex = 5310
        Me.Label10.Text = "-"
        '
        'lblLOTStandard
        '
        Me.lblLOTStandard.AutoSize = True
        Me.lblLOTStandard.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLOTStandard.ForeColor = System.Drawing.Color.Black
        Me.lblLOTStandard.Location = New System.Drawing.Point(448, 151)
        Me.lblLOTStandard.Name = "lblLOTStandard"
        Me.lblLOTStandard.Size = New System.Drawing.Size(88, 16)
        Me.lblLOTStandard.TabIndex = 5180
        Me.lblLOTStandard.Text = "Standard LOT"
        '
        'lblLOTTest
        '
        Me.lblLOTTest.AutoSize = True
        Me.lblLOTTest.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLOTTest.ForeColor = System.Drawing.Color.Black
        Me.lblLOTTest.Location = New System.Drawing.Point(179, 151)
        Me.lblLOTTest.Name = "lblLOTTest"
        Me.lblLOTTest.Size = New System.Drawing.Size(60, 16)
        Me.lblLOTTest.TabIndex = 5120
        Me.lblLOTTest.Text = "Test LOT"
        '
        'lblMesswert
        '
        Me.lblMesswert.AutoSize = True
        Me.lblMesswert.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMesswert.ForeColor = System.Drawing.Color.Black
        Me.lblMesswert.Location = New System.Drawing.Point(14, 151)
        Me.lblMesswert.Name = "lblMesswert"
        Me.lblMesswert.Size = New System.Drawing.Size(64, 16)
        Me.lblMesswert.TabIndex = 5080
        Me.lblMesswert.Text = "Messwert"
        '
        'lblGrenzen
        '
        Me.lblGrenzen.AutoSize = True
        Me.lblGrenzen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGrenzen.ForeColor = System.Drawing.Color.Black
        Me.lblGrenzen.Location = New System.Drawing.Point(179, 96)
        Me.lblGrenzen.Name = "lblGrenzen"
        Me.lblGrenzen.Size = New System.Drawing.Size(98, 16)
        Me.lblGrenzen.TabIndex = 5130
        Me.lblGrenzen.Text = "Kontrollgrenzen"
        '
        'lblSollwert
        '
        Me.lblSollwert.AutoSize = True
        Me.lblSollwert.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSollwert.ForeColor = System.Drawing.Color.Black
        Me.lblSollwert.Location = New System.Drawing.Point(12, 96)
        Me.lblSollwert.Name = "lblSollwert"
        Me.lblSollwert.Size = New System.Drawing.Size(54, 16)
        Me.lblSollwert.TabIndex = 5060
        Me.lblSollwert.Text = "Sollwert"
        '
        'lblStandard
        '
        Me.lblStandard.AutoSize = True
        Me.lblStandard.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStandard.ForeColor = System.Drawing.Color.Black
        Me.lblStandard.Location = New System.Drawing.Point(14, 65)
        Me.lblStandard.Name = "lblStandard"
        Me.lblStandard.Size = New System.Drawing.Size(171, 16)
        Me.lblStandard.TabIndex = 5040
        Me.lblStandard.Text = "Bezeichnung des Standards"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(342, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(12, 16)
        Me.Label3.TabIndex = 5340
        Me.Label3.Text = "-"
        '
        'lblBereich
        '
        Me.lblBereich.AutoSize = True
        Me.lblBereich.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBereich.ForeColor = System.Drawing.Color.Black
        Me.lblBereich.Location = New System.Drawing.Point(179, 124)
        Me.lblBereich.Name = "lblBereich"
        Me.lblBereich.Size = New System.Drawing.Size(82, 16)
        Me.lblBereich.TabIndex = 5140
        Me.lblBereich.Text = "Messbereich"
        '
        'lblMethode
        '
        Me.lblMethode.AutoSize = True
        Me.lblMethode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMethode.ForeColor = System.Drawing.Color.Black
        Me.lblMethode.Location = New System.Drawing.Point(14, 42)
        Me.lblMethode.Name = "lblMethode"
        Me.lblMethode.Size = New System.Drawing.Size(207, 16)
        Me.lblMethode.TabIndex = 5030
        Me.lblMethode.Text = "Bezeichnung der Betriebsmethode"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkDatum)
        Me.GroupBox3.Controls.Add(Me.rbtSelectedUser)
        Me.GroupBox3.Controls.Add(Me.rbtAllUsers)
        Me.GroupBox3.Controls.Add(Me.DateTimePicker2)
        Me.GroupBox3.Controls.Add(Me.DateTimePicker1)
        Me.GroupBox3.Controls.Add(Me.lblBis)
        Me.GroupBox3.Controls.Add(Me.lblAb)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(12, 447)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(506, 80)
        Me.GroupBox3.TabIndex = 2034
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Auswahl"
        '
        'chkDatum
        '
        Me.chkDatum.AutoSize = True
        Me.chkDatum.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDatum.ForeColor = System.Drawing.Color.Black
        Me.chkDatum.Location = New System.Drawing.Point(15, 56)
        Me.chkDatum.Name = "chkDatum"
        Me.chkDatum.Size = New System.Drawing.Size(97, 20)
        Me.chkDatum.TabIndex = 140
        Me.chkDatum.Text = "nach Datum"
        Me.chkDatum.UseVisualStyleBackColor = True
        '
        'rbtSelectedUser
        '
        Me.rbtSelectedUser.AutoSize = True
        Me.rbtSelectedUser.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtSelectedUser.ForeColor = System.Drawing.Color.Black
        Me.rbtSelectedUser.Location = New System.Drawing.Point(15, 35)
        Me.rbtSelectedUser.Name = "rbtSelectedUser"
        Me.rbtSelectedUser.Size = New System.Drawing.Size(141, 20)
        Me.rbtSelectedUser.TabIndex = 130
        Me.rbtSelectedUser.Text = "gewählter Anwender"
        Me.rbtSelectedUser.UseVisualStyleBackColor = True
        '
        'rbtAllUsers
        '
        Me.rbtAllUsers.AutoSize = True
        Me.rbtAllUsers.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtAllUsers.ForeColor = System.Drawing.Color.Black
        Me.rbtAllUsers.Location = New System.Drawing.Point(15, 15)
        Me.rbtAllUsers.Name = "rbtAllUsers"
        Me.rbtAllUsers.Size = New System.Drawing.Size(106, 20)
        Me.rbtAllUsers.TabIndex = 120
        Me.rbtAllUsers.Text = "alle Anwender"
        Me.rbtAllUsers.UseVisualStyleBackColor = True
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.Enabled = False
        Me.DateTimePicker2.Location = New System.Drawing.Point(248, 38)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.Size = New System.Drawing.Size(253, 22)
        Me.DateTimePicker2.TabIndex = 160
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Enabled = False
        Me.DateTimePicker1.Location = New System.Drawing.Point(248, 11)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(253, 22)
        Me.DateTimePicker1.TabIndex = 150
        '
        'lblBis
        '
        Me.lblBis.AutoSize = True
        Me.lblBis.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBis.ForeColor = System.Drawing.Color.Black
        Me.lblBis.Location = New System.Drawing.Point(192, 38)
        Me.lblBis.Name = "lblBis"
        Me.lblBis.Size = New System.Drawing.Size(48, 16)
        Me.lblBis.TabIndex = 5010
        Me.lblBis.Text = "Einheit"
        '
        'lblAb
        '
        Me.lblAb.AutoSize = True
        Me.lblAb.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAb.ForeColor = System.Drawing.Color.Black
        Me.lblAb.Location = New System.Drawing.Point(192, 15)
        Me.lblAb.Name = "lblAb"
        Me.lblAb.Size = New System.Drawing.Size(48, 16)
        Me.lblAb.TabIndex = 5000
        Me.lblAb.Text = "Einheit"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbtMonatTagJahr)
        Me.GroupBox4.Controls.Add(Me.rbtTagMonatJahr)
        Me.GroupBox4.Controls.Add(Me.rbtJahrMonatTag)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(525, 447)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(183, 80)
        Me.GroupBox4.TabIndex = 2035
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Datumsformat"
        '
        'rbtMonatTagJahr
        '
        Me.rbtMonatTagJahr.AutoSize = True
        Me.rbtMonatTagJahr.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtMonatTagJahr.ForeColor = System.Drawing.Color.Black
        Me.rbtMonatTagJahr.Location = New System.Drawing.Point(22, 55)
        Me.rbtMonatTagJahr.Name = "rbtMonatTagJahr"
        Me.rbtMonatTagJahr.Size = New System.Drawing.Size(98, 20)
        Me.rbtMonatTagJahr.TabIndex = 190
        Me.rbtMonatTagJahr.TabStop = True
        Me.rbtMonatTagJahr.Text = "mm.dd.yyyy"
        Me.rbtMonatTagJahr.UseVisualStyleBackColor = True
        '
        'rbtTagMonatJahr
        '
        Me.rbtTagMonatJahr.AutoSize = True
        Me.rbtTagMonatJahr.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtTagMonatJahr.ForeColor = System.Drawing.Color.Black
        Me.rbtTagMonatJahr.Location = New System.Drawing.Point(22, 17)
        Me.rbtTagMonatJahr.Name = "rbtTagMonatJahr"
        Me.rbtTagMonatJahr.Size = New System.Drawing.Size(98, 20)
        Me.rbtTagMonatJahr.TabIndex = 170
        Me.rbtTagMonatJahr.TabStop = True
        Me.rbtTagMonatJahr.Text = "dd.mm.yyyy"
        Me.rbtTagMonatJahr.UseVisualStyleBackColor = True
        '
        'rbtJahrMonatTag
        '
        Me.rbtJahrMonatTag.AutoSize = True
        Me.rbtJahrMonatTag.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtJahrMonatTag.ForeColor = System.Drawing.Color.Black
        Me.rbtJahrMonatTag.Location = New System.Drawing.Point(22, 36)
        Me.rbtJahrMonatTag.Name = "rbtJahrMonatTag"
        Me.rbtJahrMonatTag.Size = New System.Drawing.Size(98, 20)
        Me.rbtJahrMonatTag.TabIndex = 180
        Me.rbtJahrMonatTag.TabStop = True
        Me.rbtJahrMonatTag.Text = "yyyy-mm-dd"
        Me.rbtJahrMonatTag.UseVisualStyleBackColor = True
        '
        'cmdPreview
        '
        Me.cmdPreview.Image = My.Resources.Resources.lupeohne
        Me.cmdPreview.Location = New System.Drawing.Point(15, 532)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(40, 40)
        Me.cmdPreview.TabIndex = 301
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(72, 532)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 5065
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Image = My.Resources.Resources.ende
        Me.cmdClose.Location = New System.Drawing.Point(133, 532)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(40, 40)
        Me.cmdClose.TabIndex = 5066
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.lstAuswertung)
        Me.GroupBox6.Controls.Add(Me.lblEinheit3)
        Me.GroupBox6.Controls.Add(Me.lblToleranz)
        Me.GroupBox6.Controls.Add(Me.txtToleranz)
        Me.GroupBox6.Controls.Add(Me.lblEinheit2)
        Me.GroupBox6.Controls.Add(Me.lblGrenzwert)
        Me.GroupBox6.Controls.Add(Me.txtGrenzwert)
        Me.GroupBox6.Controls.Add(Me.chkUnterschrift)
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox6.Location = New System.Drawing.Point(714, 264)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(183, 177)
        Me.GroupBox6.TabIndex = 5065
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Optionen"
        '
        'lstAuswertung
        '
        Me.lstAuswertung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstAuswertung.FormattingEnabled = True
        Me.lstAuswertung.Location = New System.Drawing.Point(6, 22)
        Me.lstAuswertung.Name = "lstAuswertung"
        Me.lstAuswertung.Size = New System.Drawing.Size(162, 24)
        Me.lstAuswertung.TabIndex = 5196
        '
        'lblEinheit3
        '
        Me.lblEinheit3.AutoSize = True
        Me.lblEinheit3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEinheit3.ForeColor = System.Drawing.Color.Black
        Me.lblEinheit3.Location = New System.Drawing.Point(87, 138)
        Me.lblEinheit3.Name = "lblEinheit3"
        Me.lblEinheit3.Size = New System.Drawing.Size(48, 16)
        Me.lblEinheit3.TabIndex = 5195
        Me.lblEinheit3.Text = "Einheit"
        '
        'lblToleranz
        '
        Me.lblToleranz.AutoSize = True
        Me.lblToleranz.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToleranz.ForeColor = System.Drawing.Color.Black
        Me.lblToleranz.Location = New System.Drawing.Point(9, 119)
        Me.lblToleranz.Name = "lblToleranz"
        Me.lblToleranz.Size = New System.Drawing.Size(56, 16)
        Me.lblToleranz.TabIndex = 5194
        Me.lblToleranz.Text = "Toleranz"
        '
        'txtToleranz
        '
        Me.txtToleranz.Location = New System.Drawing.Point(12, 135)
        Me.txtToleranz.Name = "txtToleranz"
        Me.txtToleranz.Size = New System.Drawing.Size(59, 22)
        Me.txtToleranz.TabIndex = 5193
        '
        'lblEinheit2
        '
        Me.lblEinheit2.AutoSize = True
        Me.lblEinheit2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEinheit2.ForeColor = System.Drawing.Color.Black
        Me.lblEinheit2.Location = New System.Drawing.Point(87, 95)
        Me.lblEinheit2.Name = "lblEinheit2"
        Me.lblEinheit2.Size = New System.Drawing.Size(48, 16)
        Me.lblEinheit2.TabIndex = 5192
        Me.lblEinheit2.Text = "Einheit"
        '
        'lblGrenzwert
        '
        Me.lblGrenzwert.AutoSize = True
        Me.lblGrenzwert.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGrenzwert.ForeColor = System.Drawing.Color.Black
        Me.lblGrenzwert.Location = New System.Drawing.Point(8, 76)
        Me.lblGrenzwert.Name = "lblGrenzwert"
        Me.lblGrenzwert.Size = New System.Drawing.Size(67, 16)
        Me.lblGrenzwert.TabIndex = 5191
        Me.lblGrenzwert.Text = "Grenzwert"
        '
        'txtGrenzwert
        '
        Me.txtGrenzwert.Location = New System.Drawing.Point(11, 92)
        Me.txtGrenzwert.Name = "txtGrenzwert"
        Me.txtGrenzwert.Size = New System.Drawing.Size(59, 22)
        Me.txtGrenzwert.TabIndex = 5016
        '
        'chkUnterschrift
        '
        Me.chkUnterschrift.AutoSize = True
        Me.chkUnterschrift.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUnterschrift.ForeColor = System.Drawing.Color.Black
        Me.chkUnterschrift.Location = New System.Drawing.Point(7, 54)
        Me.chkUnterschrift.Name = "chkUnterschrift"
        Me.chkUnterschrift.Size = New System.Drawing.Size(148, 20)
        Me.chkUnterschrift.TabIndex = 5015
        Me.chkUnterschrift.Text = "Anwenderunterschrift"
        Me.chkUnterschrift.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lstAuswahl)
        Me.GroupBox7.Controls.Add(Me.rbtProbeort)
        Me.GroupBox7.Controls.Add(Me.rbtAnwender)
        Me.GroupBox7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox7.Location = New System.Drawing.Point(714, 447)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(183, 80)
        Me.GroupBox7.TabIndex = 5066
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Auswahl nach"
        '
        'lstAuswahl
        '
        Me.lstAuswahl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstAuswahl.FormattingEnabled = True
        Me.lstAuswahl.Location = New System.Drawing.Point(6, 53)
        Me.lstAuswahl.Name = "lstAuswahl"
        Me.lstAuswahl.Size = New System.Drawing.Size(171, 24)
        Me.lstAuswahl.TabIndex = 5073
        '
        'rbtProbeort
        '
        Me.rbtProbeort.AutoSize = True
        Me.rbtProbeort.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtProbeort.ForeColor = System.Drawing.Color.Black
        Me.rbtProbeort.Location = New System.Drawing.Point(6, 34)
        Me.rbtProbeort.Name = "rbtProbeort"
        Me.rbtProbeort.Size = New System.Drawing.Size(75, 20)
        Me.rbtProbeort.TabIndex = 5072
        Me.rbtProbeort.Text = "Probeort"
        Me.rbtProbeort.UseVisualStyleBackColor = True
        '
        'rbtAnwender
        '
        Me.rbtAnwender.AutoSize = True
        Me.rbtAnwender.Checked = True
        Me.rbtAnwender.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtAnwender.ForeColor = System.Drawing.Color.Black
        Me.rbtAnwender.Location = New System.Drawing.Point(6, 16)
        Me.rbtAnwender.Name = "rbtAnwender"
        Me.rbtAnwender.Size = New System.Drawing.Size(83, 20)
        Me.rbtAnwender.TabIndex = 5071
        Me.rbtAnwender.TabStop = True
        Me.rbtAnwender.Text = "Anwender"
        Me.rbtAnwender.UseVisualStyleBackColor = True
        '
        'frmIQK
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(905, 578)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.cmdPreview)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIQK"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmIQK"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
