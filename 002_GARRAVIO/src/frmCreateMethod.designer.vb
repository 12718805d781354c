Partial Class frmCreateMethod
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateMethod))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkTurbidity = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lstCuvette = New System.Windows.Forms.ComboBox
        Me.lblKuevette = New System.Windows.Forms.Label
        Me.lstNummer = New System.Windows.Forms.ComboBox
        Me.lstTyp = New System.Windows.Forms.ComboBox
        Me.lblDecimals = New System.Windows.Forms.Label
        Me.lblTyp = New System.Windows.Forms.Label
        Me.lblTitel = New System.Windows.Forms.Label
        Me.lstDecimals = New System.Windows.Forms.ComboBox
        Me.txtTitel = New System.Windows.Forms.TextBox
        Me.lblNummer = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.lstMinuten2 = New System.Windows.Forms.ComboBox
        Me.lstSekunden2 = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblReaktionszeit3 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblMulti3 = New System.Windows.Forms.Label
        Me.lblMulti4 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtMultiWL3 = New System.Windows.Forms.TextBox
        Me.txtMultiWL4 = New System.Windows.Forms.TextBox
        Me.txtMultiWL1 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtMultiWL2 = New System.Windows.Forms.TextBox
        Me.lblMulti2 = New System.Windows.Forms.Label
        Me.lblMulti1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtBarCode = New System.Windows.Forms.TextBox
        Me.lstMinuten = New System.Windows.Forms.ComboBox
        Me.lstSekunden = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblReaktionszeit = New System.Windows.Forms.Label
        Me.txtVon = New System.Windows.Forms.TextBox
        Me.txtForm = New System.Windows.Forms.TextBox
        Me.txtBis = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtF4 = New System.Windows.Forms.TextBox
        Me.lstUnit = New System.Windows.Forms.ComboBox
        Me.lstRichtung = New System.Windows.Forms.ComboBox
        Me.txtF3 = New System.Windows.Forms.TextBox
        Me.txtF2 = New System.Windows.Forms.TextBox
        Me.txtF1 = New System.Windows.Forms.TextBox
        Me.txtF0 = New System.Windows.Forms.TextBox
        Me.txtNormalWL = New System.Windows.Forms.TextBox
        Me.lblBis = New System.Windows.Forms.Label
        Me.lblF4 = New System.Windows.Forms.Label
        Me.lblF3 = New System.Windows.Forms.Label
        Me.lblF2 = New System.Windows.Forms.Label
        Me.lblF1 = New System.Windows.Forms.Label
        Me.lblF0 = New System.Windows.Forms.Label
        Me.lblWellenlänge = New System.Windows.Forms.Label
        Me.lblVon = New System.Windows.Forms.Label
        Me.lblForm = New System.Windows.Forms.Label
        Me.lblRichtung = New System.Windows.Forms.Label
        Me.lblUnit = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.lstScanKinInt = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtScanKinNo = New System.Windows.Forms.TextBox
        Me.lblScanCinInt = New System.Windows.Forms.Label
        Me.lblScanCinNo = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtScanCin1 = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtScanCin2 = New System.Windows.Forms.TextBox
        Me.lblScanCin2 = New System.Windows.Forms.Label
        Me.lblScanCin1 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblInSec = New System.Windows.Forms.Label
        Me.txtTime2 = New System.Windows.Forms.TextBox
        Me.txtTime1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblInMin = New System.Windows.Forms.Label
        Me.txtKinetikWL = New System.Windows.Forms.TextBox
        Me.lblTime1 = New System.Windows.Forms.Label
        Me.lblWellenlänge2 = New System.Windows.Forms.Label
        Me.lblTime2 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtScanWL1 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtScanWL2 = New System.Windows.Forms.TextBox
        Me.lblScan2 = New System.Windows.Forms.Label
        Me.lblScan1 = New System.Windows.Forms.Label
        Me.cmdCheck = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblToolTip = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkTurbidity)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lstCuvette)
        Me.GroupBox1.Controls.Add(Me.lblKuevette)
        Me.GroupBox1.Controls.Add(Me.lstNummer)
        Me.GroupBox1.Controls.Add(Me.lstTyp)
        Me.GroupBox1.Controls.Add(Me.lblDecimals)
        Me.GroupBox1.Controls.Add(Me.lblTyp)
        Me.GroupBox1.Controls.Add(Me.lblTitel)
        Me.GroupBox1.Controls.Add(Me.lstDecimals)
        Me.GroupBox1.Controls.Add(Me.txtTitel)
        Me.GroupBox1.Controls.Add(Me.lblNummer)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(14, 8)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(517, 137)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Allgemein"
        '
        'chkTurbidity
        '
        Me.chkTurbidity.AutoSize = True
        Me.chkTurbidity.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTurbidity.ForeColor = System.Drawing.Color.Black
        Me.chkTurbidity.Location = New System.Drawing.Point(337, 111)
        Me.chkTurbidity.Name = "chkTurbidity"
        Me.chkTurbidity.Size = New System.Drawing.Size(94, 20)
        Me.chkTurbidity.TabIndex = 501
        Me.chkTurbidity.Text = "CheckBox1"
        Me.chkTurbidity.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(482, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 16)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "mm"
        '
        'lstCuvette
        '
        Me.lstCuvette.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstCuvette.ForeColor = System.Drawing.Color.Black
        Me.lstCuvette.FormattingEnabled = True
        Me.lstCuvette.Location = New System.Drawing.Point(395, 74)
        Me.lstCuvette.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstCuvette.Name = "lstCuvette"
        Me.lstCuvette.Size = New System.Drawing.Size(80, 24)
        Me.lstCuvette.TabIndex = 500
        '
        'lblKuevette
        '
        Me.lblKuevette.AutoSize = True
        Me.lblKuevette.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKuevette.ForeColor = System.Drawing.Color.Black
        Me.lblKuevette.Location = New System.Drawing.Point(328, 79)
        Me.lblKuevette.Name = "lblKuevette"
        Me.lblKuevette.Size = New System.Drawing.Size(51, 16)
        Me.lblKuevette.TabIndex = 8
        Me.lblKuevette.Text = "Küvette"
        '
        'lstNummer
        '
        Me.lstNummer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstNummer.ForeColor = System.Drawing.Color.Black
        Me.lstNummer.FormattingEnabled = True
        Me.lstNummer.Location = New System.Drawing.Point(163, 16)
        Me.lstNummer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstNummer.Name = "lstNummer"
        Me.lstNummer.Size = New System.Drawing.Size(127, 24)
        Me.lstNummer.TabIndex = 100
        '
        'lstTyp
        '
        Me.lstTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstTyp.ForeColor = System.Drawing.Color.Black
        Me.lstTyp.FormattingEnabled = True
        Me.lstTyp.Location = New System.Drawing.Point(163, 74)
        Me.lstTyp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstTyp.Name = "lstTyp"
        Me.lstTyp.Size = New System.Drawing.Size(151, 24)
        Me.lstTyp.TabIndex = 300
        '
        'lblDecimals
        '
        Me.lblDecimals.AutoSize = True
        Me.lblDecimals.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDecimals.ForeColor = System.Drawing.Color.Black
        Me.lblDecimals.Location = New System.Drawing.Point(14, 108)
        Me.lblDecimals.Name = "lblDecimals"
        Me.lblDecimals.Size = New System.Drawing.Size(137, 16)
        Me.lblDecimals.TabIndex = 5
        Me.lblDecimals.Text = "Anzahl Decimalstellen"
        '
        'lblTyp
        '
        Me.lblTyp.AutoSize = True
        Me.lblTyp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTyp.ForeColor = System.Drawing.Color.Black
        Me.lblTyp.Location = New System.Drawing.Point(14, 79)
        Me.lblTyp.Name = "lblTyp"
        Me.lblTyp.Size = New System.Drawing.Size(89, 16)
        Me.lblTyp.TabIndex = 4
        Me.lblTyp.Text = "Methoden-Typ"
        '
        'lblTitel
        '
        Me.lblTitel.AutoSize = True
        Me.lblTitel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitel.ForeColor = System.Drawing.Color.Black
        Me.lblTitel.Location = New System.Drawing.Point(14, 48)
        Me.lblTitel.Name = "lblTitel"
        Me.lblTitel.Size = New System.Drawing.Size(78, 16)
        Me.lblTitel.TabIndex = 3
        Me.lblTitel.Text = "Titel / Name"
        '
        'lstDecimals
        '
        Me.lstDecimals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDecimals.ForeColor = System.Drawing.Color.Black
        Me.lstDecimals.FormattingEnabled = True
        Me.lstDecimals.Location = New System.Drawing.Point(163, 104)
        Me.lstDecimals.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstDecimals.Name = "lstDecimals"
        Me.lstDecimals.Size = New System.Drawing.Size(151, 24)
        Me.lstDecimals.TabIndex = 400
        '
        'txtTitel
        '
        Me.txtTitel.ForeColor = System.Drawing.Color.Black
        Me.txtTitel.Location = New System.Drawing.Point(163, 45)
        Me.txtTitel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtTitel.Name = "txtTitel"
        Me.txtTitel.Size = New System.Drawing.Size(348, 22)
        Me.txtTitel.TabIndex = 200
        '
        'lblNummer
        '
        Me.lblNummer.AutoSize = True
        Me.lblNummer.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNummer.ForeColor = System.Drawing.Color.Black
        Me.lblNummer.Location = New System.Drawing.Point(14, 21)
        Me.lblNummer.Name = "lblNummer"
        Me.lblNummer.Size = New System.Drawing.Size(112, 16)
        Me.lblNummer.TabIndex = 0
        Me.lblNummer.Text = "Methodennummer"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lstMinuten2)
        Me.GroupBox5.Controls.Add(Me.lstSekunden2)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.lblReaktionszeit3)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.lblMulti3)
        Me.GroupBox5.Controls.Add(Me.lblMulti4)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.txtMultiWL3)
        Me.GroupBox5.Controls.Add(Me.txtMultiWL4)
        Me.GroupBox5.Controls.Add(Me.txtMultiWL1)
        Me.GroupBox5.Controls.Add(Me.Label8)
        Me.GroupBox5.Controls.Add(Me.txtMultiWL2)
        Me.GroupBox5.Controls.Add(Me.lblMulti2)
        Me.GroupBox5.Controls.Add(Me.lblMulti1)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox5.Location = New System.Drawing.Point(66, 259)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(517, 190)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Multi-Wellenlängen Messung"
        '
        'lstMinuten2
        '
        Me.lstMinuten2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstMinuten2.ForeColor = System.Drawing.Color.Black
        Me.lstMinuten2.FormattingEnabled = True
        Me.lstMinuten2.Location = New System.Drawing.Point(339, 150)
        Me.lstMinuten2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstMinuten2.Name = "lstMinuten2"
        Me.lstMinuten2.Size = New System.Drawing.Size(95, 24)
        Me.lstMinuten2.TabIndex = 48
        '
        'lstSekunden2
        '
        Me.lstSekunden2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstSekunden2.ForeColor = System.Drawing.Color.Black
        Me.lstSekunden2.FormattingEnabled = True
        Me.lstSekunden2.Location = New System.Drawing.Point(174, 150)
        Me.lstSekunden2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstSekunden2.Name = "lstSekunden2"
        Me.lstSekunden2.Size = New System.Drawing.Size(80, 24)
        Me.lstSekunden2.TabIndex = 47
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(455, 153)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(33, 16)
        Me.Label14.TabIndex = 46
        Me.Label14.Text = "min."
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(268, 153)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(33, 16)
        Me.Label15.TabIndex = 45
        Me.Label15.Text = "sec."
        '
        'lblReaktionszeit3
        '
        Me.lblReaktionszeit3.AutoSize = True
        Me.lblReaktionszeit3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReaktionszeit3.ForeColor = System.Drawing.Color.Black
        Me.lblReaktionszeit3.Location = New System.Drawing.Point(15, 153)
        Me.lblReaktionszeit3.Name = "lblReaktionszeit3"
        Me.lblReaktionszeit3.Size = New System.Drawing.Size(87, 16)
        Me.lblReaktionszeit3.TabIndex = 44
        Me.lblReaktionszeit3.Text = "Reaktionszeit"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(447, 29)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(26, 16)
        Me.Label9.TabIndex = 43
        Me.Label9.Text = "nm"
        '
        'lblMulti3
        '
        Me.lblMulti3.AutoSize = True
        Me.lblMulti3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMulti3.ForeColor = System.Drawing.Color.Black
        Me.lblMulti3.Location = New System.Drawing.Point(15, 92)
        Me.lblMulti3.Name = "lblMulti3"
        Me.lblMulti3.Size = New System.Drawing.Size(100, 16)
        Me.lblMulti3.TabIndex = 40
        Me.lblMulti3.Text = "bis Wellenlänge"
        '
        'lblMulti4
        '
        Me.lblMulti4.AutoSize = True
        Me.lblMulti4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMulti4.ForeColor = System.Drawing.Color.Black
        Me.lblMulti4.Location = New System.Drawing.Point(15, 122)
        Me.lblMulti4.Name = "lblMulti4"
        Me.lblMulti4.Size = New System.Drawing.Size(100, 16)
        Me.lblMulti4.TabIndex = 39
        Me.lblMulti4.Text = "bis Wellenlänge"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(447, 92)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(26, 16)
        Me.Label12.TabIndex = 38
        Me.Label12.Text = "nm"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(447, 122)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(26, 16)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "nm"
        '
        'txtMultiWL3
        '
        Me.txtMultiWL3.ForeColor = System.Drawing.Color.Black
        Me.txtMultiWL3.Location = New System.Drawing.Point(339, 89)
        Me.txtMultiWL3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtMultiWL3.Name = "txtMultiWL3"
        Me.txtMultiWL3.Size = New System.Drawing.Size(95, 22)
        Me.txtMultiWL3.TabIndex = 36
        '
        'txtMultiWL4
        '
        Me.txtMultiWL4.ForeColor = System.Drawing.Color.Black
        Me.txtMultiWL4.Location = New System.Drawing.Point(339, 119)
        Me.txtMultiWL4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtMultiWL4.Name = "txtMultiWL4"
        Me.txtMultiWL4.Size = New System.Drawing.Size(95, 22)
        Me.txtMultiWL4.TabIndex = 35
        '
        'txtMultiWL1
        '
        Me.txtMultiWL1.ForeColor = System.Drawing.Color.Black
        Me.txtMultiWL1.Location = New System.Drawing.Point(339, 26)
        Me.txtMultiWL1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtMultiWL1.Name = "txtMultiWL1"
        Me.txtMultiWL1.Size = New System.Drawing.Size(95, 22)
        Me.txtMultiWL1.TabIndex = 33
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(447, 62)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(26, 16)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "nm"
        '
        'txtMultiWL2
        '
        Me.txtMultiWL2.ForeColor = System.Drawing.Color.Black
        Me.txtMultiWL2.Location = New System.Drawing.Point(339, 59)
        Me.txtMultiWL2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtMultiWL2.Name = "txtMultiWL2"
        Me.txtMultiWL2.Size = New System.Drawing.Size(95, 22)
        Me.txtMultiWL2.TabIndex = 18
        '
        'lblMulti2
        '
        Me.lblMulti2.AutoSize = True
        Me.lblMulti2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMulti2.ForeColor = System.Drawing.Color.Black
        Me.lblMulti2.Location = New System.Drawing.Point(15, 59)
        Me.lblMulti2.Name = "lblMulti2"
        Me.lblMulti2.Size = New System.Drawing.Size(100, 16)
        Me.lblMulti2.TabIndex = 11
        Me.lblMulti2.Text = "bis Wellenlänge"
        '
        'lblMulti1
        '
        Me.lblMulti1.AutoSize = True
        Me.lblMulti1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMulti1.ForeColor = System.Drawing.Color.Black
        Me.lblMulti1.Location = New System.Drawing.Point(15, 29)
        Me.lblMulti1.Name = "lblMulti1"
        Me.lblMulti1.Size = New System.Drawing.Size(97, 16)
        Me.lblMulti1.TabIndex = 5
        Me.lblMulti1.Text = "ab Wellenlänge"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtBarCode)
        Me.GroupBox2.Controls.Add(Me.lstMinuten)
        Me.GroupBox2.Controls.Add(Me.lstSekunden)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.lblReaktionszeit)
        Me.GroupBox2.Controls.Add(Me.txtVon)
        Me.GroupBox2.Controls.Add(Me.txtForm)
        Me.GroupBox2.Controls.Add(Me.txtBis)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtF4)
        Me.GroupBox2.Controls.Add(Me.lstUnit)
        Me.GroupBox2.Controls.Add(Me.lstRichtung)
        Me.GroupBox2.Controls.Add(Me.txtF3)
        Me.GroupBox2.Controls.Add(Me.txtF2)
        Me.GroupBox2.Controls.Add(Me.txtF1)
        Me.GroupBox2.Controls.Add(Me.txtF0)
        Me.GroupBox2.Controls.Add(Me.txtNormalWL)
        Me.GroupBox2.Controls.Add(Me.lblBis)
        Me.GroupBox2.Controls.Add(Me.lblF4)
        Me.GroupBox2.Controls.Add(Me.lblF3)
        Me.GroupBox2.Controls.Add(Me.lblF2)
        Me.GroupBox2.Controls.Add(Me.lblF1)
        Me.GroupBox2.Controls.Add(Me.lblF0)
        Me.GroupBox2.Controls.Add(Me.lblWellenlänge)
        Me.GroupBox2.Controls.Add(Me.lblVon)
        Me.GroupBox2.Controls.Add(Me.lblForm)
        Me.GroupBox2.Controls.Add(Me.lblRichtung)
        Me.GroupBox2.Controls.Add(Me.lblUnit)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(266, 457)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(517, 237)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Normale Methode"
        '
        'txtBarCode
        '
        Me.txtBarCode.ForeColor = System.Drawing.Color.Black
        Me.txtBarCode.Location = New System.Drawing.Point(370, 16)
        Me.txtBarCode.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtBarCode.Name = "txtBarCode"
        Me.txtBarCode.Size = New System.Drawing.Size(95, 22)
        Me.txtBarCode.TabIndex = 41
        '
        'lstMinuten
        '
        Me.lstMinuten.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstMinuten.ForeColor = System.Drawing.Color.Black
        Me.lstMinuten.FormattingEnabled = True
        Me.lstMinuten.Location = New System.Drawing.Point(370, 199)
        Me.lstMinuten.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstMinuten.Name = "lstMinuten"
        Me.lstMinuten.Size = New System.Drawing.Size(80, 24)
        Me.lstMinuten.TabIndex = 40
        '
        'lstSekunden
        '
        Me.lstSekunden.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstSekunden.ForeColor = System.Drawing.Color.Black
        Me.lstSekunden.FormattingEnabled = True
        Me.lstSekunden.Location = New System.Drawing.Point(141, 196)
        Me.lstSekunden.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstSekunden.Name = "lstSekunden"
        Me.lstSekunden.Size = New System.Drawing.Size(109, 24)
        Me.lstSekunden.TabIndex = 39
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(456, 203)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(33, 16)
        Me.Label13.TabIndex = 38
        Me.Label13.Text = "min."
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(255, 203)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 16)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "sec."
        '
        'lblReaktionszeit
        '
        Me.lblReaktionszeit.AutoSize = True
        Me.lblReaktionszeit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReaktionszeit.ForeColor = System.Drawing.Color.Black
        Me.lblReaktionszeit.Location = New System.Drawing.Point(15, 202)
        Me.lblReaktionszeit.Name = "lblReaktionszeit"
        Me.lblReaktionszeit.Size = New System.Drawing.Size(87, 16)
        Me.lblReaktionszeit.TabIndex = 35
        Me.lblReaktionszeit.Text = "Reaktionszeit"
        '
        'txtVon
        '
        Me.txtVon.ForeColor = System.Drawing.Color.Black
        Me.txtVon.Location = New System.Drawing.Point(142, 136)
        Me.txtVon.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtVon.Name = "txtVon"
        Me.txtVon.Size = New System.Drawing.Size(108, 22)
        Me.txtVon.TabIndex = 33
        '
        'txtForm
        '
        Me.txtForm.ForeColor = System.Drawing.Color.Black
        Me.txtForm.Location = New System.Drawing.Point(142, 76)
        Me.txtForm.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtForm.Name = "txtForm"
        Me.txtForm.Size = New System.Drawing.Size(108, 22)
        Me.txtForm.TabIndex = 32
        '
        'txtBis
        '
        Me.txtBis.ForeColor = System.Drawing.Color.Black
        Me.txtBis.Location = New System.Drawing.Point(142, 166)
        Me.txtBis.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtBis.Name = "txtBis"
        Me.txtBis.Size = New System.Drawing.Size(108, 22)
        Me.txtBis.TabIndex = 31
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(288, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 16)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "BAR-Code :"
        '
        'txtF4
        '
        Me.txtF4.ForeColor = System.Drawing.Color.Black
        Me.txtF4.Location = New System.Drawing.Point(370, 166)
        Me.txtF4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF4.Name = "txtF4"
        Me.txtF4.Size = New System.Drawing.Size(95, 22)
        Me.txtF4.TabIndex = 29
        '
        'lstUnit
        '
        Me.lstUnit.ForeColor = System.Drawing.Color.Black
        Me.lstUnit.FormattingEnabled = True
        Me.lstUnit.Location = New System.Drawing.Point(142, 47)
        Me.lstUnit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstUnit.Name = "lstUnit"
        Me.lstUnit.Size = New System.Drawing.Size(108, 24)
        Me.lstUnit.TabIndex = 25
        '
        'lstRichtung
        '
        Me.lstRichtung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstRichtung.Enabled = False
        Me.lstRichtung.ForeColor = System.Drawing.Color.Black
        Me.lstRichtung.FormattingEnabled = True
        Me.lstRichtung.Location = New System.Drawing.Point(142, 105)
        Me.lstRichtung.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstRichtung.Name = "lstRichtung"
        Me.lstRichtung.Size = New System.Drawing.Size(108, 24)
        Me.lstRichtung.TabIndex = 24
        '
        'txtF3
        '
        Me.txtF3.ForeColor = System.Drawing.Color.Black
        Me.txtF3.Location = New System.Drawing.Point(370, 136)
        Me.txtF3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF3.Name = "txtF3"
        Me.txtF3.Size = New System.Drawing.Size(95, 22)
        Me.txtF3.TabIndex = 22
        '
        'txtF2
        '
        Me.txtF2.ForeColor = System.Drawing.Color.Black
        Me.txtF2.Location = New System.Drawing.Point(370, 106)
        Me.txtF2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF2.Name = "txtF2"
        Me.txtF2.Size = New System.Drawing.Size(95, 22)
        Me.txtF2.TabIndex = 21
        '
        'txtF1
        '
        Me.txtF1.ForeColor = System.Drawing.Color.Black
        Me.txtF1.Location = New System.Drawing.Point(370, 76)
        Me.txtF1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF1.Name = "txtF1"
        Me.txtF1.Size = New System.Drawing.Size(95, 22)
        Me.txtF1.TabIndex = 20
        '
        'txtF0
        '
        Me.txtF0.ForeColor = System.Drawing.Color.Black
        Me.txtF0.Location = New System.Drawing.Point(370, 46)
        Me.txtF0.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtF0.Name = "txtF0"
        Me.txtF0.Size = New System.Drawing.Size(95, 22)
        Me.txtF0.TabIndex = 19
        '
        'txtNormalWL
        '
        Me.txtNormalWL.ForeColor = System.Drawing.Color.Black
        Me.txtNormalWL.Location = New System.Drawing.Point(142, 17)
        Me.txtNormalWL.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtNormalWL.Name = "txtNormalWL"
        Me.txtNormalWL.Size = New System.Drawing.Size(108, 22)
        Me.txtNormalWL.TabIndex = 18
        '
        'lblBis
        '
        Me.lblBis.AutoSize = True
        Me.lblBis.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBis.ForeColor = System.Drawing.Color.Black
        Me.lblBis.Location = New System.Drawing.Point(15, 172)
        Me.lblBis.Name = "lblBis"
        Me.lblBis.Size = New System.Drawing.Size(73, 16)
        Me.lblBis.TabIndex = 17
        Me.lblBis.Text = "Bereich bis"
        '
        'lblF4
        '
        Me.lblF4.AutoSize = True
        Me.lblF4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF4.ForeColor = System.Drawing.Color.Black
        Me.lblF4.Location = New System.Drawing.Point(289, 169)
        Me.lblF4.Name = "lblF4"
        Me.lblF4.Size = New System.Drawing.Size(31, 16)
        Me.lblF4.TabIndex = 16
        Me.lblF4.Text = "F4 :"
        '
        'lblF3
        '
        Me.lblF3.AutoSize = True
        Me.lblF3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF3.ForeColor = System.Drawing.Color.Black
        Me.lblF3.Location = New System.Drawing.Point(289, 139)
        Me.lblF3.Name = "lblF3"
        Me.lblF3.Size = New System.Drawing.Size(31, 16)
        Me.lblF3.TabIndex = 15
        Me.lblF3.Text = "F3 :"
        '
        'lblF2
        '
        Me.lblF2.AutoSize = True
        Me.lblF2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF2.ForeColor = System.Drawing.Color.Black
        Me.lblF2.Location = New System.Drawing.Point(289, 109)
        Me.lblF2.Name = "lblF2"
        Me.lblF2.Size = New System.Drawing.Size(31, 16)
        Me.lblF2.TabIndex = 14
        Me.lblF2.Text = "F2 :"
        '
        'lblF1
        '
        Me.lblF1.AutoSize = True
        Me.lblF1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF1.ForeColor = System.Drawing.Color.Black
        Me.lblF1.Location = New System.Drawing.Point(289, 79)
        Me.lblF1.Name = "lblF1"
        Me.lblF1.Size = New System.Drawing.Size(31, 16)
        Me.lblF1.TabIndex = 13
        Me.lblF1.Text = "F1 :"
        '
        'lblF0
        '
        Me.lblF0.AutoSize = True
        Me.lblF0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF0.ForeColor = System.Drawing.Color.Black
        Me.lblF0.Location = New System.Drawing.Point(289, 49)
        Me.lblF0.Name = "lblF0"
        Me.lblF0.Size = New System.Drawing.Size(31, 16)
        Me.lblF0.TabIndex = 12
        Me.lblF0.Text = "F0 :"
        '
        'lblWellenlänge
        '
        Me.lblWellenlänge.AutoSize = True
        Me.lblWellenlänge.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWellenlänge.ForeColor = System.Drawing.Color.Black
        Me.lblWellenlänge.Location = New System.Drawing.Point(14, 20)
        Me.lblWellenlänge.Name = "lblWellenlänge"
        Me.lblWellenlänge.Size = New System.Drawing.Size(129, 16)
        Me.lblWellenlänge.TabIndex = 11
        Me.lblWellenlänge.Text = "Wellenlänge [nm] :"
        '
        'lblVon
        '
        Me.lblVon.AutoSize = True
        Me.lblVon.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVon.ForeColor = System.Drawing.Color.Black
        Me.lblVon.Location = New System.Drawing.Point(15, 143)
        Me.lblVon.Name = "lblVon"
        Me.lblVon.Size = New System.Drawing.Size(75, 16)
        Me.lblVon.TabIndex = 10
        Me.lblVon.Text = "Bereich von"
        '
        'lblForm
        '
        Me.lblForm.AutoSize = True
        Me.lblForm.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblForm.ForeColor = System.Drawing.Color.Black
        Me.lblForm.Location = New System.Drawing.Point(15, 83)
        Me.lblForm.Name = "lblForm"
        Me.lblForm.Size = New System.Drawing.Size(38, 16)
        Me.lblForm.TabIndex = 9
        Me.lblForm.Text = "Form"
        '
        'lblRichtung
        '
        Me.lblRichtung.AutoSize = True
        Me.lblRichtung.Enabled = False
        Me.lblRichtung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRichtung.ForeColor = System.Drawing.Color.Black
        Me.lblRichtung.Location = New System.Drawing.Point(15, 111)
        Me.lblRichtung.Name = "lblRichtung"
        Me.lblRichtung.Size = New System.Drawing.Size(86, 16)
        Me.lblRichtung.TabIndex = 7
        Me.lblRichtung.Text = "Messrichtung"
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnit.ForeColor = System.Drawing.Color.Black
        Me.lblUnit.Location = New System.Drawing.Point(15, 52)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(48, 16)
        Me.lblUnit.TabIndex = 6
        Me.lblUnit.Text = "Einheit"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.lstScanKinInt)
        Me.GroupBox6.Controls.Add(Me.Label21)
        Me.GroupBox6.Controls.Add(Me.txtScanKinNo)
        Me.GroupBox6.Controls.Add(Me.lblScanCinInt)
        Me.GroupBox6.Controls.Add(Me.lblScanCinNo)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.txtScanCin1)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.txtScanCin2)
        Me.GroupBox6.Controls.Add(Me.lblScanCin2)
        Me.GroupBox6.Controls.Add(Me.lblScanCin1)
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox6.Location = New System.Drawing.Point(22, 536)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(517, 160)
        Me.GroupBox6.TabIndex = 10
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Scan-Kinetik"
        '
        'lstScanKinInt
        '
        Me.lstScanKinInt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstScanKinInt.ForeColor = System.Drawing.Color.Black
        Me.lstScanKinInt.FormattingEnabled = True
        Me.lstScanKinInt.Location = New System.Drawing.Point(341, 121)
        Me.lstScanKinInt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstScanKinInt.Name = "lstScanKinInt"
        Me.lstScanKinInt.Size = New System.Drawing.Size(97, 24)
        Me.lstScanKinInt.TabIndex = 40
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(447, 122)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(33, 16)
        Me.Label21.TabIndex = 39
        Me.Label21.Text = "min."
        '
        'txtScanKinNo
        '
        Me.txtScanKinNo.ForeColor = System.Drawing.Color.Black
        Me.txtScanKinNo.Location = New System.Drawing.Point(341, 89)
        Me.txtScanKinNo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtScanKinNo.Name = "txtScanKinNo"
        Me.txtScanKinNo.Size = New System.Drawing.Size(95, 22)
        Me.txtScanKinNo.TabIndex = 37
        '
        'lblScanCinInt
        '
        Me.lblScanCinInt.AutoSize = True
        Me.lblScanCinInt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScanCinInt.ForeColor = System.Drawing.Color.Black
        Me.lblScanCinInt.Location = New System.Drawing.Point(15, 129)
        Me.lblScanCinInt.Name = "lblScanCinInt"
        Me.lblScanCinInt.Size = New System.Drawing.Size(48, 16)
        Me.lblScanCinInt.TabIndex = 36
        Me.lblScanCinInt.Text = "Interval"
        '
        'lblScanCinNo
        '
        Me.lblScanCinNo.AutoSize = True
        Me.lblScanCinNo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScanCinNo.ForeColor = System.Drawing.Color.Black
        Me.lblScanCinNo.Location = New System.Drawing.Point(15, 99)
        Me.lblScanCinNo.Name = "lblScanCinNo"
        Me.lblScanCinNo.Size = New System.Drawing.Size(89, 16)
        Me.lblScanCinNo.TabIndex = 35
        Me.lblScanCinNo.Text = "Anzahl Scans"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(447, 32)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(26, 16)
        Me.Label16.TabIndex = 34
        Me.Label16.Text = "nm"
        '
        'txtScanCin1
        '
        Me.txtScanCin1.ForeColor = System.Drawing.Color.Black
        Me.txtScanCin1.Location = New System.Drawing.Point(341, 29)
        Me.txtScanCin1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtScanCin1.Name = "txtScanCin1"
        Me.txtScanCin1.Size = New System.Drawing.Size(95, 22)
        Me.txtScanCin1.TabIndex = 33
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(447, 62)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(26, 16)
        Me.Label17.TabIndex = 30
        Me.Label17.Text = "nm"
        '
        'txtScanCin2
        '
        Me.txtScanCin2.ForeColor = System.Drawing.Color.Black
        Me.txtScanCin2.Location = New System.Drawing.Point(341, 59)
        Me.txtScanCin2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtScanCin2.Name = "txtScanCin2"
        Me.txtScanCin2.Size = New System.Drawing.Size(95, 22)
        Me.txtScanCin2.TabIndex = 18
        '
        'lblScanCin2
        '
        Me.lblScanCin2.AutoSize = True
        Me.lblScanCin2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScanCin2.ForeColor = System.Drawing.Color.Black
        Me.lblScanCin2.Location = New System.Drawing.Point(15, 59)
        Me.lblScanCin2.Name = "lblScanCin2"
        Me.lblScanCin2.Size = New System.Drawing.Size(100, 16)
        Me.lblScanCin2.TabIndex = 11
        Me.lblScanCin2.Text = "bis Wellenlänge"
        '
        'lblScanCin1
        '
        Me.lblScanCin1.AutoSize = True
        Me.lblScanCin1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScanCin1.ForeColor = System.Drawing.Color.Black
        Me.lblScanCin1.Location = New System.Drawing.Point(15, 29)
        Me.lblScanCin1.Name = "lblScanCin1"
        Me.lblScanCin1.Size = New System.Drawing.Size(97, 16)
        Me.lblScanCin1.TabIndex = 5
        Me.lblScanCin1.Text = "ab Wellenlänge"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblInSec)
        Me.GroupBox3.Controls.Add(Me.txtTime2)
        Me.GroupBox3.Controls.Add(Me.txtTime1)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.lblInMin)
        Me.GroupBox3.Controls.Add(Me.txtKinetikWL)
        Me.GroupBox3.Controls.Add(Me.lblTime1)
        Me.GroupBox3.Controls.Add(Me.lblWellenlänge2)
        Me.GroupBox3.Controls.Add(Me.lblTime2)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(14, 149)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(517, 102)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Kinetik"
        '
        'lblInSec
        '
        Me.lblInSec.AutoSize = True
        Me.lblInSec.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInSec.ForeColor = System.Drawing.Color.Red
        Me.lblInSec.Location = New System.Drawing.Point(445, 19)
        Me.lblInSec.Name = "lblInSec"
        Me.lblInSec.Size = New System.Drawing.Size(49, 16)
        Me.lblInSec.TabIndex = 34
        Me.lblInSec.Text = "[Sekunden]"
        '
        'txtTime2
        '
        Me.txtTime2.ForeColor = System.Drawing.Color.Black
        Me.txtTime2.Location = New System.Drawing.Point(341, 42)
        Me.txtTime2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtTime2.Name = "txtTime2"
        Me.txtTime2.Size = New System.Drawing.Size(95, 22)
        Me.txtTime2.TabIndex = 33
        '
        'txtTime1
        '
        Me.txtTime1.ForeColor = System.Drawing.Color.Black
        Me.txtTime1.Location = New System.Drawing.Point(341, 16)
        Me.txtTime1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtTime1.Name = "txtTime1"
        Me.txtTime1.Size = New System.Drawing.Size(95, 22)
        Me.txtTime1.TabIndex = 32
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(445, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 16)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "nm"
        '
        'lblInMin
        '
        Me.lblInMin.AutoSize = True
        Me.lblInMin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInMin.ForeColor = System.Drawing.Color.Red
        Me.lblInMin.Location = New System.Drawing.Point(445, 45)
        Me.lblInMin.Name = "lblInMin"
        Me.lblInMin.Size = New System.Drawing.Size(52, 16)
        Me.lblInMin.TabIndex = 28
        Me.lblInMin.Text = "[Minuten]"
        '
        'txtKinetikWL
        '
        Me.txtKinetikWL.ForeColor = System.Drawing.Color.Black
        Me.txtKinetikWL.Location = New System.Drawing.Point(341, 72)
        Me.txtKinetikWL.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtKinetikWL.Name = "txtKinetikWL"
        Me.txtKinetikWL.Size = New System.Drawing.Size(95, 22)
        Me.txtKinetikWL.TabIndex = 18
        '
        'lblTime1
        '
        Me.lblTime1.AutoSize = True
        Me.lblTime1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTime1.ForeColor = System.Drawing.Color.Black
        Me.lblTime1.Location = New System.Drawing.Point(14, 19)
        Me.lblTime1.Name = "lblTime1"
        Me.lblTime1.Size = New System.Drawing.Size(188, 16)
        Me.lblTime1.TabIndex = 4
        Me.lblTime1.Text = "Zeit zwischen zwei Messungen"
        '
        'lblWellenlänge2
        '
        Me.lblWellenlänge2.AutoSize = True
        Me.lblWellenlänge2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWellenlänge2.ForeColor = System.Drawing.Color.Black
        Me.lblWellenlänge2.Location = New System.Drawing.Point(15, 72)
        Me.lblWellenlänge2.Name = "lblWellenlänge2"
        Me.lblWellenlänge2.Size = New System.Drawing.Size(89, 16)
        Me.lblWellenlänge2.TabIndex = 11
        Me.lblWellenlänge2.Text = "Wellenlänge"
        '
        'lblTime2
        '
        Me.lblTime2.AutoSize = True
        Me.lblTime2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTime2.ForeColor = System.Drawing.Color.Black
        Me.lblTime2.Location = New System.Drawing.Point(14, 45)
        Me.lblTime2.Name = "lblTime2"
        Me.lblTime2.Size = New System.Drawing.Size(121, 16)
        Me.lblTime2.TabIndex = 5
        Me.lblTime2.Text = "Dauer der Messung"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.txtScanWL1)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.txtScanWL2)
        Me.GroupBox4.Controls.Add(Me.lblScan2)
        Me.GroupBox4.Controls.Add(Me.lblScan1)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(547, 326)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(517, 102)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Wellenlängen Scan"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(447, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(26, 16)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "nm"
        '
        'txtScanWL1
        '
        Me.txtScanWL1.ForeColor = System.Drawing.Color.Black
        Me.txtScanWL1.Location = New System.Drawing.Point(341, 29)
        Me.txtScanWL1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtScanWL1.Name = "txtScanWL1"
        Me.txtScanWL1.Size = New System.Drawing.Size(95, 22)
        Me.txtScanWL1.TabIndex = 33
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(447, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(26, 16)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "nm"
        '
        'txtScanWL2
        '
        Me.txtScanWL2.ForeColor = System.Drawing.Color.Black
        Me.txtScanWL2.Location = New System.Drawing.Point(341, 59)
        Me.txtScanWL2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtScanWL2.Name = "txtScanWL2"
        Me.txtScanWL2.Size = New System.Drawing.Size(95, 22)
        Me.txtScanWL2.TabIndex = 18
        '
        'lblScan2
        '
        Me.lblScan2.AutoSize = True
        Me.lblScan2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScan2.ForeColor = System.Drawing.Color.Black
        Me.lblScan2.Location = New System.Drawing.Point(15, 59)
        Me.lblScan2.Name = "lblScan2"
        Me.lblScan2.Size = New System.Drawing.Size(100, 16)
        Me.lblScan2.TabIndex = 11
        Me.lblScan2.Text = "bis Wellenlänge"
        '
        'lblScan1
        '
        Me.lblScan1.AutoSize = True
        Me.lblScan1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScan1.ForeColor = System.Drawing.Color.Black
        Me.lblScan1.Location = New System.Drawing.Point(15, 29)
        Me.lblScan1.Name = "lblScan1"
        Me.lblScan1.Size = New System.Drawing.Size(97, 16)
        Me.lblScan1.TabIndex = 5
        Me.lblScan1.Text = "ab Wellenlänge"
        '
        'cmdCheck
        '
        Me.cmdCheck.Image = My.Resources.Resources.checkmethod
        Me.cmdCheck.Location = New System.Drawing.Point(568, 56)
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Size = New System.Drawing.Size(40, 40)
        Me.cmdCheck.TabIndex = 4000
        Me.cmdCheck.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Image = My.Resources.Resources.save
        Me.cmdSave.Location = New System.Drawing.Point(568, 173)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(40, 40)
        Me.cmdSave.TabIndex = 4100
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Image = CType(resources.GetObject("cmdBeenden.Image"), System.Drawing.Image)
        Me.cmdBeenden.Location = New System.Drawing.Point(568, 282)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 4200
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'lblToolTip
        '
        Me.lblToolTip.AutoSize = True
        Me.lblToolTip.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolTip.ForeColor = System.Drawing.Color.Navy
        Me.lblToolTip.Location = New System.Drawing.Point(13, 397)
        Me.lblToolTip.Name = "lblToolTip"
        Me.lblToolTip.Size = New System.Drawing.Size(71, 16)
        Me.lblToolTip.TabIndex = 4201
        Me.lblToolTip.Text = "lblToolTip"
        '
        'frmCreateMethod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(977, 732)
        Me.Controls.Add(Me.lblToolTip)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.cmdCheck)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox5)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateMethod"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmCreateMethod"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
