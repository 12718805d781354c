<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaveMethod
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            CleanUp()
            If components IsNot Nothing Then components.Dispose()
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkDatabase = New System.Windows.Forms.CheckBox
        Me.lblWL = New System.Windows.Forms.Label
        Me.lblKV = New System.Windows.Forms.Label
        Me.txtFormel = New System.Windows.Forms.TextBox
        Me.lblFormel = New System.Windows.Forms.Label
        Me.lstNummer = New System.Windows.Forms.ComboBox
        Me.lblWellenlänge = New System.Windows.Forms.Label
        Me.lblKuevette = New System.Windows.Forms.Label
        Me.txtTitel = New System.Windows.Forms.TextBox
        Me.lblTitel = New System.Windows.Forms.Label
        Me.lblNummer = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblF4 = New System.Windows.Forms.Label
        Me.lblF3 = New System.Windows.Forms.Label
        Me.lblF2 = New System.Windows.Forms.Label
        Me.lblF1 = New System.Windows.Forms.Label
        Me.lblF0 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblBarCode = New System.Windows.Forms.Label
        Me.txtBarCode = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkTurbidity = New System.Windows.Forms.CheckBox
        Me.lstEinheit = New System.Windows.Forms.ComboBox
        Me.lstMinuten = New System.Windows.Forms.ComboBox
        Me.lstSekunden = New System.Windows.Forms.ComboBox
        Me.lblReaktionszeit2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblReaktionszeit = New System.Windows.Forms.Label
        Me.lblDecimals = New System.Windows.Forms.Label
        Me.lblDirection = New System.Windows.Forms.Label
        Me.lstDezimalen = New System.Windows.Forms.ComboBox
        Me.lstRichtung = New System.Windows.Forms.ComboBox
        Me.txtBis = New System.Windows.Forms.TextBox
        Me.lblBis = New System.Windows.Forms.Label
        Me.txtVon = New System.Windows.Forms.TextBox
        Me.lblVon = New System.Windows.Forms.Label
        Me.lblUnit = New System.Windows.Forms.Label
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.cmdSpeichern = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.chkDatabase)
        Me.GroupBox1.Controls.Add(Me.lblWL)
        Me.GroupBox1.Controls.Add(Me.lblKV)
        Me.GroupBox1.Controls.Add(Me.txtFormel)
        Me.GroupBox1.Controls.Add(Me.lblFormel)
        Me.GroupBox1.Controls.Add(Me.lstNummer)
        Me.GroupBox1.Controls.Add(Me.lblWellenlänge)
        Me.GroupBox1.Controls.Add(Me.lblKuevette)
        Me.GroupBox1.Controls.Add(Me.txtTitel)
        Me.GroupBox1.Controls.Add(Me.lblTitel)
        Me.GroupBox1.Controls.Add(Me.lblNummer)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(14, 5)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(421, 173)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Bezeichnung"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(395, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 22)
        Me.Label4.TabIndex = 1302
        Me.Label4.Text = "*"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(396, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 22)
        Me.Label3.TabIndex = 1301
        Me.Label3.Text = "*"
        '
        'chkDatabase
        '
        Me.chkDatabase.AutoSize = True
        Me.chkDatabase.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDatabase.ForeColor = System.Drawing.Color.Black
        Me.chkDatabase.Location = New System.Drawing.Point(22, 146)
        Me.chkDatabase.Name = "chkDatabase"
        Me.chkDatabase.Size = New System.Drawing.Size(185, 20)
        Me.chkDatabase.TabIndex = 302
        Me.chkDatabase.Text = "nur in Datenbank speichern"
        Me.chkDatabase.UseVisualStyleBackColor = True
        '
        'lblWL
        '
        Me.lblWL.AutoSize = True
        Me.lblWL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL.ForeColor = System.Drawing.Color.Black
        Me.lblWL.Location = New System.Drawing.Point(147, 122)
        Me.lblWL.Name = "lblWL"
        Me.lblWL.Size = New System.Drawing.Size(48, 16)
        Me.lblWL.TabIndex = 18
        Me.lblWL.Text = "Einheit"
        '
        'lblKV
        '
        Me.lblKV.AutoSize = True
        Me.lblKV.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKV.ForeColor = System.Drawing.Color.Black
        Me.lblKV.Location = New System.Drawing.Point(147, 103)
        Me.lblKV.Name = "lblKV"
        Me.lblKV.Size = New System.Drawing.Size(48, 16)
        Me.lblKV.TabIndex = 17
        Me.lblKV.Text = "Einheit"
        '
        'txtFormel
        '
        Me.txtFormel.Location = New System.Drawing.Point(149, 76)
        Me.txtFormel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtFormel.Name = "txtFormel"
        Me.txtFormel.Size = New System.Drawing.Size(241, 22)
        Me.txtFormel.TabIndex = 300
        '
        'lblFormel
        '
        Me.lblFormel.AutoSize = True
        Me.lblFormel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormel.ForeColor = System.Drawing.Color.Black
        Me.lblFormel.Location = New System.Drawing.Point(19, 79)
        Me.lblFormel.Name = "lblFormel"
        Me.lblFormel.Size = New System.Drawing.Size(48, 16)
        Me.lblFormel.TabIndex = 15
        Me.lblFormel.Text = "Formel"
        '
        'lstNummer
        '
        Me.lstNummer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstNummer.FormattingEnabled = True
        Me.lstNummer.Location = New System.Drawing.Point(263, 18)
        Me.lstNummer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstNummer.Name = "lstNummer"
        Me.lstNummer.Size = New System.Drawing.Size(127, 24)
        Me.lstNummer.TabIndex = 100
        '
        'lblWellenlänge
        '
        Me.lblWellenlänge.AutoSize = True
        Me.lblWellenlänge.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWellenlänge.ForeColor = System.Drawing.Color.Black
        Me.lblWellenlänge.Location = New System.Drawing.Point(19, 122)
        Me.lblWellenlänge.Name = "lblWellenlänge"
        Me.lblWellenlänge.Size = New System.Drawing.Size(101, 16)
        Me.lblWellenlänge.TabIndex = 11
        Me.lblWellenlänge.Text = "Wellenlänge nm"
        '
        'lblKuevette
        '
        Me.lblKuevette.AutoSize = True
        Me.lblKuevette.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKuevette.ForeColor = System.Drawing.Color.Black
        Me.lblKuevette.Location = New System.Drawing.Point(19, 103)
        Me.lblKuevette.Name = "lblKuevette"
        Me.lblKuevette.Size = New System.Drawing.Size(55, 16)
        Me.lblKuevette.TabIndex = 10
        Me.lblKuevette.Text = "Küvette "
        '
        'txtTitel
        '
        Me.txtTitel.Location = New System.Drawing.Point(149, 50)
        Me.txtTitel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtTitel.Name = "txtTitel"
        Me.txtTitel.Size = New System.Drawing.Size(240, 22)
        Me.txtTitel.TabIndex = 200
        '
        'lblTitel
        '
        Me.lblTitel.AutoSize = True
        Me.lblTitel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitel.ForeColor = System.Drawing.Color.Black
        Me.lblTitel.Location = New System.Drawing.Point(19, 53)
        Me.lblTitel.Name = "lblTitel"
        Me.lblTitel.Size = New System.Drawing.Size(32, 16)
        Me.lblTitel.TabIndex = 2
        Me.lblTitel.Text = "Titel"
        '
        'lblNummer
        '
        Me.lblNummer.AutoSize = True
        Me.lblNummer.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNummer.ForeColor = System.Drawing.Color.Black
        Me.lblNummer.Location = New System.Drawing.Point(19, 26)
        Me.lblNummer.Name = "lblNummer"
        Me.lblNummer.Size = New System.Drawing.Size(112, 16)
        Me.lblNummer.TabIndex = 0
        Me.lblNummer.Text = "Methodennummer"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblF4)
        Me.GroupBox2.Controls.Add(Me.lblF3)
        Me.GroupBox2.Controls.Add(Me.lblF2)
        Me.GroupBox2.Controls.Add(Me.lblF1)
        Me.GroupBox2.Controls.Add(Me.lblF0)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(14, 183)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(421, 116)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Faktoren"
        '
        'lblF4
        '
        Me.lblF4.AutoSize = True
        Me.lblF4.Location = New System.Drawing.Point(17, 95)
        Me.lblF4.Name = "lblF4"
        Me.lblF4.Size = New System.Drawing.Size(39, 16)
        Me.lblF4.TabIndex = 5
        Me.lblF4.Text = "F4 = "
        '
        'lblF3
        '
        Me.lblF3.AutoSize = True
        Me.lblF3.Location = New System.Drawing.Point(17, 77)
        Me.lblF3.Name = "lblF3"
        Me.lblF3.Size = New System.Drawing.Size(35, 16)
        Me.lblF3.TabIndex = 4
        Me.lblF3.Text = "F3 ="
        '
        'lblF2
        '
        Me.lblF2.AutoSize = True
        Me.lblF2.Location = New System.Drawing.Point(17, 59)
        Me.lblF2.Name = "lblF2"
        Me.lblF2.Size = New System.Drawing.Size(35, 16)
        Me.lblF2.TabIndex = 3
        Me.lblF2.Text = "F2 ="
        '
        'lblF1
        '
        Me.lblF1.AutoSize = True
        Me.lblF1.Location = New System.Drawing.Point(17, 41)
        Me.lblF1.Name = "lblF1"
        Me.lblF1.Size = New System.Drawing.Size(23, 16)
        Me.lblF1.TabIndex = 2
        Me.lblF1.Text = "F1"
        '
        'lblF0
        '
        Me.lblF0.AutoSize = True
        Me.lblF0.Location = New System.Drawing.Point(17, 23)
        Me.lblF0.Name = "lblF0"
        Me.lblF0.Size = New System.Drawing.Size(35, 16)
        Me.lblF0.TabIndex = 0
        Me.lblF0.Text = "F0 ="
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblBarCode)
        Me.GroupBox3.Controls.Add(Me.txtBarCode)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.chkTurbidity)
        Me.GroupBox3.Controls.Add(Me.lstEinheit)
        Me.GroupBox3.Controls.Add(Me.lstMinuten)
        Me.GroupBox3.Controls.Add(Me.lstSekunden)
        Me.GroupBox3.Controls.Add(Me.lblReaktionszeit2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.lblReaktionszeit)
        Me.GroupBox3.Controls.Add(Me.lblDecimals)
        Me.GroupBox3.Controls.Add(Me.lblDirection)
        Me.GroupBox3.Controls.Add(Me.lstDezimalen)
        Me.GroupBox3.Controls.Add(Me.lstRichtung)
        Me.GroupBox3.Controls.Add(Me.txtBis)
        Me.GroupBox3.Controls.Add(Me.lblBis)
        Me.GroupBox3.Controls.Add(Me.txtVon)
        Me.GroupBox3.Controls.Add(Me.lblVon)
        Me.GroupBox3.Controls.Add(Me.lblUnit)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(14, 304)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(421, 294)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Beschreibung"
        '
        'lblBarCode
        '
        Me.lblBarCode.AutoSize = True
        Me.lblBarCode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBarCode.ForeColor = System.Drawing.Color.Black
        Me.lblBarCode.Location = New System.Drawing.Point(19, 264)
        Me.lblBarCode.Name = "lblBarCode"
        Me.lblBarCode.Size = New System.Drawing.Size(69, 16)
        Me.lblBarCode.TabIndex = 1306
        Me.lblBarCode.Text = "BAR-Code"
        '
        'txtBarCode
        '
        Me.txtBarCode.Location = New System.Drawing.Point(251, 261)
        Me.txtBarCode.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtBarCode.Name = "txtBarCode"
        Me.txtBarCode.Size = New System.Drawing.Size(139, 22)
        Me.txtBarCode.TabIndex = 1305
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(396, 100)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 22)
        Me.Label7.TabIndex = 1304
        Me.Label7.Text = "*"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(396, 69)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 22)
        Me.Label6.TabIndex = 1303
        Me.Label6.Text = "*"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(396, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(17, 22)
        Me.Label5.TabIndex = 1302
        Me.Label5.Text = "*"
        '
        'chkTurbidity
        '
        Me.chkTurbidity.AutoSize = True
        Me.chkTurbidity.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTurbidity.ForeColor = System.Drawing.Color.Black
        Me.chkTurbidity.Location = New System.Drawing.Point(20, 22)
        Me.chkTurbidity.Name = "chkTurbidity"
        Me.chkTurbidity.Size = New System.Drawing.Size(133, 20)
        Me.chkTurbidity.TabIndex = 310
        Me.chkTurbidity.Text = "auf Trübung prüfen"
        Me.chkTurbidity.UseVisualStyleBackColor = True
        '
        'lstEinheit
        '
        Me.lstEinheit.FormattingEnabled = True
        Me.lstEinheit.Location = New System.Drawing.Point(250, 98)
        Me.lstEinheit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstEinheit.Name = "lstEinheit"
        Me.lstEinheit.Size = New System.Drawing.Size(140, 24)
        Me.lstEinheit.TabIndex = 600
        '
        'lstMinuten
        '
        Me.lstMinuten.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstMinuten.FormattingEnabled = True
        Me.lstMinuten.Location = New System.Drawing.Point(251, 229)
        Me.lstMinuten.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstMinuten.Name = "lstMinuten"
        Me.lstMinuten.Size = New System.Drawing.Size(99, 24)
        Me.lstMinuten.TabIndex = 1000
        '
        'lstSekunden
        '
        Me.lstSekunden.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstSekunden.FormattingEnabled = True
        Me.lstSekunden.Location = New System.Drawing.Point(251, 197)
        Me.lstSekunden.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstSekunden.Name = "lstSekunden"
        Me.lstSekunden.Size = New System.Drawing.Size(99, 24)
        Me.lstSekunden.TabIndex = 900
        '
        'lblReaktionszeit2
        '
        Me.lblReaktionszeit2.AutoSize = True
        Me.lblReaktionszeit2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReaktionszeit2.ForeColor = System.Drawing.Color.Black
        Me.lblReaktionszeit2.Location = New System.Drawing.Point(19, 231)
        Me.lblReaktionszeit2.Name = "lblReaktionszeit2"
        Me.lblReaktionszeit2.Size = New System.Drawing.Size(87, 16)
        Me.lblReaktionszeit2.TabIndex = 22
        Me.lblReaktionszeit2.Text = "Reaktionszeit"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(376, 234)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 16)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "min."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(376, 203)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 16)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "sec."
        '
        'lblReaktionszeit
        '
        Me.lblReaktionszeit.AutoSize = True
        Me.lblReaktionszeit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReaktionszeit.ForeColor = System.Drawing.Color.Black
        Me.lblReaktionszeit.Location = New System.Drawing.Point(19, 203)
        Me.lblReaktionszeit.Name = "lblReaktionszeit"
        Me.lblReaktionszeit.Size = New System.Drawing.Size(87, 16)
        Me.lblReaktionszeit.TabIndex = 18
        Me.lblReaktionszeit.Text = "Reaktionszeit"
        '
        'lblDecimals
        '
        Me.lblDecimals.AutoSize = True
        Me.lblDecimals.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDecimals.ForeColor = System.Drawing.Color.Black
        Me.lblDecimals.Location = New System.Drawing.Point(19, 168)
        Me.lblDecimals.Name = "lblDecimals"
        Me.lblDecimals.Size = New System.Drawing.Size(69, 16)
        Me.lblDecimals.TabIndex = 16
        Me.lblDecimals.Text = "Dezimalen"
        '
        'lblDirection
        '
        Me.lblDirection.AutoSize = True
        Me.lblDirection.Enabled = False
        Me.lblDirection.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDirection.ForeColor = System.Drawing.Color.Black
        Me.lblDirection.Location = New System.Drawing.Point(19, 136)
        Me.lblDirection.Name = "lblDirection"
        Me.lblDirection.Size = New System.Drawing.Size(59, 16)
        Me.lblDirection.TabIndex = 15
        Me.lblDirection.Text = "Richtung"
        '
        'lstDezimalen
        '
        Me.lstDezimalen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDezimalen.FormattingEnabled = True
        Me.lstDezimalen.Location = New System.Drawing.Point(251, 165)
        Me.lstDezimalen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstDezimalen.Name = "lstDezimalen"
        Me.lstDezimalen.Size = New System.Drawing.Size(139, 24)
        Me.lstDezimalen.TabIndex = 800
        '
        'lstRichtung
        '
        Me.lstRichtung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstRichtung.Enabled = False
        Me.lstRichtung.FormattingEnabled = True
        Me.lstRichtung.Location = New System.Drawing.Point(251, 133)
        Me.lstRichtung.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstRichtung.Name = "lstRichtung"
        Me.lstRichtung.Size = New System.Drawing.Size(139, 24)
        Me.lstRichtung.TabIndex = 700
        '
        'txtBis
        '
        Me.txtBis.Location = New System.Drawing.Point(251, 69)
        Me.txtBis.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtBis.Name = "txtBis"
        Me.txtBis.Size = New System.Drawing.Size(139, 22)
        Me.txtBis.TabIndex = 500
        '
        'lblBis
        '
        Me.lblBis.AutoSize = True
        Me.lblBis.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBis.ForeColor = System.Drawing.Color.Black
        Me.lblBis.Location = New System.Drawing.Point(19, 72)
        Me.lblBis.Name = "lblBis"
        Me.lblBis.Size = New System.Drawing.Size(25, 16)
        Me.lblBis.TabIndex = 10
        Me.lblBis.Text = "bis"
        '
        'txtVon
        '
        Me.txtVon.Location = New System.Drawing.Point(251, 39)
        Me.txtVon.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtVon.Name = "txtVon"
        Me.txtVon.Size = New System.Drawing.Size(139, 22)
        Me.txtVon.TabIndex = 400
        '
        'lblVon
        '
        Me.lblVon.AutoSize = True
        Me.lblVon.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVon.ForeColor = System.Drawing.Color.Black
        Me.lblVon.Location = New System.Drawing.Point(19, 47)
        Me.lblVon.Name = "lblVon"
        Me.lblVon.Size = New System.Drawing.Size(75, 16)
        Me.lblVon.TabIndex = 2
        Me.lblVon.Text = "Bereich von"
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnit.ForeColor = System.Drawing.Color.Black
        Me.lblUnit.Location = New System.Drawing.Point(19, 106)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(48, 16)
        Me.lblUnit.TabIndex = 0
        Me.lblUnit.Text = "Einheit"
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBeenden.ForeColor = System.Drawing.Color.Black
        Me.cmdBeenden.Image = My.Resources.Resources.ende
        Me.cmdBeenden.Location = New System.Drawing.Point(449, 84)
        Me.cmdBeenden.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 1300
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'cmdSpeichern
        '
        Me.cmdSpeichern.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSpeichern.ForeColor = System.Drawing.Color.Black
        Me.cmdSpeichern.Image = My.Resources.Resources.saveinphotometer
        Me.cmdSpeichern.Location = New System.Drawing.Point(449, 13)
        Me.cmdSpeichern.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdSpeichern.Name = "cmdSpeichern"
        Me.cmdSpeichern.Size = New System.Drawing.Size(40, 40)
        Me.cmdSpeichern.TabIndex = 1200
        Me.cmdSpeichern.UseVisualStyleBackColor = True
        '
        'frmSaveMethod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(500, 603)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.cmdSpeichern)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaveMethod"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents txtTitel As System.Windows.Forms.TextBox
    Public WithEvents lblTitel As System.Windows.Forms.Label
    Public WithEvents lblNummer As System.Windows.Forms.Label
    Public WithEvents lblWellenlänge As System.Windows.Forms.Label
    Public WithEvents lblKuevette As System.Windows.Forms.Label
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents lblF4 As System.Windows.Forms.Label
    Public WithEvents lblF3 As System.Windows.Forms.Label
    Public WithEvents lblF2 As System.Windows.Forms.Label
    Public WithEvents lblF1 As System.Windows.Forms.Label
    Public WithEvents lblF0 As System.Windows.Forms.Label
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents lblBis As System.Windows.Forms.Label
    Public WithEvents txtVon As System.Windows.Forms.TextBox
    Public WithEvents lblVon As System.Windows.Forms.Label
    Public WithEvents lblUnit As System.Windows.Forms.Label
    Public WithEvents lblDecimals As System.Windows.Forms.Label
    Public WithEvents lblDirection As System.Windows.Forms.Label
    Public WithEvents lstDezimalen As System.Windows.Forms.ComboBox
    Public WithEvents lstRichtung As System.Windows.Forms.ComboBox
    Public WithEvents txtBis As System.Windows.Forms.TextBox
    Public WithEvents cmdSpeichern As System.Windows.Forms.Button
    Public WithEvents lstNummer As System.Windows.Forms.ComboBox
    Public WithEvents txtFormel As System.Windows.Forms.TextBox
    Public WithEvents lblFormel As System.Windows.Forms.Label
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblReaktionszeit As System.Windows.Forms.Label
    Public WithEvents lblReaktionszeit2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lstMinuten As System.Windows.Forms.ComboBox
    Public WithEvents lstSekunden As System.Windows.Forms.ComboBox
    Public WithEvents lblWL As System.Windows.Forms.Label
    Public WithEvents lblKV As System.Windows.Forms.Label
    Public WithEvents lstEinheit As System.Windows.Forms.ComboBox
    Public WithEvents chkDatabase As System.Windows.Forms.CheckBox
    Public WithEvents chkTurbidity As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents lblBarCode As System.Windows.Forms.Label
    Public WithEvents txtBarCode As System.Windows.Forms.TextBox
End Class
