<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBioanalytik
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            Cleanup()
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBioanalytik))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.lblID = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lstWL2 = New System.Windows.Forms.ComboBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.txtWL3 = New System.Windows.Forms.TextBox()
        Me.txtWL1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdSaveReport = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.txtBezeichnung = New System.Windows.Forms.TextBox()
        Me.lblBezeichnung = New System.Windows.Forms.Label()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdNeuberechnen = New System.Windows.Forms.Button()
        Me.lblFormelErgebnis = New System.Windows.Forms.Label()
        Me.lblFormel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblFormel2 = New System.Windows.Forms.Label()
        Me.lblFormel1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstProbe = New System.Windows.Forms.ComboBox()
        Me.txtFaktor = New System.Windows.Forms.TextBox()
        Me.lblFaktor = New System.Windows.Forms.Label()
        Me.lblProbe = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.txtWarnung = New System.Windows.Forms.TextBox()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOpenOffice = New System.Windows.Forms.Button()
        Me.cmdExcel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtID)
        Me.GroupBox1.Controls.Add(Me.lblID)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.lstWL2)
        Me.GroupBox1.Controls.Add(Me.RadioButton4)
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.txtWL3)
        Me.GroupBox1.Controls.Add(Me.txtWL1)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(299, 213)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Wellenlängen"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Red
        Me.Label14.Location = New System.Drawing.Point(278, 34)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(17, 22)
        Me.Label14.TabIndex = 4048
        Me.Label14.Text = "*"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Red
        Me.Label13.Location = New System.Drawing.Point(258, 172)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(17, 22)
        Me.Label13.TabIndex = 4047
        Me.Label13.Text = "*"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Red
        Me.Label12.Location = New System.Drawing.Point(260, 100)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(17, 22)
        Me.Label12.TabIndex = 4046
        Me.Label12.Text = "*"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.Red
        Me.Label27.Location = New System.Drawing.Point(260, 68)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(17, 22)
        Me.Label27.TabIndex = 4045
        Me.Label27.Text = "*"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Symbol", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(6, 177)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 20)
        Me.Label10.TabIndex = 603
        Me.Label10.Text = "l"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Symbol", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(6, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(18, 20)
        Me.Label3.TabIndex = 602
        Me.Label3.Text = "l"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Symbol", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(6, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(18, 20)
        Me.Label2.TabIndex = 601
        Me.Label2.Text = "l"
        '
        'txtID
        '
        Me.txtID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtID.ForeColor = System.Drawing.Color.Black
        Me.txtID.Location = New System.Drawing.Point(129, 37)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(148, 22)
        Me.txtID.TabIndex = 100
        '
        'lblID
        '
        Me.lblID.AutoSize = True
        Me.lblID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblID.ForeColor = System.Drawing.Color.Black
        Me.lblID.Location = New System.Drawing.Point(6, 40)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(57, 16)
        Me.lblID.TabIndex = 13
        Me.lblID.Text = "Saple ID"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(226, 178)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(26, 16)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "nm"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(229, 106)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(26, 16)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "nm"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(229, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(26, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "nm"
        '
        'lstWL2
        '
        Me.lstWL2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstWL2.FormattingEnabled = True
        Me.lstWL2.Location = New System.Drawing.Point(130, 103)
        Me.lstWL2.Name = "lstWL2"
        Me.lstWL2.Size = New System.Drawing.Size(86, 24)
        Me.lstWL2.TabIndex = 300
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Checked = True
        Me.RadioButton4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton4.ForeColor = System.Drawing.Color.Black
        Me.RadioButton4.Location = New System.Drawing.Point(8, 143)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(94, 20)
        Me.RadioButton4.TabIndex = 400
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "mit Nullwert"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton3.ForeColor = System.Drawing.Color.Black
        Me.RadioButton3.Location = New System.Drawing.Point(186, 143)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(99, 20)
        Me.RadioButton3.TabIndex = 500
        Me.RadioButton3.Text = "mit Referenz"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'txtWL3
        '
        Me.txtWL3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWL3.ForeColor = System.Drawing.Color.Black
        Me.txtWL3.Location = New System.Drawing.Point(130, 175)
        Me.txtWL3.Name = "txtWL3"
        Me.txtWL3.Size = New System.Drawing.Size(87, 22)
        Me.txtWL3.TabIndex = 600
        '
        'txtWL1
        '
        Me.txtWL1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWL1.ForeColor = System.Drawing.Color.Black
        Me.txtWL1.Location = New System.Drawing.Point(129, 69)
        Me.txtWL1.Name = "txtWL1"
        Me.txtWL1.Size = New System.Drawing.Size(87, 22)
        Me.txtWL1.TabIndex = 200
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(22, 180)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(15, 16)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "3"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(22, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 16)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(22, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(15, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdSaveReport)
        Me.GroupBox2.Controls.Add(Me.cmdPrint)
        Me.GroupBox2.Controls.Add(Me.txtBezeichnung)
        Me.GroupBox2.Controls.Add(Me.lblBezeichnung)
        Me.GroupBox2.Controls.Add(Me.cmdCopy)
        Me.GroupBox2.Controls.Add(Me.cmdNeuberechnen)
        Me.GroupBox2.Controls.Add(Me.lblFormelErgebnis)
        Me.GroupBox2.Controls.Add(Me.lblFormel)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.lblFormel2)
        Me.GroupBox2.Controls.Add(Me.lblFormel1)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.lstProbe)
        Me.GroupBox2.Controls.Add(Me.txtFaktor)
        Me.GroupBox2.Controls.Add(Me.lblFaktor)
        Me.GroupBox2.Controls.Add(Me.lblProbe)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(6, 294)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(361, 210)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Bestimmung"
        '
        'cmdSaveReport
        '
        Me.cmdSaveReport.Image = My.Resources.Resources.saveprotokoll
        Me.cmdSaveReport.Location = New System.Drawing.Point(315, 111)
        Me.cmdSaveReport.Name = "cmdSaveReport"
        Me.cmdSaveReport.Size = New System.Drawing.Size(40, 40)
        Me.cmdSaveReport.TabIndex = 1212
        Me.cmdSaveReport.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(315, 160)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 1211
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'txtBezeichnung
        '
        Me.txtBezeichnung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBezeichnung.ForeColor = System.Drawing.Color.Black
        Me.txtBezeichnung.Location = New System.Drawing.Point(124, 45)
        Me.txtBezeichnung.Name = "txtBezeichnung"
        Me.txtBezeichnung.Size = New System.Drawing.Size(168, 22)
        Me.txtBezeichnung.TabIndex = 700
        '
        'lblBezeichnung
        '
        Me.lblBezeichnung.AutoSize = True
        Me.lblBezeichnung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBezeichnung.ForeColor = System.Drawing.Color.Black
        Me.lblBezeichnung.Location = New System.Drawing.Point(12, 51)
        Me.lblBezeichnung.Name = "lblBezeichnung"
        Me.lblBezeichnung.Size = New System.Drawing.Size(83, 16)
        Me.lblBezeichnung.TabIndex = 1209
        Me.lblBezeichnung.Text = "Bezeichnung"
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(315, 62)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 1208
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdNeuberechnen
        '
        Me.cmdNeuberechnen.Image = My.Resources.Resources.Muell
        Me.cmdNeuberechnen.Location = New System.Drawing.Point(315, 13)
        Me.cmdNeuberechnen.Name = "cmdNeuberechnen"
        Me.cmdNeuberechnen.Size = New System.Drawing.Size(40, 40)
        Me.cmdNeuberechnen.TabIndex = 900
        Me.cmdNeuberechnen.UseVisualStyleBackColor = True
        '
        'lblFormelErgebnis
        '
        Me.lblFormelErgebnis.AutoSize = True
        Me.lblFormelErgebnis.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormelErgebnis.ForeColor = System.Drawing.Color.Navy
        Me.lblFormelErgebnis.Location = New System.Drawing.Point(120, 166)
        Me.lblFormelErgebnis.Name = "lblFormelErgebnis"
        Me.lblFormelErgebnis.Size = New System.Drawing.Size(62, 19)
        Me.lblFormelErgebnis.TabIndex = 17
        Me.lblFormelErgebnis.Text = "Formel"
        '
        'lblFormel
        '
        Me.lblFormel.AutoSize = True
        Me.lblFormel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormel.ForeColor = System.Drawing.Color.Navy
        Me.lblFormel.Location = New System.Drawing.Point(12, 122)
        Me.lblFormel.Name = "lblFormel"
        Me.lblFormel.Size = New System.Drawing.Size(62, 19)
        Me.lblFormel.TabIndex = 12
        Me.lblFormel.Text = "Formel"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(66, 166)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(18, 19)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "="
        '
        'lblFormel2
        '
        Me.lblFormel2.AutoSize = True
        Me.lblFormel2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormel2.ForeColor = System.Drawing.Color.Navy
        Me.lblFormel2.Location = New System.Drawing.Point(12, 182)
        Me.lblFormel2.Name = "lblFormel2"
        Me.lblFormel2.Size = New System.Drawing.Size(62, 19)
        Me.lblFormel2.TabIndex = 15
        Me.lblFormel2.Text = "Formel"
        '
        'lblFormel1
        '
        Me.lblFormel1.AutoSize = True
        Me.lblFormel1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormel1.ForeColor = System.Drawing.Color.Navy
        Me.lblFormel1.Location = New System.Drawing.Point(12, 150)
        Me.lblFormel1.Name = "lblFormel1"
        Me.lblFormel1.Size = New System.Drawing.Size(62, 19)
        Me.lblFormel1.TabIndex = 14
        Me.lblFormel1.Text = "Formel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(12, 166)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 19)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "------------"
        '
        'lstProbe
        '
        Me.lstProbe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstProbe.FormattingEnabled = True
        Me.lstProbe.Location = New System.Drawing.Point(125, 13)
        Me.lstProbe.Name = "lstProbe"
        Me.lstProbe.Size = New System.Drawing.Size(167, 24)
        Me.lstProbe.TabIndex = 700
        '
        'txtFaktor
        '
        Me.txtFaktor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFaktor.ForeColor = System.Drawing.Color.Black
        Me.txtFaktor.Location = New System.Drawing.Point(124, 78)
        Me.txtFaktor.Name = "txtFaktor"
        Me.txtFaktor.Size = New System.Drawing.Size(168, 22)
        Me.txtFaktor.TabIndex = 800
        '
        'lblFaktor
        '
        Me.lblFaktor.AutoSize = True
        Me.lblFaktor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFaktor.ForeColor = System.Drawing.Color.Black
        Me.lblFaktor.Location = New System.Drawing.Point(12, 84)
        Me.lblFaktor.Name = "lblFaktor"
        Me.lblFaktor.Size = New System.Drawing.Size(45, 16)
        Me.lblFaktor.TabIndex = 2
        Me.lblFaktor.Text = "Faktor"
        '
        'lblProbe
        '
        Me.lblProbe.AutoSize = True
        Me.lblProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProbe.ForeColor = System.Drawing.Color.Black
        Me.lblProbe.Location = New System.Drawing.Point(12, 18)
        Me.lblProbe.Name = "lblProbe"
        Me.lblProbe.Size = New System.Drawing.Size(42, 16)
        Me.lblProbe.TabIndex = 1
        Me.lblProbe.Text = "Probe"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(6, 519)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(361, 19)
        Me.ProgressBar1.TabIndex = 11
        '
        'txtWarnung
        '
        Me.txtWarnung.BackColor = System.Drawing.SystemColors.Control
        Me.txtWarnung.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtWarnung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWarnung.ForeColor = System.Drawing.Color.Red
        Me.txtWarnung.Location = New System.Drawing.Point(6, 238)
        Me.txtWarnung.Multiline = True
        Me.txtWarnung.Name = "txtWarnung"
        Me.txtWarnung.Size = New System.Drawing.Size(361, 47)
        Me.txtWarnung.TabIndex = 20
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(322, 184)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 1100
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(323, 40)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 1000
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdOpenOffice
        '
        Me.cmdOpenOffice.Image = My.Resources.Resources.ods
        Me.cmdOpenOffice.Location = New System.Drawing.Point(322, 136)
        Me.cmdOpenOffice.Name = "cmdOpenOffice"
        Me.cmdOpenOffice.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenOffice.TabIndex = 10020
        Me.cmdOpenOffice.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Image = My.Resources.Resources.excel3
        Me.cmdExcel.Location = New System.Drawing.Point(323, 88)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(40, 40)
        Me.cmdExcel.TabIndex = 10021
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'frmBioanalytik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(380, 568)
        Me.Controls.Add(Me.cmdOpenOffice)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.txtWarnung)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBioanalytik"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmBioanalytik"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Public WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Public WithEvents txtWL3 As System.Windows.Forms.TextBox
    Public WithEvents txtWL1 As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lstWL2 As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents lstProbe As System.Windows.Forms.ComboBox
    Public WithEvents txtFaktor As System.Windows.Forms.TextBox
    Public WithEvents lblFaktor As System.Windows.Forms.Label
    Public WithEvents lblProbe As System.Windows.Forms.Label
    Public WithEvents lblFormelErgebnis As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents lblFormel2 As System.Windows.Forms.Label
    Public WithEvents lblFormel1 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblFormel As System.Windows.Forms.Label
    Public WithEvents cmdNeuberechnen As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents txtWarnung As System.Windows.Forms.TextBox
    Public WithEvents lblID As System.Windows.Forms.Label
    Public WithEvents txtID As System.Windows.Forms.TextBox
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents txtBezeichnung As System.Windows.Forms.TextBox
    Public WithEvents lblBezeichnung As System.Windows.Forms.Label
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdSaveReport As System.Windows.Forms.Button
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOpenOffice As System.Windows.Forms.Button
    Public WithEvents cmdExcel As System.Windows.Forms.Button
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
End Class
