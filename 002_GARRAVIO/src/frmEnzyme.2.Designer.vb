Partial Class frmEnzyme
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEnzyme))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkNewOrder = New System.Windows.Forms.CheckBox
        Me.chkEinzeln = New System.Windows.Forms.CheckBox
        Me.lstTest = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkLactose15 = New System.Windows.Forms.CheckBox
        Me.chkNurErsterParameter = New System.Windows.Forms.CheckBox
        Me.chkMonohydrat = New System.Windows.Forms.CheckBox
        Me.chkDoppel = New System.Windows.Forms.CheckBox
        Me.chkManuell = New System.Windows.Forms.CheckBox
        Me.lblStern = New System.Windows.Forms.Label
        Me.txtInfo = New System.Windows.Forms.TextBox
        Me.lblAnzahl = New System.Windows.Forms.Label
        Me.lstAnzahl = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lbldf22 = New System.Windows.Forms.Label
        Me.lbldf11 = New System.Windows.Forms.Label
        Me.lbldf2 = New System.Windows.Forms.Label
        Me.lbldf1 = New System.Windows.Forms.Label
        Me.txtVerdünnung = New System.Windows.Forms.TextBox
        Me.lblVerdünnung = New System.Windows.Forms.Label
        Me.txtEinwaage = New System.Windows.Forms.TextBox
        Me.lblEinwaage = New System.Windows.Forms.Label
        Me.lblT3 = New System.Windows.Forms.Label
        Me.lblT2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblT1 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblF3 = New System.Windows.Forms.Label
        Me.lblF2 = New System.Windows.Forms.Label
        Me.lblF1 = New System.Windows.Forms.Label
        Me.lblEcoeff = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Grid1 = New System.Windows.Forms.DataGridView
        Me.lblMessung = New System.Windows.Forms.Label
        Me.lblTableInfo = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.rbtUnit4 = New System.Windows.Forms.RadioButton
        Me.rbtUnit3 = New System.Windows.Forms.RadioButton
        Me.rbtUnit2 = New System.Windows.Forms.RadioButton
        Me.rbtUnit1 = New System.Windows.Forms.RadioButton
        Me.chkKontrolle = New System.Windows.Forms.CheckBox
        Me.chkKennung = New System.Windows.Forms.CheckBox
        Me.chkUhr = New System.Windows.Forms.CheckBox
        Me.chkLuft = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument
        Me.cmdInfo = New System.Windows.Forms.Button
        Me.cmdStop = New System.Windows.Forms.Button
        Me.cmdNeuMessen = New System.Windows.Forms.Button
        Me.cmdWeiter = New System.Windows.Forms.Button
        Me.cmdOpenOffice = New System.Windows.Forms.Button
        Me.cmdExcel = New System.Windows.Forms.Button
        Me.cmdStartUhr = New System.Windows.Forms.Button
        Me.cmdRechnen = New System.Windows.Forms.Button
        Me.cmdStopUhr = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.PrintDocument3 = New System.Drawing.Printing.PrintDocument
        Me.cmdSimulation = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNewOrder)
        Me.GroupBox1.Controls.Add(Me.chkEinzeln)
        Me.GroupBox1.Controls.Add(Me.lstTest)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(356, 89)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Test"
        '
        'chkNewOrder
        '
        Me.chkNewOrder.AutoSize = True
        Me.chkNewOrder.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNewOrder.ForeColor = System.Drawing.Color.Navy
        Me.chkNewOrder.Location = New System.Drawing.Point(16, 65)
        Me.chkNewOrder.Name = "chkNewOrder"
        Me.chkNewOrder.Size = New System.Drawing.Size(140, 20)
        Me.chkNewOrder.TabIndex = 1052
        Me.chkNewOrder.Text = "neue Reihenfolge"
        Me.chkNewOrder.UseVisualStyleBackColor = True
        '
        'chkEinzeln
        '
        Me.chkEinzeln.AutoSize = True
        Me.chkEinzeln.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEinzeln.ForeColor = System.Drawing.Color.Navy
        Me.chkEinzeln.Location = New System.Drawing.Point(16, 43)
        Me.chkEinzeln.Name = "chkEinzeln"
        Me.chkEinzeln.Size = New System.Drawing.Size(197, 20)
        Me.chkEinzeln.TabIndex = 1010
        Me.chkEinzeln.Text = "Parameter einzeln messen"
        Me.chkEinzeln.UseVisualStyleBackColor = True
        '
        'lstTest
        '
        Me.lstTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstTest.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTest.FormattingEnabled = True
        Me.lstTest.Location = New System.Drawing.Point(10, 18)
        Me.lstTest.Name = "lstTest"
        Me.lstTest.Size = New System.Drawing.Size(340, 24)
        Me.lstTest.TabIndex = 1000
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkLactose15)
        Me.GroupBox2.Controls.Add(Me.chkNurErsterParameter)
        Me.GroupBox2.Controls.Add(Me.chkMonohydrat)
        Me.GroupBox2.Controls.Add(Me.chkDoppel)
        Me.GroupBox2.Controls.Add(Me.chkManuell)
        Me.GroupBox2.Controls.Add(Me.lblStern)
        Me.GroupBox2.Controls.Add(Me.txtInfo)
        Me.GroupBox2.Controls.Add(Me.lblAnzahl)
        Me.GroupBox2.Controls.Add(Me.lstAnzahl)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(366, 6)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(604, 89)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Messung"
        '
        'chkLactose15
        '
        Me.chkLactose15.AutoSize = True
        Me.chkLactose15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLactose15.ForeColor = System.Drawing.Color.Navy
        Me.chkLactose15.Location = New System.Drawing.Point(462, 65)
        Me.chkLactose15.Name = "chkLactose15"
        Me.chkLactose15.Size = New System.Drawing.Size(130, 20)
        Me.chkLactose15.TabIndex = 1053
        Me.chkLactose15.Text = "Lactose 15 min.!"
        Me.chkLactose15.UseVisualStyleBackColor = True
        '
        'chkNurErsterParameter
        '
        Me.chkNurErsterParameter.AutoSize = True
        Me.chkNurErsterParameter.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNurErsterParameter.ForeColor = System.Drawing.Color.Navy
        Me.chkNurErsterParameter.Location = New System.Drawing.Point(240, 64)
        Me.chkNurErsterParameter.Name = "chkNurErsterParameter"
        Me.chkNurErsterParameter.Size = New System.Drawing.Size(160, 20)
        Me.chkNurErsterParameter.TabIndex = 1052
        Me.chkNurErsterParameter.Text = "Nur erster Parameter"
        Me.chkNurErsterParameter.UseVisualStyleBackColor = True
        '
        'chkMonohydrat
        '
        Me.chkMonohydrat.AutoSize = True
        Me.chkMonohydrat.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonohydrat.ForeColor = System.Drawing.Color.Navy
        Me.chkMonohydrat.Location = New System.Drawing.Point(6, 64)
        Me.chkMonohydrat.Name = "chkMonohydrat"
        Me.chkMonohydrat.Size = New System.Drawing.Size(124, 20)
        Me.chkMonohydrat.TabIndex = 1051
        Me.chkMonohydrat.Text = "als Monohydrat"
        Me.chkMonohydrat.UseVisualStyleBackColor = True
        '
        'chkDoppel
        '
        Me.chkDoppel.AutoSize = True
        Me.chkDoppel.Location = New System.Drawing.Point(240, 44)
        Me.chkDoppel.Name = "chkDoppel"
        Me.chkDoppel.Size = New System.Drawing.Size(150, 20)
        Me.chkDoppel.TabIndex = 1050
        Me.chkDoppel.Text = "Doppelbestimmung"
        Me.chkDoppel.UseVisualStyleBackColor = True
        '
        'chkManuell
        '
        Me.chkManuell.AutoSize = True
        Me.chkManuell.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkManuell.ForeColor = System.Drawing.Color.Navy
        Me.chkManuell.Location = New System.Drawing.Point(6, 44)
        Me.chkManuell.Name = "chkManuell"
        Me.chkManuell.Size = New System.Drawing.Size(131, 20)
        Me.chkManuell.TabIndex = 1040
        Me.chkManuell.Text = "manuell messen"
        Me.chkManuell.UseVisualStyleBackColor = True
        '
        'lblStern
        '
        Me.lblStern.AutoSize = True
        Me.lblStern.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStern.ForeColor = System.Drawing.Color.Red
        Me.lblStern.Location = New System.Drawing.Point(574, 21)
        Me.lblStern.Name = "lblStern"
        Me.lblStern.Size = New System.Drawing.Size(17, 22)
        Me.lblStern.TabIndex = 4
        Me.lblStern.Text = "*"
        '
        'txtInfo
        '
        Me.txtInfo.Location = New System.Drawing.Point(241, 17)
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.Size = New System.Drawing.Size(327, 22)
        Me.txtInfo.TabIndex = 1030
        '
        'lblAnzahl
        '
        Me.lblAnzahl.AutoSize = True
        Me.lblAnzahl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnzahl.ForeColor = System.Drawing.Color.Black
        Me.lblAnzahl.Location = New System.Drawing.Point(2, 18)
        Me.lblAnzahl.Name = "lblAnzahl"
        Me.lblAnzahl.Size = New System.Drawing.Size(101, 16)
        Me.lblAnzahl.TabIndex = 2
        Me.lblAnzahl.Text = "Anzahl Proben :"
        '
        'lstAnzahl
        '
        Me.lstAnzahl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstAnzahl.FormattingEnabled = True
        Me.lstAnzahl.Location = New System.Drawing.Point(148, 15)
        Me.lstAnzahl.Name = "lstAnzahl"
        Me.lstAnzahl.Size = New System.Drawing.Size(86, 24)
        Me.lstAnzahl.TabIndex = 1020
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lbldf22)
        Me.GroupBox3.Controls.Add(Me.lbldf11)
        Me.GroupBox3.Controls.Add(Me.lbldf2)
        Me.GroupBox3.Controls.Add(Me.lbldf1)
        Me.GroupBox3.Controls.Add(Me.txtVerdünnung)
        Me.GroupBox3.Controls.Add(Me.lblVerdünnung)
        Me.GroupBox3.Controls.Add(Me.txtEinwaage)
        Me.GroupBox3.Controls.Add(Me.lblEinwaage)
        Me.GroupBox3.Controls.Add(Me.lblT3)
        Me.GroupBox3.Controls.Add(Me.lblT2)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.lblT1)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.lblF3)
        Me.GroupBox3.Controls.Add(Me.lblF2)
        Me.GroupBox3.Controls.Add(Me.lblF1)
        Me.GroupBox3.Controls.Add(Me.lblEcoeff)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(5, 97)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(572, 119)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Testdaten"
        '
        'lbldf22
        '
        Me.lbldf22.AutoSize = True
        Me.lbldf22.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldf22.ForeColor = System.Drawing.Color.Black
        Me.lbldf22.Location = New System.Drawing.Point(509, 97)
        Me.lbldf22.Name = "lbldf22"
        Me.lbldf22.Size = New System.Drawing.Size(47, 16)
        Me.lbldf22.TabIndex = 1041
        Me.lbldf22.Text = "25 min"
        '
        'lbldf11
        '
        Me.lbldf11.AutoSize = True
        Me.lbldf11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldf11.ForeColor = System.Drawing.Color.Black
        Me.lbldf11.Location = New System.Drawing.Point(509, 80)
        Me.lbldf11.Name = "lbldf11"
        Me.lbldf11.Size = New System.Drawing.Size(47, 16)
        Me.lbldf11.TabIndex = 1040
        Me.lbldf11.Text = "25 min"
        '
        'lbldf2
        '
        Me.lbldf2.AutoSize = True
        Me.lbldf2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldf2.ForeColor = System.Drawing.Color.Black
        Me.lbldf2.Location = New System.Drawing.Point(382, 97)
        Me.lbldf2.Name = "lbldf2"
        Me.lbldf2.Size = New System.Drawing.Size(33, 16)
        Me.lbldf2.TabIndex = 1039
        Me.lbldf2.Text = "df2 :"
        '
        'lbldf1
        '
        Me.lbldf1.AutoSize = True
        Me.lbldf1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldf1.ForeColor = System.Drawing.Color.Black
        Me.lbldf1.Location = New System.Drawing.Point(381, 80)
        Me.lbldf1.Name = "lbldf1"
        Me.lbldf1.Size = New System.Drawing.Size(33, 16)
        Me.lbldf1.TabIndex = 1038
        Me.lbldf1.Text = "df1 :"
        '
        'txtVerdünnung
        '
        Me.txtVerdünnung.Location = New System.Drawing.Point(284, 85)
        Me.txtVerdünnung.Name = "txtVerdünnung"
        Me.txtVerdünnung.Size = New System.Drawing.Size(55, 22)
        Me.txtVerdünnung.TabIndex = 1037
        '
        'lblVerdünnung
        '
        Me.lblVerdünnung.AutoSize = True
        Me.lblVerdünnung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVerdünnung.ForeColor = System.Drawing.Color.Navy
        Me.lblVerdünnung.Location = New System.Drawing.Point(192, 88)
        Me.lblVerdünnung.Name = "lblVerdünnung"
        Me.lblVerdünnung.Size = New System.Drawing.Size(85, 16)
        Me.lblVerdünnung.TabIndex = 1036
        Me.lblVerdünnung.Text = "Verdünnung"
        '
        'txtEinwaage
        '
        Me.txtEinwaage.Location = New System.Drawing.Point(124, 85)
        Me.txtEinwaage.Name = "txtEinwaage"
        Me.txtEinwaage.Size = New System.Drawing.Size(62, 22)
        Me.txtEinwaage.TabIndex = 1033
        '
        'lblEinwaage
        '
        Me.lblEinwaage.AutoSize = True
        Me.lblEinwaage.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEinwaage.ForeColor = System.Drawing.Color.Navy
        Me.lblEinwaage.Location = New System.Drawing.Point(13, 88)
        Me.lblEinwaage.Name = "lblEinwaage"
        Me.lblEinwaage.Size = New System.Drawing.Size(71, 16)
        Me.lblEinwaage.TabIndex = 1032
        Me.lblEinwaage.Text = "Einwaage"
        '
        'lblT3
        '
        Me.lblT3.AutoSize = True
        Me.lblT3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblT3.ForeColor = System.Drawing.Color.Black
        Me.lblT3.Location = New System.Drawing.Point(509, 62)
        Me.lblT3.Name = "lblT3"
        Me.lblT3.Size = New System.Drawing.Size(47, 16)
        Me.lblT3.TabIndex = 23
        Me.lblT3.Text = "25 min"
        '
        'lblT2
        '
        Me.lblT2.AutoSize = True
        Me.lblT2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblT2.ForeColor = System.Drawing.Color.Black
        Me.lblT2.Location = New System.Drawing.Point(509, 41)
        Me.lblT2.Name = "lblT2"
        Me.lblT2.Size = New System.Drawing.Size(47, 16)
        Me.lblT2.TabIndex = 22
        Me.lblT2.Text = "30 min"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(381, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 16)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Wartezeit 1 :"
        '
        'lblT1
        '
        Me.lblT1.AutoSize = True
        Me.lblT1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblT1.ForeColor = System.Drawing.Color.Black
        Me.lblT1.Location = New System.Drawing.Point(509, 20)
        Me.lblT1.Name = "lblT1"
        Me.lblT1.Size = New System.Drawing.Size(47, 16)
        Me.lblT1.TabIndex = 21
        Me.lblT1.Text = "15 min"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(381, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(83, 16)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Wartezeit 2 :"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(381, 62)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 16)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Wartezeit 3 :"
        '
        'lblF3
        '
        Me.lblF3.AutoSize = True
        Me.lblF3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF3.ForeColor = System.Drawing.Color.Black
        Me.lblF3.Location = New System.Drawing.Point(306, 62)
        Me.lblF3.Name = "lblF3"
        Me.lblF3.Size = New System.Drawing.Size(33, 16)
        Me.lblF3.TabIndex = 14
        Me.lblF3.Text = "0,75"
        '
        'lblF2
        '
        Me.lblF2.AutoSize = True
        Me.lblF2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF2.ForeColor = System.Drawing.Color.Black
        Me.lblF2.Location = New System.Drawing.Point(306, 41)
        Me.lblF2.Name = "lblF2"
        Me.lblF2.Size = New System.Drawing.Size(33, 16)
        Me.lblF2.TabIndex = 13
        Me.lblF2.Text = "2,35"
        '
        'lblF1
        '
        Me.lblF1.AutoSize = True
        Me.lblF1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF1.ForeColor = System.Drawing.Color.Black
        Me.lblF1.Location = New System.Drawing.Point(306, 20)
        Me.lblF1.Name = "lblF1"
        Me.lblF1.Size = New System.Drawing.Size(33, 16)
        Me.lblF1.TabIndex = 12
        Me.lblF1.Text = "1,23"
        '
        'lblEcoeff
        '
        Me.lblEcoeff.AutoSize = True
        Me.lblEcoeff.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEcoeff.ForeColor = System.Drawing.Color.Black
        Me.lblEcoeff.Location = New System.Drawing.Point(139, 62)
        Me.lblEcoeff.Name = "lblEcoeff"
        Me.lblEcoeff.Size = New System.Drawing.Size(26, 16)
        Me.lblEcoeff.TabIndex = 11
        Me.lblEcoeff.Text = "6,3"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(139, 41)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "10 mm"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(139, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 16)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "360"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(214, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Faktor 3 :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(214, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Faktor 2 :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(214, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Faktor 1 :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(13, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "E. Koeffizient :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(13, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Küvette :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(13, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Wellenlänge :"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Grid1)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(5, 218)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(966, 287)
        Me.GroupBox4.TabIndex = 1258
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Proben und Ergebnis"
        '
        'Grid1
        '
        Me.Grid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid1.Location = New System.Drawing.Point(8, 21)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.Size = New System.Drawing.Size(948, 260)
        Me.Grid1.TabIndex = 0
        '
        'lblMessung
        '
        Me.lblMessung.AutoSize = True
        Me.lblMessung.Font = New System.Drawing.Font("Arial", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessung.ForeColor = System.Drawing.Color.Red
        Me.lblMessung.Location = New System.Drawing.Point(258, 548)
        Me.lblMessung.Name = "lblMessung"
        Me.lblMessung.Size = New System.Drawing.Size(69, 19)
        Me.lblMessung.TabIndex = 1259
        Me.lblMessung.Text = "Label20"
        '
        'lblTableInfo
        '
        Me.lblTableInfo.AutoSize = True
        Me.lblTableInfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTableInfo.ForeColor = System.Drawing.Color.Navy
        Me.lblTableInfo.Location = New System.Drawing.Point(415, 524)
        Me.lblTableInfo.Name = "lblTableInfo"
        Me.lblTableInfo.Size = New System.Drawing.Size(97, 16)
        Me.lblTableInfo.TabIndex = 1264
        Me.lblTableInfo.Text = "Wellenlänge :"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbtUnit4)
        Me.GroupBox5.Controls.Add(Me.rbtUnit3)
        Me.GroupBox5.Controls.Add(Me.rbtUnit2)
        Me.GroupBox5.Controls.Add(Me.rbtUnit1)
        Me.GroupBox5.Controls.Add(Me.chkKontrolle)
        Me.GroupBox5.Controls.Add(Me.chkKennung)
        Me.GroupBox5.Controls.Add(Me.chkUhr)
        Me.GroupBox5.Controls.Add(Me.chkLuft)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox5.Location = New System.Drawing.Point(584, 97)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(386, 118)
        Me.GroupBox5.TabIndex = 1308
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Einstellungen"
        '
        'rbtUnit4
        '
        Me.rbtUnit4.AutoSize = True
        Me.rbtUnit4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtUnit4.ForeColor = System.Drawing.Color.Black
        Me.rbtUnit4.Location = New System.Drawing.Point(299, 93)
        Me.rbtUnit4.Name = "rbtUnit4"
        Me.rbtUnit4.Size = New System.Drawing.Size(64, 20)
        Me.rbtUnit4.TabIndex = 1098
        Me.rbtUnit4.Text = "% [v/v]"
        Me.rbtUnit4.UseVisualStyleBackColor = True
        '
        'rbtUnit3
        '
        Me.rbtUnit3.AutoSize = True
        Me.rbtUnit3.Checked = True
        Me.rbtUnit3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtUnit3.ForeColor = System.Drawing.Color.Black
        Me.rbtUnit3.Location = New System.Drawing.Point(217, 93)
        Me.rbtUnit3.Name = "rbtUnit3"
        Me.rbtUnit3.Size = New System.Drawing.Size(44, 20)
        Me.rbtUnit3.TabIndex = 1097
        Me.rbtUnit3.TabStop = True
        Me.rbtUnit3.Text = "g/L"
        Me.rbtUnit3.UseVisualStyleBackColor = True
        '
        'rbtUnit2
        '
        Me.rbtUnit2.AutoSize = True
        Me.rbtUnit2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtUnit2.ForeColor = System.Drawing.Color.Black
        Me.rbtUnit2.Location = New System.Drawing.Point(105, 93)
        Me.rbtUnit2.Name = "rbtUnit2"
        Me.rbtUnit2.Size = New System.Drawing.Size(76, 20)
        Me.rbtUnit2.TabIndex = 1096
        Me.rbtUnit2.Text = "g/100 ml"
        Me.rbtUnit2.UseVisualStyleBackColor = True
        '
        'rbtUnit1
        '
        Me.rbtUnit1.AutoSize = True
        Me.rbtUnit1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtUnit1.ForeColor = System.Drawing.Color.Black
        Me.rbtUnit1.Location = New System.Drawing.Point(15, 95)
        Me.rbtUnit1.Name = "rbtUnit1"
        Me.rbtUnit1.Size = New System.Drawing.Size(69, 20)
        Me.rbtUnit1.TabIndex = 1095
        Me.rbtUnit1.Text = "g/100 g"
        Me.rbtUnit1.UseVisualStyleBackColor = True
        '
        'chkKontrolle
        '
        Me.chkKontrolle.AutoSize = True
        Me.chkKontrolle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkKontrolle.ForeColor = System.Drawing.Color.Black
        Me.chkKontrolle.Location = New System.Drawing.Point(15, 76)
        Me.chkKontrolle.Name = "chkKontrolle"
        Me.chkKontrolle.Size = New System.Drawing.Size(251, 20)
        Me.chkKontrolle.TabIndex = 1090
        Me.chkKontrolle.Text = "Kontrollmessung nach letzter Reaktion"
        Me.chkKontrolle.UseVisualStyleBackColor = True
        '
        'chkKennung
        '
        Me.chkKennung.AutoSize = True
        Me.chkKennung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkKennung.ForeColor = System.Drawing.Color.Black
        Me.chkKennung.Location = New System.Drawing.Point(15, 57)
        Me.chkKennung.Name = "chkKennung"
        Me.chkKennung.Size = New System.Drawing.Size(200, 20)
        Me.chkKennung.TabIndex = 1080
        Me.chkKennung.Text = "Küvettenkennung ausschalten"
        Me.chkKennung.UseVisualStyleBackColor = True
        '
        'chkUhr
        '
        Me.chkUhr.AutoSize = True
        Me.chkUhr.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUhr.ForeColor = System.Drawing.Color.Black
        Me.chkUhr.Location = New System.Drawing.Point(15, 37)
        Me.chkUhr.Name = "chkUhr"
        Me.chkUhr.Size = New System.Drawing.Size(166, 20)
        Me.chkUhr.TabIndex = 1070
        Me.chkUhr.Text = "Uhr automatisch starten"
        Me.chkUhr.UseVisualStyleBackColor = True
        '
        'chkLuft
        '
        Me.chkLuft.AutoSize = True
        Me.chkLuft.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLuft.ForeColor = System.Drawing.Color.Black
        Me.chkLuft.Location = New System.Drawing.Point(15, 18)
        Me.chkLuft.Name = "chkLuft"
        Me.chkLuft.Size = New System.Drawing.Size(144, 20)
        Me.chkLuft.TabIndex = 1060
        Me.chkLuft.Text = "Messung gegen Luft"
        Me.chkLuft.UseVisualStyleBackColor = True
        '
        'cmdInfo
        '
        Me.cmdInfo.Image = My.Resources.Resources.info2
        Me.cmdInfo.Location = New System.Drawing.Point(46, 507)
        Me.cmdInfo.Name = "cmdInfo"
        Me.cmdInfo.Size = New System.Drawing.Size(40, 40)
        Me.cmdInfo.TabIndex = 2093
        Me.cmdInfo.UseVisualStyleBackColor = True
        '
        'cmdStop
        '
        Me.cmdStop.Image = My.Resources.Resources.halt
        Me.cmdStop.Location = New System.Drawing.Point(882, 507)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(40, 40)
        Me.cmdStop.TabIndex = 2092
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'cmdNeuMessen
        '
        Me.cmdNeuMessen.Image = My.Resources.Resources.wiederholen
        Me.cmdNeuMessen.Location = New System.Drawing.Point(800, 507)
        Me.cmdNeuMessen.Name = "cmdNeuMessen"
        Me.cmdNeuMessen.Size = New System.Drawing.Size(40, 40)
        Me.cmdNeuMessen.TabIndex = 2091
        Me.cmdNeuMessen.UseVisualStyleBackColor = True
        '
        'cmdWeiter
        '
        Me.cmdWeiter.Image = My.Resources.Resources.rec
        Me.cmdWeiter.Location = New System.Drawing.Point(841, 507)
        Me.cmdWeiter.Name = "cmdWeiter"
        Me.cmdWeiter.Size = New System.Drawing.Size(40, 40)
        Me.cmdWeiter.TabIndex = 2030
        Me.cmdWeiter.UseVisualStyleBackColor = True
        '
        'cmdOpenOffice
        '
        Me.cmdOpenOffice.Image = My.Resources.Resources.ods
        Me.cmdOpenOffice.Location = New System.Drawing.Point(214, 507)
        Me.cmdOpenOffice.Name = "cmdOpenOffice"
        Me.cmdOpenOffice.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenOffice.TabIndex = 2050
        Me.cmdOpenOffice.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Image = My.Resources.Resources.excel3
        Me.cmdExcel.Location = New System.Drawing.Point(172, 507)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(40, 40)
        Me.cmdExcel.TabIndex = 2060
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'cmdStartUhr
        '
        Me.cmdStartUhr.Image = My.Resources.Resources.uhr2
        Me.cmdStartUhr.Location = New System.Drawing.Point(298, 507)
        Me.cmdStartUhr.Name = "cmdStartUhr"
        Me.cmdStartUhr.Size = New System.Drawing.Size(40, 40)
        Me.cmdStartUhr.TabIndex = 2010
        Me.cmdStartUhr.UseVisualStyleBackColor = True
        '
        'cmdRechnen
        '
        Me.cmdRechnen.Image = My.Resources.Resources.calc
        Me.cmdRechnen.Location = New System.Drawing.Point(923, 507)
        Me.cmdRechnen.Name = "cmdRechnen"
        Me.cmdRechnen.Size = New System.Drawing.Size(40, 40)
        Me.cmdRechnen.TabIndex = 204
        Me.cmdRechnen.UseVisualStyleBackColor = True
        Me.cmdRechnen.Visible = False
        '
        'cmdStopUhr
        '
        Me.cmdStopUhr.Image = My.Resources.Resources.uhr1
        Me.cmdStopUhr.Location = New System.Drawing.Point(340, 507)
        Me.cmdStopUhr.Name = "cmdStopUhr"
        Me.cmdStopUhr.Size = New System.Drawing.Size(40, 40)
        Me.cmdStopUhr.TabIndex = 2020
        Me.cmdStopUhr.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(88, 507)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 2080
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(4, 507)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 2090
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(130, 507)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 2070
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(256, 507)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 2000
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdSimulation
        '
        Me.cmdSimulation.Location = New System.Drawing.Point(617, 512)
        Me.cmdSimulation.Name = "cmdSimulation"
        Me.cmdSimulation.Size = New System.Drawing.Size(40, 40)
        Me.cmdSimulation.TabIndex = 2094
        Me.cmdSimulation.Text = "SIM"
        Me.cmdSimulation.UseVisualStyleBackColor = True
        '
        'frmEnzyme
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(975, 573)
        Me.Controls.Add(Me.cmdSimulation)
        Me.Controls.Add(Me.cmdInfo)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.cmdNeuMessen)
        Me.Controls.Add(Me.cmdWeiter)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.cmdOpenOffice)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.lblTableInfo)
        Me.Controls.Add(Me.cmdStartUhr)
        Me.Controls.Add(Me.cmdRechnen)
        Me.Controls.Add(Me.cmdStopUhr)
        Me.Controls.Add(Me.lblMessung)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmEnzyme"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Contoso UV/VIS - Enzymatische Teste"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
