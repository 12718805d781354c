Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form

#Region "Designer Code"
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatistik))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkSimulation = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtMethodenName = New System.Windows.Forms.TextBox()
        Me.lblMethodenName = New System.Windows.Forms.Label()
        Me.cmdLöschen = New System.Windows.Forms.Button()
        Me.Grid1 = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstAnzahl = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblDecimals = New System.Windows.Forms.Label()
        Me.lstDezimalen = New System.Windows.Forms.ComboBox()
        Me.chkGitter = New System.Windows.Forms.CheckBox()
        Me.chkSchnittpunkt = New System.Windows.Forms.CheckBox()
        Me.txtBemerkung = New System.Windows.Forms.TextBox()
        Me.lblBemerkung = New System.Windows.Forms.Label()
        Me.chkNull = New System.Windows.Forms.CheckBox()
        Me.lblNewCuvette = New System.Windows.Forms.Label()
        Me.lstKüvette = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.optBlind = New System.Windows.Forms.RadioButton()
        Me.optWater = New System.Windows.Forms.RadioButton()
        Me.lstReg = New System.Windows.Forms.ComboBox()
        Me.lstEinheit = New System.Windows.Forms.ComboBox()
        Me.lstWellenlänge = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdSaveToFile = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdLoadFromFile = New System.Windows.Forms.Button()
        Me.cmdSpeichern = New System.Windows.Forms.Button()
        Me.cmdBeenden = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.cmdDrucken = New System.Windows.Forms.Button()
        Me.cmdMessen = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtF0 = New System.Windows.Forms.TextBox()
        Me.txtFormel = New System.Windows.Forms.TextBox()
        Me.lblR2 = New System.Windows.Forms.Label()
        Me.lblVa = New System.Windows.Forms.Label()
        Me.lblF4 = New System.Windows.Forms.Label()
        Me.lblF3 = New System.Windows.Forms.Label()
        Me.lblF2 = New System.Windows.Forms.Label()
        Me.lblF1 = New System.Windows.Forms.Label()
        Me.lblF0 = New System.Windows.Forms.Label()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstAlpha = New System.Windows.Forms.ComboBox()
        Me.lblPos = New System.Windows.Forms.Label()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkSimulation)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtMethodenName)
        Me.GroupBox1.Controls.Add(Me.lblMethodenName)
        Me.GroupBox1.Controls.Add(Me.cmdLöschen)
        Me.GroupBox1.Controls.Add(Me.Grid1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lstAnzahl)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(14, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(348, 506)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Messwerte"
        '
        'chkSimulation
        '
        Me.chkSimulation.AutoSize = True
        Me.chkSimulation.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSimulation.ForeColor = System.Drawing.Color.Black
        Me.chkSimulation.Location = New System.Drawing.Point(17, 23)
        Me.chkSimulation.Name = "chkSimulation"
        Me.chkSimulation.Size = New System.Drawing.Size(88, 20)
        Me.chkSimulation.TabIndex = 904
        Me.chkSimulation.Text = "Simulation"
        Me.chkSimulation.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(303, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 22)
        Me.Label4.TabIndex = 903
        Me.Label4.Text = "*"
        '
        'txtMethodenName
        '
        Me.txtMethodenName.Location = New System.Drawing.Point(150, 46)
        Me.txtMethodenName.Name = "txtMethodenName"
        Me.txtMethodenName.Size = New System.Drawing.Size(152, 22)
        Me.txtMethodenName.TabIndex = 902
        '
        'lblMethodenName
        '
        Me.lblMethodenName.AutoSize = True
        Me.lblMethodenName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMethodenName.ForeColor = System.Drawing.Color.Black
        Me.lblMethodenName.Location = New System.Drawing.Point(14, 49)
        Me.lblMethodenName.Name = "lblMethodenName"
        Me.lblMethodenName.Size = New System.Drawing.Size(103, 16)
        Me.lblMethodenName.TabIndex = 901
        Me.lblMethodenName.Text = "Methoden Name"
        '
        'cmdLöschen
        '
        Me.cmdLöschen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLöschen.Image = My.Resources.Muell
        Me.cmdLöschen.Location = New System.Drawing.Point(262, 71)
        Me.cmdLöschen.Name = "cmdLöschen"
        Me.cmdLöschen.Size = New System.Drawing.Size(MinSatzlänge, MinSatzlänge)
        Me.cmdLöschen.TabIndex = 900
        Me.cmdLöschen.UseVisualStyleBackColor = True
        '
        'Grid1
        '
        Me.Grid1.AllowUserToAddRows = False
        Me.Grid1.AllowUserToDeleteRows = False
        Me.Grid1.CausesValidation = False
        Me.Grid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.Grid1.Location = New System.Drawing.Point(13, 114)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Grid1.Size = New System.Drawing.Size(326, 385)
        Me.Grid1.TabIndex = 800
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(14, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Anzahl Punkte"
        '
        'lstAnzahl
        '
        Me.lstAnzahl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstAnzahl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAnzahl.FormattingEnabled = True
        Me.lstAnzahl.Location = New System.Drawing.Point(150, 80)
        Me.lstAnzahl.Name = "lstAnzahl"
        Me.lstAnzahl.Size = New System.Drawing.Size(86, 24)
        Me.lstAnzahl.TabIndex = 700
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblDecimals)
        Me.GroupBox2.Controls.Add(Me.lstDezimalen)
        Me.GroupBox2.Controls.Add(Me.chkGitter)
        Me.GroupBox2.Controls.Add(Me.chkSchnittpunkt)
        Me.GroupBox2.Controls.Add(Me.txtBemerkung)
        Me.GroupBox2.Controls.Add(Me.lblBemerkung)
        Me.GroupBox2.Controls.Add(Me.chkNull)
        Me.GroupBox2.Controls.Add(Me.lblNewCuvette)
        Me.GroupBox2.Controls.Add(Me.lstKüvette)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.optBlind)
        Me.GroupBox2.Controls.Add(Me.optWater)
        Me.GroupBox2.Controls.Add(Me.lstReg)
        Me.GroupBox2.Controls.Add(Me.lstEinheit)
        Me.GroupBox2.Controls.Add(Me.lstWellenlänge)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(371, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(373, 214)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Test"
        '
        'lblDecimals
        '
        Me.lblDecimals.AutoSize = True
        Me.lblDecimals.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDecimals.ForeColor = System.Drawing.Color.Black
        Me.lblDecimals.Location = New System.Drawing.Point(280, 114)
        Me.lblDecimals.Name = "lblDecimals"
        Me.lblDecimals.Size = New System.Drawing.Size(69, 16)
        Me.lblDecimals.TabIndex = 1065
        Me.lblDecimals.Text = "Dezimalen"
        '
        'lstDezimalen
        '
        Me.lstDezimalen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDezimalen.FormattingEnabled = True
        Me.lstDezimalen.Location = New System.Drawing.Point(235, 109)
        Me.lstDezimalen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstDezimalen.Name = "lstDezimalen"
        Me.lstDezimalen.Size = New System.Drawing.Size(39, 24)
        Me.lstDezimalen.TabIndex = 1066
        '
        'chkGitter
        '
        Me.chkGitter.AutoSize = True
        Me.chkGitter.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGitter.ForeColor = System.Drawing.Color.Black
        Me.chkGitter.Location = New System.Drawing.Point(183, 86)
        Me.chkGitter.Name = "chkGitter"
        Me.chkGitter.Size = New System.Drawing.Size(117, 20)
        Me.chkGitter.TabIndex = 1064
        Me.chkGitter.Text = "Gitternetzllinien"
        Me.chkGitter.UseVisualStyleBackColor = True
        '
        'chkSchnittpunkt
        '
        Me.chkSchnittpunkt.AutoSize = True
        Me.chkSchnittpunkt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSchnittpunkt.ForeColor = System.Drawing.Color.Black
        Me.chkSchnittpunkt.Location = New System.Drawing.Point(183, 69)
        Me.chkSchnittpunkt.Name = "chkSchnittpunkt"
        Me.chkSchnittpunkt.Size = New System.Drawing.Size(135, 20)
        Me.chkSchnittpunkt.TabIndex = 1063
        Me.chkSchnittpunkt.Text = "Ursprung anzeigen"
        Me.chkSchnittpunkt.UseVisualStyleBackColor = True
        '
        'txtBemerkung
        '
        Me.txtBemerkung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBemerkung.Location = New System.Drawing.Point(11, 158)
        Me.txtBemerkung.Multiline = True
        Me.txtBemerkung.Name = "txtBemerkung"
        Me.txtBemerkung.Size = New System.Drawing.Size(350, 50)
        Me.txtBemerkung.TabIndex = 1062
        '
        'lblBemerkung
        '
        Me.lblBemerkung.AutoSize = True
        Me.lblBemerkung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBemerkung.ForeColor = System.Drawing.Color.Black
        Me.lblBemerkung.Location = New System.Drawing.Point(8, 139)
        Me.lblBemerkung.Name = "lblBemerkung"
        Me.lblBemerkung.Size = New System.Drawing.Size(74, 16)
        Me.lblBemerkung.TabIndex = 1061
        Me.lblBemerkung.Text = "Bemerkung"
        '
        'chkNull
        '
        Me.chkNull.AutoSize = True
        Me.chkNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNull.ForeColor = System.Drawing.Color.Black
        Me.chkNull.Location = New System.Drawing.Point(183, 51)
        Me.chkNull.Name = "chkNull"
        Me.chkNull.Size = New System.Drawing.Size(61, 20)
        Me.chkNull.TabIndex = 1060
        Me.chkNull.Text = "-> 0/0"
        Me.chkNull.UseVisualStyleBackColor = True
        '
        'lblNewCuvette
        '
        Me.lblNewCuvette.AutoSize = True
        Me.lblNewCuvette.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNewCuvette.ForeColor = System.Drawing.Color.Black
        Me.lblNewCuvette.Location = New System.Drawing.Point(105, 114)
        Me.lblNewCuvette.Name = "lblNewCuvette"
        Me.lblNewCuvette.Size = New System.Drawing.Size(81, 16)
        Me.lblNewCuvette.TabIndex = 9
        Me.lblNewCuvette.Text = "mm Küvette "
        '
        'lstKüvette
        '
        Me.lstKüvette.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstKüvette.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstKüvette.FormattingEnabled = True
        Me.lstKüvette.Location = New System.Drawing.Point(10, 109)
        Me.lstKüvette.Name = "lstKüvette"
        Me.lstKüvette.Size = New System.Drawing.Size(89, 24)
        Me.lstKüvette.TabIndex = 1030
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(105, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = " nm"
        '
        'optBlind
        '
        Me.optBlind.AutoSize = True
        Me.optBlind.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBlind.ForeColor = System.Drawing.Color.Black
        Me.optBlind.Location = New System.Drawing.Point(183, 31)
        Me.optBlind.Name = "optBlind"
        Me.optBlind.Size = New System.Drawing.Size(184, 20)
        Me.optBlind.TabIndex = 1050
        Me.optBlind.TabStop = True
        Me.optBlind.Text = "gegen Reagenzienblindwert"
        Me.optBlind.UseVisualStyleBackColor = True
        '
        'optWater
        '
        Me.optWater.AutoSize = True
        Me.optWater.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWater.ForeColor = System.Drawing.Color.Black
        Me.optWater.Location = New System.Drawing.Point(183, 12)
        Me.optWater.Name = "optWater"
        Me.optWater.Size = New System.Drawing.Size(110, 20)
        Me.optWater.TabIndex = 1040
        Me.optWater.TabStop = True
        Me.optWater.Text = "gegen Wasser"
        Me.optWater.UseVisualStyleBackColor = True
        '
        'lstReg
        '
        Me.lstReg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstReg.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstReg.FormattingEnabled = True
        Me.lstReg.Location = New System.Drawing.Point(11, 80)
        Me.lstReg.Name = "lstReg"
        Me.lstReg.Size = New System.Drawing.Size(160, 24)
        Me.lstReg.TabIndex = 1020
        '
        'lstEinheit
        '
        Me.lstEinheit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEinheit.FormattingEnabled = True
        Me.lstEinheit.Location = New System.Drawing.Point(11, 50)
        Me.lstEinheit.Name = "lstEinheit"
        Me.lstEinheit.Size = New System.Drawing.Size(160, 24)
        Me.lstEinheit.TabIndex = 1010
        '
        'lstWellenlänge
        '
        Me.lstWellenlänge.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstWellenlänge.FormattingEnabled = True
        Me.lstWellenlänge.Location = New System.Drawing.Point(10, 21)
        Me.lstWellenlänge.Name = "lstWellenlänge"
        Me.lstWellenlänge.Size = New System.Drawing.Size(89, 24)
        Me.lstWellenlänge.TabIndex = 1000
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdSaveToFile)
        Me.GroupBox3.Controls.Add(Me.cmdCopy)
        Me.GroupBox3.Controls.Add(Me.cmdLoadFromFile)
        Me.GroupBox3.Controls.Add(Me.cmdSpeichern)
        Me.GroupBox3.Controls.Add(Me.cmdBeenden)
        Me.GroupBox3.Controls.Add(Me.cmdAbbrechen)
        Me.GroupBox3.Controls.Add(Me.cmdDrucken)
        Me.GroupBox3.Controls.Add(Me.cmdMessen)
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(750, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(176, 214)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Berechnen"
        '
        'cmdSaveToFile
        '
        Me.cmdSaveToFile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveToFile.ForeColor = System.Drawing.Color.Black
        Me.cmdSaveToFile.Image = My.Resources.save
        Me.cmdSaveToFile.Location = New System.Drawing.Point(94, 109)
        Me.cmdSaveToFile.Name = "cmdSaveToFile"
        Me.cmdSaveToFile.Size = New System.Drawing.Size(MinSatzlänge, MinSatzlänge)
        Me.cmdSaveToFile.TabIndex = 3002
        Me.cmdSaveToFile.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.ForeColor = System.Drawing.Color.Black
        Me.cmdCopy.Image = My.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(26, 160)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(MinSatzlänge, MinSatzlänge)
        Me.cmdCopy.TabIndex = 3001
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdLoadFromFile
        '
        Me.cmdLoadFromFile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLoadFromFile.ForeColor = System.Drawing.Color.Black
        Me.cmdLoadFromFile.Image = My.Resources.load
        Me.cmdLoadFromFile.Location = New System.Drawing.Point(94, 64)
        Me.cmdLoadFromFile.Name = "cmdLoadFromFile"
        Me.cmdLoadFromFile.Size = New System.Drawing.Size(MinSatzlänge, MinSatzlänge)
        Me.cmdLoadFromFile.TabIndex = 2050
        Me.cmdLoadFromFile.UseVisualStyleBackColor = True
        '
        'cmdSpeichern
        '
        Me.cmdSpeichern.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSpeichern.ForeColor = System.Drawing.Color.Black
        Me.cmdSpeichern.Image = My.Resources.saveinphotometer
        Me.cmdSpeichern.Location = New System.Drawing.Point(94, 20)
        Me.cmdSpeichern.Name = "cmdSpeichern"
        Me.cmdSpeichern.Size = New System.Drawing.Size(MinSatzlänge, MinSatzlänge)
        Me.cmdSpeichern.TabIndex = 2030
        Me.cmdSpeichern.UseVisualStyleBackColor = True
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBeenden.ForeColor = System.Drawing.Color.Black
        Me.cmdBeenden.Image = My.Resources.ende
        Me.cmdBeenden.Location = New System.Drawing.Point(94, 160)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(MinSatzlänge, MinSatzlänge)
        Me.cmdBeenden.TabIndex = 3000
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbbrechen.ForeColor = System.Drawing.Color.Black
        Me.cmdAbbrechen.Image = My.Resources.halt
        Me.cmdAbbrechen.Location = New System.Drawing.Point(26, 110)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(MinSatzlänge, MinSatzlänge)
        Me.cmdAbbrechen.TabIndex = 2020
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdDrucken
        '
        Me.cmdDrucken.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDrucken.ForeColor = System.Drawing.Color.Black
        Me.cmdDrucken.Image = My.Resources.drucker
        Me.cmdDrucken.Location = New System.Drawing.Point(26, 65)
        Me.cmdDrucken.Name = "cmdDrucken"
        Me.cmdDrucken.Size = New System.Drawing.Size(MinSatzlänge, MinSatzlänge)
        Me.cmdDrucken.TabIndex = 2010
        Me.cmdDrucken.UseVisualStyleBackColor = True
        '
        'cmdMessen
        '
        Me.cmdMessen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMessen.ForeColor = System.Drawing.Color.Black
        Me.cmdMessen.Image = My.Resources.ok
        Me.cmdMessen.Location = New System.Drawing.Point(26, 20)
        Me.cmdMessen.Name = "cmdMessen"
        Me.cmdMessen.Size = New System.Drawing.Size(MinSatzlänge, MinSatzlänge)
        Me.cmdMessen.TabIndex = 2000
        Me.cmdMessen.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtF0)
        Me.GroupBox4.Controls.Add(Me.txtFormel)
        Me.GroupBox4.Controls.Add(Me.lblR2)
        Me.GroupBox4.Controls.Add(Me.lblVa)
        Me.GroupBox4.Controls.Add(Me.lblF4)
        Me.GroupBox4.Controls.Add(Me.lblF3)
        Me.GroupBox4.Controls.Add(Me.lblF2)
        Me.GroupBox4.Controls.Add(Me.lblF1)
        Me.GroupBox4.Controls.Add(Me.lblF0)
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(751, 232)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(175, 286)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Photometer Faktoren"
        '
        'txtF0
        '
        Me.txtF0.BackColor = System.Drawing.SystemColors.Control
        Me.txtF0.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtF0.Location = New System.Drawing.Point(6, 234)
        Me.txtF0.Multiline = True
        Me.txtF0.Name = "txtF0"
        Me.txtF0.Size = New System.Drawing.Size(163, 41)
        Me.txtF0.TabIndex = 11
        '
        'txtFormel
        '
        Me.txtFormel.BackColor = System.Drawing.SystemColors.Control
        Me.txtFormel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFormel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFormel.Location = New System.Drawing.Point(7, 21)
        Me.txtFormel.Multiline = True
        Me.txtFormel.Name = "txtFormel"
        Me.txtFormel.Size = New System.Drawing.Size(162, 36)
        Me.txtFormel.TabIndex = 10
        '
        'lblR2
        '
        Me.lblR2.AutoSize = True
        Me.lblR2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblR2.ForeColor = System.Drawing.Color.Black
        Me.lblR2.Location = New System.Drawing.Point(9, 209)
        Me.lblR2.Name = "lblR2"
        Me.lblR2.Size = New System.Drawing.Size(48, 16)
        Me.lblR2.TabIndex = 7
        Me.lblR2.Text = "R^2 = "
        '
        'lblVa
        '
        Me.lblVa.AutoSize = True
        Me.lblVa.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVa.ForeColor = System.Drawing.Color.Black
        Me.lblVa.Location = New System.Drawing.Point(9, 188)
        Me.lblVa.Name = "lblVa"
        Me.lblVa.Size = New System.Drawing.Size(39, 16)
        Me.lblVa.TabIndex = 6
        Me.lblVa.Text = "Va = "
        '
        'lblF4
        '
        Me.lblF4.AutoSize = True
        Me.lblF4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF4.ForeColor = System.Drawing.Color.Blue
        Me.lblF4.Location = New System.Drawing.Point(9, 154)
        Me.lblF4.Name = "lblF4"
        Me.lblF4.Size = New System.Drawing.Size(39, 16)
        Me.lblF4.TabIndex = 5
        Me.lblF4.Text = "F4 = "
        '
        'lblF3
        '
        Me.lblF3.AutoSize = True
        Me.lblF3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF3.ForeColor = System.Drawing.Color.Blue
        Me.lblF3.Location = New System.Drawing.Point(9, 129)
        Me.lblF3.Name = "lblF3"
        Me.lblF3.Size = New System.Drawing.Size(39, 16)
        Me.lblF3.TabIndex = 4
        Me.lblF3.Text = "F3 = "
        '
        'lblF2
        '
        Me.lblF2.AutoSize = True
        Me.lblF2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF2.ForeColor = System.Drawing.Color.Blue
        Me.lblF2.Location = New System.Drawing.Point(9, 106)
        Me.lblF2.Name = "lblF2"
        Me.lblF2.Size = New System.Drawing.Size(39, 16)
        Me.lblF2.TabIndex = 3
        Me.lblF2.Text = "F2 = "
        '
        'lblF1
        '
        Me.lblF1.AutoSize = True
        Me.lblF1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF1.ForeColor = System.Drawing.Color.Blue
        Me.lblF1.Location = New System.Drawing.Point(9, 81)
        Me.lblF1.Name = "lblF1"
        Me.lblF1.Size = New System.Drawing.Size(39, 16)
        Me.lblF1.TabIndex = 2
        Me.lblF1.Text = "F1 = "
        '
        'lblF0
        '
        Me.lblF0.AutoSize = True
        Me.lblF0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF0.ForeColor = System.Drawing.Color.Blue
        Me.lblF0.Location = New System.Drawing.Point(9, 60)
        Me.lblF0.Name = "lblF0"
        Me.lblF0.Size = New System.Drawing.Size(39, 16)
        Me.lblF0.TabIndex = 1
        Me.lblF0.Text = "F0 = "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(559, 531)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(21, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "a "
        '
        'lstAlpha
        '
        Me.lstAlpha.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstAlpha.FormattingEnabled = True
        Me.lstAlpha.Location = New System.Drawing.Point(586, 527)
        Me.lstAlpha.Name = "lstAlpha"
        Me.lstAlpha.Size = New System.Drawing.Size(70, 24)
        Me.lstAlpha.TabIndex = 9
        '
        'lblPos
        '
        Me.lblPos.AutoSize = True
        Me.lblPos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPos.ForeColor = System.Drawing.Color.Red
        Me.lblPos.Location = New System.Drawing.Point(368, 529)
        Me.lblPos.Name = "lblPos"
        Me.lblPos.Size = New System.Drawing.Size(43, 14)
        Me.lblPos.TabIndex = 10
        Me.lblPos.Text = "Label2"
        '
        'Picture1
        '
        Me.Picture1.Location = New System.Drawing.Point(358, 231)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(380, 290)
        Me.Picture1.TabIndex = 5
        Me.Picture1.TabStop = False
        '
        'frmStatistik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(940, 558)
        Me.Controls.Add(Me.lblPos)
        Me.Controls.Add(Me.lstAlpha)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStatistik"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmStatistik"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
