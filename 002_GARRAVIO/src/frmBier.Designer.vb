Partial Class frmBier
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist NICHT möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBier))
        Me.txtErgebnis = New System.Windows.Forms.TextBox()
        Me.lblErgebnis = New System.Windows.Forms.Label()
        Me.lblTestname = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblEx42 = New System.Windows.Forms.Label()
        Me.lblEx32 = New System.Windows.Forms.Label()
        Me.lblEx22 = New System.Windows.Forms.Label()
        Me.lblEx12 = New System.Windows.Forms.Label()
        Me.lblEx41 = New System.Windows.Forms.Label()
        Me.lblEx31 = New System.Windows.Forms.Label()
        Me.lblEx21 = New System.Windows.Forms.Label()
        Me.lblEx11 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdOpenOffice = New System.Windows.Forms.Button()
        Me.cmdExcel = New System.Windows.Forms.Button()
        Me.chkKorrekturwert = New System.Windows.Forms.CheckBox()
        Me.cmdWeiter = New System.Windows.Forms.Button()
        Me.chkKüvettenkennung = New System.Windows.Forms.CheckBox()
        Me.chkUseList = New System.Windows.Forms.CheckBox()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.chkSave = New System.Windows.Forms.CheckBox()
        Me.cmdSaveNewStandard = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rdbASBC = New System.Windows.Forms.RadioButton()
        Me.rdbEBC = New System.Windows.Forms.RadioButton()
        Me.lbl40mm = New System.Windows.Forms.Label()
        Me.chk50mm = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtKüvette = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblWellenlänge = New System.Windows.Forms.Label()
        Me.lblVolumen = New System.Windows.Forms.Label()
        Me.txtVolumen = New System.Windows.Forms.TextBox()
        Me.txtFaktor = New System.Windows.Forms.TextBox()
        Me.lblFaktor = New System.Windows.Forms.Label()
        Me.lblProbe = New System.Windows.Forms.Label()
        Me.txtProbe = New System.Windows.Forms.TextBox()
        Me.rbtBier = New System.Windows.Forms.RadioButton()
        Me.rbtWuerze = New System.Windows.Forms.RadioButton()
        Me.lstTest = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtErgebnis
        '
        Me.txtErgebnis.Location = New System.Drawing.Point(617, 9)
        Me.txtErgebnis.Multiline = True
        Me.txtErgebnis.Name = "txtErgebnis"
        Me.txtErgebnis.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErgebnis.Size = New System.Drawing.Size(348, 488)
        Me.txtErgebnis.TabIndex = 0
        '
        'lblErgebnis
        '
        Me.lblErgebnis.AutoSize = True
        Me.lblErgebnis.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErgebnis.ForeColor = System.Drawing.Color.Navy
        Me.lblErgebnis.Location = New System.Drawing.Point(21, 78)
        Me.lblErgebnis.Name = "lblErgebnis"
        Me.lblErgebnis.Size = New System.Drawing.Size(116, 29)
        Me.lblErgebnis.TabIndex = 1276
        Me.lblErgebnis.Text = "Ergebnis"
        '
        'lblTestname
        '
        Me.lblTestname.AutoSize = True
        Me.lblTestname.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTestname.ForeColor = System.Drawing.Color.Navy
        Me.lblTestname.Location = New System.Drawing.Point(12, 277)
        Me.lblTestname.Name = "lblTestname"
        Me.lblTestname.Size = New System.Drawing.Size(108, 24)
        Me.lblTestname.TabIndex = 1282
        Me.lblTestname.Text = "Testname"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblEx42)
        Me.GroupBox1.Controls.Add(Me.lblEx32)
        Me.GroupBox1.Controls.Add(Me.lblEx22)
        Me.GroupBox1.Controls.Add(Me.lblEx12)
        Me.GroupBox1.Controls.Add(Me.lblEx41)
        Me.GroupBox1.Controls.Add(Me.lblEx31)
        Me.GroupBox1.Controls.Add(Me.lblEx21)
        Me.GroupBox1.Controls.Add(Me.lblEx11)
        Me.GroupBox1.Controls.Add(Me.lblErgebnis)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(12, 304)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(599, 118)
        Me.GroupBox1.TabIndex = 1291
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'lblEx42
        '
        Me.lblEx42.AutoSize = True
        Me.lblEx42.Location = New System.Drawing.Point(373, 47)
        Me.lblEx42.Name = "lblEx42"
        Me.lblEx42.Size = New System.Drawing.Size(73, 16)
        Me.lblEx42.TabIndex = 10018
        Me.lblEx42.Text = "E(415nm) :"
        '
        'lblEx32
        '
        Me.lblEx32.AutoSize = True
        Me.lblEx32.Location = New System.Drawing.Point(373, 24)
        Me.lblEx32.Name = "lblEx32"
        Me.lblEx32.Size = New System.Drawing.Size(73, 16)
        Me.lblEx32.TabIndex = 10017
        Me.lblEx32.Text = "E(415nm) :"
        '
        'lblEx22
        '
        Me.lblEx22.AutoSize = True
        Me.lblEx22.Location = New System.Drawing.Point(95, 47)
        Me.lblEx22.Name = "lblEx22"
        Me.lblEx22.Size = New System.Drawing.Size(73, 16)
        Me.lblEx22.TabIndex = 10016
        Me.lblEx22.Text = "E(415nm) :"
        '
        'lblEx12
        '
        Me.lblEx12.AutoSize = True
        Me.lblEx12.Location = New System.Drawing.Point(95, 24)
        Me.lblEx12.Name = "lblEx12"
        Me.lblEx12.Size = New System.Drawing.Size(73, 16)
        Me.lblEx12.TabIndex = 10015
        Me.lblEx12.Text = "E(415nm) :"
        '
        'lblEx41
        '
        Me.lblEx41.AutoSize = True
        Me.lblEx41.Location = New System.Drawing.Point(293, 47)
        Me.lblEx41.Name = "lblEx41"
        Me.lblEx41.Size = New System.Drawing.Size(73, 16)
        Me.lblEx41.TabIndex = 10014
        Me.lblEx41.Text = "E(415nm) :"
        '
        'lblEx31
        '
        Me.lblEx31.AutoSize = True
        Me.lblEx31.Location = New System.Drawing.Point(293, 24)
        Me.lblEx31.Name = "lblEx31"
        Me.lblEx31.Size = New System.Drawing.Size(73, 16)
        Me.lblEx31.TabIndex = 10013
        Me.lblEx31.Text = "E(415nm) :"
        '
        'lblEx21
        '
        Me.lblEx21.AutoSize = True
        Me.lblEx21.Location = New System.Drawing.Point(8, 47)
        Me.lblEx21.Name = "lblEx21"
        Me.lblEx21.Size = New System.Drawing.Size(73, 16)
        Me.lblEx21.TabIndex = 10012
        Me.lblEx21.Text = "E(415nm) :"
        '
        'lblEx11
        '
        Me.lblEx11.AutoSize = True
        Me.lblEx11.Location = New System.Drawing.Point(8, 24)
        Me.lblEx11.Name = "lblEx11"
        Me.lblEx11.Size = New System.Drawing.Size(73, 16)
        Me.lblEx11.TabIndex = 10011
        Me.lblEx11.Text = "E(415nm) :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(12, 424)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(599, 73)
        Me.GroupBox2.TabIndex = 10011
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdOpenOffice)
        Me.GroupBox3.Controls.Add(Me.cmdExcel)
        Me.GroupBox3.Controls.Add(Me.chkKorrekturwert)
        Me.GroupBox3.Controls.Add(Me.cmdWeiter)
        Me.GroupBox3.Controls.Add(Me.chkKüvettenkennung)
        Me.GroupBox3.Controls.Add(Me.chkUseList)
        Me.GroupBox3.Controls.Add(Me.cmdStop)
        Me.GroupBox3.Controls.Add(Me.chkSave)
        Me.GroupBox3.Controls.Add(Me.cmdSaveNewStandard)
        Me.GroupBox3.Controls.Add(Me.cmdOK)
        Me.GroupBox3.Controls.Add(Me.cmdPrint)
        Me.GroupBox3.Controls.Add(Me.cmdAbbrechen)
        Me.GroupBox3.Controls.Add(Me.cmdCopy)
        Me.GroupBox3.Location = New System.Drawing.Point(377, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(234, 268)
        Me.GroupBox3.TabIndex = 10012
        Me.GroupBox3.TabStop = False
        '
        'cmdOpenOffice
        '
        Me.cmdOpenOffice.Image = My.Resources.Resources.ods
        Me.cmdOpenOffice.Location = New System.Drawing.Point(156, 56)
        Me.cmdOpenOffice.Name = "cmdOpenOffice"
        Me.cmdOpenOffice.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenOffice.TabIndex = 10018
        Me.cmdOpenOffice.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Image = My.Resources.Resources.excel3
        Me.cmdExcel.Location = New System.Drawing.Point(156, 13)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(40, 40)
        Me.cmdExcel.TabIndex = 10019
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'chkKorrekturwert
        '
        Me.chkKorrekturwert.AutoSize = True
        Me.chkKorrekturwert.Location = New System.Drawing.Point(9, 234)
        Me.chkKorrekturwert.Name = "chkKorrekturwert"
        Me.chkKorrekturwert.Size = New System.Drawing.Size(126, 20)
        Me.chkKorrekturwert.TabIndex = 10017
        Me.chkKorrekturwert.Text = "mit Korrekturwert"
        Me.chkKorrekturwert.UseVisualStyleBackColor = True
        '
        'cmdWeiter
        '
        Me.cmdWeiter.Image = My.Resources.Resources.rec
        Me.cmdWeiter.Location = New System.Drawing.Point(12, 99)
        Me.cmdWeiter.Name = "cmdWeiter"
        Me.cmdWeiter.Size = New System.Drawing.Size(40, 40)
        Me.cmdWeiter.TabIndex = 10016
        Me.cmdWeiter.UseVisualStyleBackColor = True
        '
        'chkKüvettenkennung
        '
        Me.chkKüvettenkennung.AutoSize = True
        Me.chkKüvettenkennung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkKüvettenkennung.ForeColor = System.Drawing.Color.Black
        Me.chkKüvettenkennung.Location = New System.Drawing.Point(9, 176)
        Me.chkKüvettenkennung.Name = "chkKüvettenkennung"
        Me.chkKüvettenkennung.Size = New System.Drawing.Size(200, 20)
        Me.chkKüvettenkennung.TabIndex = 10015
        Me.chkKüvettenkennung.Text = "Küvettenkennung ausschalten"
        Me.chkKüvettenkennung.UseVisualStyleBackColor = True
        '
        'chkUseList
        '
        Me.chkUseList.AutoSize = True
        Me.chkUseList.Location = New System.Drawing.Point(9, 147)
        Me.chkUseList.Name = "chkUseList"
        Me.chkUseList.Size = New System.Drawing.Size(117, 20)
        Me.chkUseList.TabIndex = 10014
        Me.chkUseList.Text = "Use sample list"
        Me.chkUseList.UseVisualStyleBackColor = True
        '
        'cmdStop
        '
        Me.cmdStop.Image = My.Resources.Resources.halt1
        Me.cmdStop.Location = New System.Drawing.Point(61, 56)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(40, 40)
        Me.cmdStop.TabIndex = 10013
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'chkSave
        '
        Me.chkSave.AutoSize = True
        Me.chkSave.Location = New System.Drawing.Point(9, 205)
        Me.chkSave.Name = "chkSave"
        Me.chkSave.Size = New System.Drawing.Size(118, 20)
        Me.chkSave.TabIndex = 10012
        Me.chkSave.Text = "Save Standards"
        Me.chkSave.UseVisualStyleBackColor = True
        '
        'cmdSaveNewStandard
        '
        Me.cmdSaveNewStandard.Image = My.Resources.Resources.save
        Me.cmdSaveNewStandard.Location = New System.Drawing.Point(108, 13)
        Me.cmdSaveNewStandard.Name = "cmdSaveNewStandard"
        Me.cmdSaveNewStandard.Size = New System.Drawing.Size(40, 40)
        Me.cmdSaveNewStandard.TabIndex = 10011
        Me.cmdSaveNewStandard.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(12, 56)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 10007
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(12, 13)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 10010
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(108, 56)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 10008
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(60, 13)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 10009
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdbASBC)
        Me.GroupBox4.Controls.Add(Me.rdbEBC)
        Me.GroupBox4.Controls.Add(Me.lbl40mm)
        Me.GroupBox4.Controls.Add(Me.chk50mm)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.txtKüvette)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.lblWellenlänge)
        Me.GroupBox4.Controls.Add(Me.lblVolumen)
        Me.GroupBox4.Controls.Add(Me.txtVolumen)
        Me.GroupBox4.Controls.Add(Me.txtFaktor)
        Me.GroupBox4.Controls.Add(Me.lblFaktor)
        Me.GroupBox4.Controls.Add(Me.lblProbe)
        Me.GroupBox4.Controls.Add(Me.txtProbe)
        Me.GroupBox4.Controls.Add(Me.rbtBier)
        Me.GroupBox4.Controls.Add(Me.rbtWuerze)
        Me.GroupBox4.Controls.Add(Me.lstTest)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(12, 7)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(355, 267)
        Me.GroupBox4.TabIndex = 10013
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "GroupBox4"
        '
        'rdbASBC
        '
        Me.rdbASBC.AutoSize = True
        Me.rdbASBC.Location = New System.Drawing.Point(260, 94)
        Me.rdbASBC.Name = "rdbASBC"
        Me.rdbASBC.Size = New System.Drawing.Size(62, 20)
        Me.rdbASBC.TabIndex = 10018
        Me.rdbASBC.TabStop = True
        Me.rdbASBC.Text = "ASBC"
        Me.rdbASBC.UseVisualStyleBackColor = True
        '
        'rdbEBC
        '
        Me.rdbEBC.AutoSize = True
        Me.rdbEBC.Location = New System.Drawing.Point(180, 94)
        Me.rdbEBC.Name = "rdbEBC"
        Me.rdbEBC.Size = New System.Drawing.Size(52, 20)
        Me.rdbEBC.TabIndex = 10017
        Me.rdbEBC.TabStop = True
        Me.rdbEBC.Text = "EBC"
        Me.rdbEBC.UseVisualStyleBackColor = True
        '
        'lbl40mm
        '
        Me.lbl40mm.AutoSize = True
        Me.lbl40mm.Location = New System.Drawing.Point(81, 136)
        Me.lbl40mm.Name = "lbl40mm"
        Me.lbl40mm.Size = New System.Drawing.Size(50, 16)
        Me.lbl40mm.TabIndex = 10016
        Me.lbl40mm.Text = "40 mm"
        '
        'chk50mm
        '
        Me.chk50mm.AutoSize = True
        Me.chk50mm.Location = New System.Drawing.Point(13, 135)
        Me.chk50mm.Name = "chk50mm"
        Me.chk50mm.Size = New System.Drawing.Size(69, 20)
        Me.chk50mm.TabIndex = 1305
        Me.chk50mm.Text = "50 mm"
        Me.chk50mm.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 15)
        Me.Label2.TabIndex = 1304
        Me.Label2.Text = "MEBAK 2002"
        '
        'txtKüvette
        '
        Me.txtKüvette.AutoSize = True
        Me.txtKüvette.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKüvette.ForeColor = System.Drawing.Color.Navy
        Me.txtKüvette.Location = New System.Drawing.Point(265, 66)
        Me.txtKüvette.Name = "txtKüvette"
        Me.txtKüvette.Size = New System.Drawing.Size(78, 24)
        Me.txtKüvette.TabIndex = 1303
        Me.txtKüvette.Text = "10 mm"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(333, 237)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 22)
        Me.Label3.TabIndex = 1302
        Me.Label3.Text = "*"
        '
        'lblWellenlänge
        '
        Me.lblWellenlänge.AutoSize = True
        Me.lblWellenlänge.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWellenlänge.ForeColor = System.Drawing.Color.Navy
        Me.lblWellenlänge.Location = New System.Drawing.Point(124, 66)
        Me.lblWellenlänge.Name = "lblWellenlänge"
        Me.lblWellenlänge.Size = New System.Drawing.Size(44, 24)
        Me.lblWellenlänge.TabIndex = 1301
        Me.lblWellenlänge.Text = "WL"
        '
        'lblVolumen
        '
        Me.lblVolumen.AutoSize = True
        Me.lblVolumen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVolumen.ForeColor = System.Drawing.Color.Navy
        Me.lblVolumen.Location = New System.Drawing.Point(13, 195)
        Me.lblVolumen.Name = "lblVolumen"
        Me.lblVolumen.Size = New System.Drawing.Size(76, 16)
        Me.lblVolumen.TabIndex = 1300
        Me.lblVolumen.Text = "Volumen : "
        '
        'txtVolumen
        '
        Me.txtVolumen.Location = New System.Drawing.Point(180, 191)
        Me.txtVolumen.Name = "txtVolumen"
        Me.txtVolumen.Size = New System.Drawing.Size(147, 22)
        Me.txtVolumen.TabIndex = 1293
        '
        'txtFaktor
        '
        Me.txtFaktor.Location = New System.Drawing.Point(180, 161)
        Me.txtFaktor.Name = "txtFaktor"
        Me.txtFaktor.Size = New System.Drawing.Size(147, 22)
        Me.txtFaktor.TabIndex = 1292
        '
        'lblFaktor
        '
        Me.lblFaktor.AutoSize = True
        Me.lblFaktor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFaktor.ForeColor = System.Drawing.Color.Navy
        Me.lblFaktor.Location = New System.Drawing.Point(13, 167)
        Me.lblFaktor.Name = "lblFaktor"
        Me.lblFaktor.Size = New System.Drawing.Size(60, 16)
        Me.lblFaktor.TabIndex = 1299
        Me.lblFaktor.Text = "Faktor : "
        '
        'lblProbe
        '
        Me.lblProbe.AutoSize = True
        Me.lblProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProbe.ForeColor = System.Drawing.Color.Navy
        Me.lblProbe.Location = New System.Drawing.Point(13, 217)
        Me.lblProbe.Name = "lblProbe"
        Me.lblProbe.Size = New System.Drawing.Size(136, 16)
        Me.lblProbe.TabIndex = 1298
        Me.lblProbe.Text = "Probenbezeichnung"
        '
        'txtProbe
        '
        Me.txtProbe.Location = New System.Drawing.Point(16, 237)
        Me.txtProbe.Name = "txtProbe"
        Me.txtProbe.Size = New System.Drawing.Size(311, 22)
        Me.txtProbe.TabIndex = 1294
        '
        'rbtBier
        '
        Me.rbtBier.AutoSize = True
        Me.rbtBier.Location = New System.Drawing.Point(16, 94)
        Me.rbtBier.Name = "rbtBier"
        Me.rbtBier.Size = New System.Drawing.Size(52, 20)
        Me.rbtBier.TabIndex = 1296
        Me.rbtBier.TabStop = True
        Me.rbtBier.Text = "Bier"
        Me.rbtBier.UseVisualStyleBackColor = True
        '
        'rbtWuerze
        '
        Me.rbtWuerze.AutoSize = True
        Me.rbtWuerze.Location = New System.Drawing.Point(84, 94)
        Me.rbtWuerze.Name = "rbtWuerze"
        Me.rbtWuerze.Size = New System.Drawing.Size(67, 20)
        Me.rbtWuerze.TabIndex = 1295
        Me.rbtWuerze.TabStop = True
        Me.rbtWuerze.Text = "Würze"
        Me.rbtWuerze.UseVisualStyleBackColor = True
        '
        'lstTest
        '
        Me.lstTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstTest.FormattingEnabled = True
        Me.lstTest.Location = New System.Drawing.Point(16, 23)
        Me.lstTest.Name = "lstTest"
        Me.lstTest.Size = New System.Drawing.Size(311, 24)
        Me.lstTest.TabIndex = 1291
        '
        'frmBier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(975, 508)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblTestname)
        Me.Controls.Add(Me.txtErgebnis)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBier"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmBier"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
