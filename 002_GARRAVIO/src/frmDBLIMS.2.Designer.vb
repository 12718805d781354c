Partial Class frmDBLIMS
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.chkGrosseSchätzwerte = New System.Windows.Forms.CheckBox
        Me.cmdAltNames = New System.Windows.Forms.Button
        Me.chkAltNames = New System.Windows.Forms.CheckBox
        Me.cmdAltPlaces = New System.Windows.Forms.Button
        Me.chkAltPlace = New System.Windows.Forms.CheckBox
        Me.chkDatumIstEinFeld = New System.Windows.Forms.CheckBox
        Me.chkKleineSchätzwerte = New System.Windows.Forms.CheckBox
        Me.lstDezimaltrenner = New System.Windows.Forms.ComboBox
        Me.lblDezimaltrenner = New System.Windows.Forms.Label
        Me.chkSingleData = New System.Windows.Forms.CheckBox
        Me.chkIncludeHeader = New System.Windows.Forms.CheckBox
        Me.lstStartzeichen = New System.Windows.Forms.ComboBox
        Me.chkLeereFelder = New System.Windows.Forms.CheckBox
        Me.rbtNachEnde = New System.Windows.Forms.RadioButton
        Me.rbtVorEnde = New System.Windows.Forms.RadioButton
        Me.lstZeilenende = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lstEndezeichen = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lstTrennzeichen = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GridLIMS1 = New System.Windows.Forms.DataGridView
        Me.cmdSelectAll = New System.Windows.Forms.Button
        Me.cmdDeselectAll = New System.Windows.Forms.Button
        Me.cmdSort = New System.Windows.Forms.Button
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.lblTimerInterval = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtMaximumWaitTime = New System.Windows.Forms.TextBox
        Me.lstEncoding = New System.Windows.Forms.ComboBox
        Me.chkUseFile = New System.Windows.Forms.CheckBox
        Me.txtTimerInterval = New System.Windows.Forms.TextBox
        Me.chkZähler = New System.Windows.Forms.CheckBox
        Me.cmdPath = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtDateipfad = New System.Windows.Forms.TextBox
        Me.txtDateiname = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.chkUseCOM = New System.Windows.Forms.CheckBox
        Me.chkRTS = New System.Windows.Forms.CheckBox
        Me.chkDTR = New System.Windows.Forms.CheckBox
        Me.lstHandshake = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.lstParitaet = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.lstStopbits = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.lstDatenbits = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lstBaudrate = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.lstCOMPort = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.chkUseTCPIP = New System.Windows.Forms.CheckBox
        Me.txtTCP_Port = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.GridDB3 = New System.Windows.Forms.DataGridView
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.toolLöschen = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdTable_Name = New System.Windows.Forms.Button
        Me.cmdServer_Name = New System.Windows.Forms.Button
        Me.txtServerName = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cmdConnect = New System.Windows.Forms.Button
        Me.GridDB2 = New System.Windows.Forms.DataGridView
        Me.GridDB1 = New System.Windows.Forms.DataGridView
        Me.cmdPassword = New System.Windows.Forms.Button
        Me.cmdUser_Name = New System.Windows.Forms.Button
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtDatabase = New System.Windows.Forms.TextBox
        Me.cmdDB_Name = New System.Windows.Forms.Button
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.txtTable = New System.Windows.Forms.TextBox
        Me.txtConnection = New System.Windows.Forms.TextBox
        Me.lstConnection = New System.Windows.Forms.ComboBox
        Me.rbtOracle = New System.Windows.Forms.RadioButton
        Me.rbtODBC = New System.Windows.Forms.RadioButton
        Me.rbtOLE = New System.Windows.Forms.RadioButton
        Me.chkUseDataBase = New System.Windows.Forms.CheckBox
        Me.rbtSQLServer = New System.Windows.Forms.RadioButton
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.grpBBoxAcron = New System.Windows.Forms.GroupBox
        Me.chkACRON_Type = New System.Windows.Forms.CheckBox
        Me.chkACRON_Place = New System.Windows.Forms.CheckBox
        Me.chkGrosseSchätzwerte2 = New System.Windows.Forms.CheckBox
        Me.chkProbeTyp = New System.Windows.Forms.CheckBox
        Me.chkProbenehmer = New System.Windows.Forms.CheckBox
        Me.chkProbenahmedatum = New System.Windows.Forms.CheckBox
        Me.chkKleineSchätzwerte2 = New System.Windows.Forms.CheckBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.txtDateiName2 = New System.Windows.Forms.TextBox
        Me.txtDateiPfad2 = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.cmdPath2 = New System.Windows.Forms.Button
        Me.chkUseAcron = New System.Windows.Forms.CheckBox
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.GridLIMS2 = New System.Windows.Forms.DataGridView
        Me.lstAnzahl = New System.Windows.Forms.ComboBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkUseNothing = New System.Windows.Forms.CheckBox
        Me.chkProbenahmeZeit = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.GridLIMS1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        CType(Me.GridDB3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridDB2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridDB1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        Me.grpBBoxAcron.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        CType(Me.GridLIMS2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(960, 557)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkGrosseSchätzwerte)
        Me.TabPage1.Controls.Add(Me.cmdAltNames)
        Me.TabPage1.Controls.Add(Me.chkAltNames)
        Me.TabPage1.Controls.Add(Me.cmdAltPlaces)
        Me.TabPage1.Controls.Add(Me.chkAltPlace)
        Me.TabPage1.Controls.Add(Me.chkDatumIstEinFeld)
        Me.TabPage1.Controls.Add(Me.chkKleineSchätzwerte)
        Me.TabPage1.Controls.Add(Me.lstDezimaltrenner)
        Me.TabPage1.Controls.Add(Me.lblDezimaltrenner)
        Me.TabPage1.Controls.Add(Me.chkSingleData)
        Me.TabPage1.Controls.Add(Me.chkIncludeHeader)
        Me.TabPage1.Controls.Add(Me.lstStartzeichen)
        Me.TabPage1.Controls.Add(Me.chkLeereFelder)
        Me.TabPage1.Controls.Add(Me.rbtNachEnde)
        Me.TabPage1.Controls.Add(Me.rbtVorEnde)
        Me.TabPage1.Controls.Add(Me.lstZeilenende)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.lstEndezeichen)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.lstTrennzeichen)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(952, 528)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Datensatzbeschreibung"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkGrosseSchätzwerte
        '
        Me.chkGrosseSchätzwerte.AutoSize = True
        Me.chkGrosseSchätzwerte.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGrosseSchätzwerte.ForeColor = System.Drawing.Color.Black
        Me.chkGrosseSchätzwerte.Location = New System.Drawing.Point(389, 309)
        Me.chkGrosseSchätzwerte.Name = "chkGrosseSchätzwerte"
        Me.chkGrosseSchätzwerte.Size = New System.Drawing.Size(265, 20)
        Me.chkGrosseSchätzwerte.TabIndex = 4027
        Me.chkGrosseSchätzwerte.Text = "Schätzwerte größer Messwert verwenden"
        Me.chkGrosseSchätzwerte.UseVisualStyleBackColor = True
        '
        'cmdAltNames
        '
        Me.cmdAltNames.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAltNames.Location = New System.Drawing.Point(668, 438)
        Me.cmdAltNames.Name = "cmdAltNames"
        Me.cmdAltNames.Size = New System.Drawing.Size(40, 40)
        Me.cmdAltNames.TabIndex = 4026
        Me.cmdAltNames.Text = "ALT"
        Me.cmdAltNames.UseVisualStyleBackColor = True
        '
        'chkAltNames
        '
        Me.chkAltNames.AutoSize = True
        Me.chkAltNames.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAltNames.ForeColor = System.Drawing.Color.Black
        Me.chkAltNames.Location = New System.Drawing.Point(389, 449)
        Me.chkAltNames.Name = "chkAltNames"
        Me.chkAltNames.Size = New System.Drawing.Size(152, 20)
        Me.chkAltNames.TabIndex = 4025
        Me.chkAltNames.Text = "alternative Testnamen"
        Me.chkAltNames.UseVisualStyleBackColor = True
        '
        'cmdAltPlaces
        '
        Me.cmdAltPlaces.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAltPlaces.Location = New System.Drawing.Point(668, 389)
        Me.cmdAltPlaces.Name = "cmdAltPlaces"
        Me.cmdAltPlaces.Size = New System.Drawing.Size(40, 40)
        Me.cmdAltPlaces.TabIndex = 4024
        Me.cmdAltPlaces.Text = "ALT"
        Me.cmdAltPlaces.UseVisualStyleBackColor = True
        '
        'chkAltPlace
        '
        Me.chkAltPlace.AutoSize = True
        Me.chkAltPlace.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAltPlace.ForeColor = System.Drawing.Color.Black
        Me.chkAltPlace.Location = New System.Drawing.Point(389, 400)
        Me.chkAltPlace.Name = "chkAltPlace"
        Me.chkAltPlace.Size = New System.Drawing.Size(108, 20)
        Me.chkAltPlace.TabIndex = 4023
        Me.chkAltPlace.Text = "Change Place"
        Me.chkAltPlace.UseVisualStyleBackColor = True
        '
        'chkDatumIstEinFeld
        '
        Me.chkDatumIstEinFeld.AutoSize = True
        Me.chkDatumIstEinFeld.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDatumIstEinFeld.ForeColor = System.Drawing.Color.Black
        Me.chkDatumIstEinFeld.Location = New System.Drawing.Point(389, 355)
        Me.chkDatumIstEinFeld.Name = "chkDatumIstEinFeld"
        Me.chkDatumIstEinFeld.Size = New System.Drawing.Size(190, 20)
        Me.chkDatumIstEinFeld.TabIndex = 4022
        Me.chkDatumIstEinFeld.Text = "Datum/Zeit als ein Feld beh."
        Me.chkDatumIstEinFeld.UseVisualStyleBackColor = True
        '
        'chkKleineSchätzwerte
        '
        Me.chkKleineSchätzwerte.AutoSize = True
        Me.chkKleineSchätzwerte.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkKleineSchätzwerte.ForeColor = System.Drawing.Color.Black
        Me.chkKleineSchätzwerte.Location = New System.Drawing.Point(389, 264)
        Me.chkKleineSchätzwerte.Name = "chkKleineSchätzwerte"
        Me.chkKleineSchätzwerte.Size = New System.Drawing.Size(265, 20)
        Me.chkKleineSchätzwerte.TabIndex = 4021
        Me.chkKleineSchätzwerte.Text = "Schätzwerte kleiner Messwert verwenden"
        Me.chkKleineSchätzwerte.UseVisualStyleBackColor = True
        '
        'lstDezimaltrenner
        '
        Me.lstDezimaltrenner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDezimaltrenner.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDezimaltrenner.ForeColor = System.Drawing.Color.Black
        Me.lstDezimaltrenner.FormattingEnabled = True
        Me.lstDezimaltrenner.Location = New System.Drawing.Point(181, 296)
        Me.lstDezimaltrenner.Name = "lstDezimaltrenner"
        Me.lstDezimaltrenner.Size = New System.Drawing.Size(70, 24)
        Me.lstDezimaltrenner.TabIndex = 4020
        '
        'lblDezimaltrenner
        '
        Me.lblDezimaltrenner.AutoSize = True
        Me.lblDezimaltrenner.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDezimaltrenner.ForeColor = System.Drawing.Color.Black
        Me.lblDezimaltrenner.Location = New System.Drawing.Point(32, 299)
        Me.lblDezimaltrenner.Name = "lblDezimaltrenner"
        Me.lblDezimaltrenner.Size = New System.Drawing.Size(129, 16)
        Me.lblDezimaltrenner.TabIndex = 4019
        Me.lblDezimaltrenner.Text = "Dezimaltrennzeichen"
        '
        'chkSingleData
        '
        Me.chkSingleData.AutoSize = True
        Me.chkSingleData.Checked = True
        Me.chkSingleData.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSingleData.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSingleData.ForeColor = System.Drawing.Color.Black
        Me.chkSingleData.Location = New System.Drawing.Point(389, 219)
        Me.chkSingleData.Name = "chkSingleData"
        Me.chkSingleData.Size = New System.Drawing.Size(145, 20)
        Me.chkSingleData.TabIndex = 4018
        Me.chkSingleData.Text = "einzelne Datensätze"
        Me.chkSingleData.UseVisualStyleBackColor = True
        '
        'chkIncludeHeader
        '
        Me.chkIncludeHeader.AutoSize = True
        Me.chkIncludeHeader.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeHeader.ForeColor = System.Drawing.Color.Black
        Me.chkIncludeHeader.Location = New System.Drawing.Point(389, 39)
        Me.chkIncludeHeader.Name = "chkIncludeHeader"
        Me.chkIncludeHeader.Size = New System.Drawing.Size(89, 20)
        Me.chkIncludeHeader.TabIndex = 4017
        Me.chkIncludeHeader.Text = "Überschrift"
        Me.chkIncludeHeader.UseVisualStyleBackColor = True
        '
        'lstStartzeichen
        '
        Me.lstStartzeichen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstStartzeichen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstStartzeichen.ForeColor = System.Drawing.Color.Black
        Me.lstStartzeichen.FormattingEnabled = True
        Me.lstStartzeichen.Location = New System.Drawing.Point(181, 42)
        Me.lstStartzeichen.Name = "lstStartzeichen"
        Me.lstStartzeichen.Size = New System.Drawing.Size(70, 24)
        Me.lstStartzeichen.TabIndex = 4016
        '
        'chkLeereFelder
        '
        Me.chkLeereFelder.AutoSize = True
        Me.chkLeereFelder.Checked = True
        Me.chkLeereFelder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLeereFelder.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLeereFelder.ForeColor = System.Drawing.Color.Black
        Me.chkLeereFelder.Location = New System.Drawing.Point(389, 174)
        Me.chkLeereFelder.Name = "chkLeereFelder"
        Me.chkLeereFelder.Size = New System.Drawing.Size(152, 20)
        Me.chkLeereFelder.TabIndex = 4015
        Me.chkLeereFelder.Text = "Leere Felder erlauben"
        Me.chkLeereFelder.UseVisualStyleBackColor = True
        '
        'rbtNachEnde
        '
        Me.rbtNachEnde.AutoSize = True
        Me.rbtNachEnde.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtNachEnde.ForeColor = System.Drawing.Color.Black
        Me.rbtNachEnde.Location = New System.Drawing.Point(389, 129)
        Me.rbtNachEnde.Name = "rbtNachEnde"
        Me.rbtNachEnde.Size = New System.Drawing.Size(137, 20)
        Me.rbtNachEnde.TabIndex = 4014
        Me.rbtNachEnde.TabStop = True
        Me.rbtNachEnde.Text = "nach Ende-Zeichen"
        Me.rbtNachEnde.UseVisualStyleBackColor = True
        '
        'rbtVorEnde
        '
        Me.rbtVorEnde.AutoSize = True
        Me.rbtVorEnde.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtVorEnde.ForeColor = System.Drawing.Color.Black
        Me.rbtVorEnde.Location = New System.Drawing.Point(389, 84)
        Me.rbtVorEnde.Name = "rbtVorEnde"
        Me.rbtVorEnde.Size = New System.Drawing.Size(125, 20)
        Me.rbtVorEnde.TabIndex = 4013
        Me.rbtVorEnde.TabStop = True
        Me.rbtVorEnde.Text = "vor Ende-Zeichen"
        Me.rbtVorEnde.UseVisualStyleBackColor = True
        '
        'lstZeilenende
        '
        Me.lstZeilenende.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstZeilenende.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstZeilenende.ForeColor = System.Drawing.Color.Black
        Me.lstZeilenende.FormattingEnabled = True
        Me.lstZeilenende.Location = New System.Drawing.Point(181, 220)
        Me.lstZeilenende.Name = "lstZeilenende"
        Me.lstZeilenende.Size = New System.Drawing.Size(70, 24)
        Me.lstZeilenende.TabIndex = 4011
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(34, 223)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 16)
        Me.Label5.TabIndex = 4008
        Me.Label5.Text = "Zeilen-Ende"
        '
        'lstEndezeichen
        '
        Me.lstEndezeichen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstEndezeichen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEndezeichen.ForeColor = System.Drawing.Color.Black
        Me.lstEndezeichen.FormattingEnabled = True
        Me.lstEndezeichen.Location = New System.Drawing.Point(181, 157)
        Me.lstEndezeichen.Name = "lstEndezeichen"
        Me.lstEndezeichen.Size = New System.Drawing.Size(70, 24)
        Me.lstEndezeichen.TabIndex = 4010
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(34, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 16)
        Me.Label4.TabIndex = 4007
        Me.Label4.Text = "Ende-Zeichen"
        '
        'lstTrennzeichen
        '
        Me.lstTrennzeichen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstTrennzeichen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTrennzeichen.ForeColor = System.Drawing.Color.Black
        Me.lstTrennzeichen.FormattingEnabled = True
        Me.lstTrennzeichen.Location = New System.Drawing.Point(181, 96)
        Me.lstTrennzeichen.Name = "lstTrennzeichen"
        Me.lstTrennzeichen.Size = New System.Drawing.Size(70, 24)
        Me.lstTrennzeichen.TabIndex = 4009
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(32, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 16)
        Me.Label3.TabIndex = 4006
        Me.Label3.Text = "Trenn-Zeichen"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(32, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 16)
        Me.Label2.TabIndex = 4005
        Me.Label2.Text = "Start-Zeichen"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GridLIMS1)
        Me.TabPage2.Controls.Add(Me.cmdSelectAll)
        Me.TabPage2.Controls.Add(Me.cmdDeselectAll)
        Me.TabPage2.Controls.Add(Me.cmdSort)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(952, 528)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Daten auswählen"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GridLIMS1
        '
        Me.GridLIMS1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridLIMS1.Location = New System.Drawing.Point(17, 17)
        Me.GridLIMS1.Name = "GridLIMS1"
        Me.GridLIMS1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridLIMS1.Size = New System.Drawing.Size(567, 423)
        Me.GridLIMS1.TabIndex = 7006
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectAll.ForeColor = System.Drawing.Color.Black
        Me.cmdSelectAll.Location = New System.Drawing.Point(636, 152)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.Size = New System.Drawing.Size(40, 40)
        Me.cmdSelectAll.TabIndex = 7009
        Me.cmdSelectAll.Text = "X"
        Me.cmdSelectAll.UseVisualStyleBackColor = True
        '
        'cmdDeselectAll
        '
        Me.cmdDeselectAll.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeselectAll.ForeColor = System.Drawing.Color.Black
        Me.cmdDeselectAll.Location = New System.Drawing.Point(636, 84)
        Me.cmdDeselectAll.Name = "cmdDeselectAll"
        Me.cmdDeselectAll.Size = New System.Drawing.Size(40, 40)
        Me.cmdDeselectAll.TabIndex = 7008
        Me.cmdDeselectAll.Text = "-"
        Me.cmdDeselectAll.UseVisualStyleBackColor = True
        '
        'cmdSort
        '
        Me.cmdSort.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSort.ForeColor = System.Drawing.Color.Black
        Me.cmdSort.Location = New System.Drawing.Point(636, 17)
        Me.cmdSort.Name = "cmdSort"
        Me.cmdSort.Size = New System.Drawing.Size(40, 40)
        Me.cmdSort.TabIndex = 7007
        Me.cmdSort.Text = "^"
        Me.cmdSort.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lblTimerInterval)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.Label17)
        Me.TabPage3.Controls.Add(Me.txtMaximumWaitTime)
        Me.TabPage3.Controls.Add(Me.lstEncoding)
        Me.TabPage3.Controls.Add(Me.chkUseFile)
        Me.TabPage3.Controls.Add(Me.txtTimerInterval)
        Me.TabPage3.Controls.Add(Me.chkZähler)
        Me.TabPage3.Controls.Add(Me.cmdPath)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Controls.Add(Me.txtDateipfad)
        Me.TabPage3.Controls.Add(Me.txtDateiname)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(952, 528)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Datei senden"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'chkUseFile
        '
        Me.chkUseFile.AutoSize = True
        Me.chkUseFile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseFile.ForeColor = System.Drawing.Color.Black
        Me.chkUseFile.Location = New System.Drawing.Point(24, 20)
        Me.chkUseFile.Name = "chkUseFile"
        Me.chkUseFile.Size = New System.Drawing.Size(170, 20)
        Me.chkUseFile.TabIndex = 7009
        Me.chkUseFile.Text = "Dateiausgabe verwenden"
        Me.chkUseFile.UseVisualStyleBackColor = True
        '
        'lblTimerInterval
        '
        Me.lblTimerInterval.AutoSize = True
        Me.lblTimerInterval.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimerInterval.ForeColor = System.Drawing.Color.Black
        Me.lblTimerInterval.Location = New System.Drawing.Point(21, 340)
        Me.lblTimerInterval.Name = "lblTimerInterval"
        Me.lblTimerInterval.Size = New System.Drawing.Size(111, 16)
        Me.lblTimerInterval.TabIndex = 4307
        Me.lblTimerInterval.Text = "Timer interval [s] :"
        '
        'lstEncoding
        '
        Me.lstEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstEncoding.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEncoding.ForeColor = System.Drawing.Color.Black
        Me.lstEncoding.FormattingEnabled = True
        Me.lstEncoding.Location = New System.Drawing.Point(300, 267)
        Me.lstEncoding.Name = "lstEncoding"
        Me.lstEncoding.Size = New System.Drawing.Size(136, 24)
        Me.lstEncoding.TabIndex = 4311
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(21, 275)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(70, 16)
        Me.Label17.TabIndex = 4310
        Me.Label17.Text = "Encoding :"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(21, 412)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(141, 16)
        Me.Label13.TabIndex = 4309
        Me.Label13.Text = "Max. Wait Time [min] :"
        '
        'txtMaximumWaitTime
        '
        Me.txtMaximumWaitTime.Location = New System.Drawing.Point(300, 412)
        Me.txtMaximumWaitTime.Name = "txtMaximumWaitTime"
        Me.txtMaximumWaitTime.Size = New System.Drawing.Size(136, 22)
        Me.txtMaximumWaitTime.TabIndex = 4308
        '
        'txtTimerInterval
        '
        Me.txtTimerInterval.Location = New System.Drawing.Point(300, 334)
        Me.txtTimerInterval.Name = "txtTimerInterval"
        Me.txtTimerInterval.Size = New System.Drawing.Size(136, 22)
        Me.txtTimerInterval.TabIndex = 4306
        '
        'chkZähler
        '
        Me.chkZähler.AutoSize = True
        Me.chkZähler.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkZähler.ForeColor = System.Drawing.Color.Black
        Me.chkZähler.Location = New System.Drawing.Point(24, 79)
        Me.chkZähler.Name = "chkZähler"
        Me.chkZähler.Size = New System.Drawing.Size(122, 20)
        Me.chkZähler.TabIndex = 4030
        Me.chkZähler.Text = "Zähler anhängen"
        Me.chkZähler.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(21, 197)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(76, 16)
        Me.Label15.TabIndex = 4305
        Me.Label15.Text = "Datei Name"
        '
        'txtDateiname
        '
        Me.txtDateiname.Location = New System.Drawing.Point(24, 231)
        Me.txtDateiname.Name = "txtDateiname"
        Me.txtDateiname.Size = New System.Drawing.Size(412, 22)
        Me.txtDateiname.TabIndex = 4020
        '
        'txtDateipfad
        '
        Me.txtDateipfad.Location = New System.Drawing.Point(24, 154)
        Me.txtDateipfad.Name = "txtDateipfad"
        Me.txtDateipfad.Size = New System.Drawing.Size(412, 22)
        Me.txtDateipfad.TabIndex = 4010
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(21, 135)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(83, 16)
        Me.Label14.TabIndex = 4302
        Me.Label14.Text = "Ausgabepfad"
        '
        'cmdPath
        '
        Me.cmdPath.Image = My.Resources.Resources.oeffnen
        Me.cmdPath.Location = New System.Drawing.Point(459, 145)
        Me.cmdPath.Name = "cmdPath"
        Me.cmdPath.Size = New System.Drawing.Size(40, 40)
        Me.cmdPath.TabIndex = 4000
        Me.cmdPath.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.chkUseCOM)
        Me.TabPage4.Controls.Add(Me.chkRTS)
        Me.TabPage4.Controls.Add(Me.chkDTR)
        Me.TabPage4.Controls.Add(Me.lstHandshake)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.lstParitaet)
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.Controls.Add(Me.lstStopbits)
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.Controls.Add(Me.lstDatenbits)
        Me.TabPage4.Controls.Add(Me.Label8)
        Me.TabPage4.Controls.Add(Me.lstBaudrate)
        Me.TabPage4.Controls.Add(Me.Label7)
        Me.TabPage4.Controls.Add(Me.lstCOMPort)
        Me.TabPage4.Controls.Add(Me.Label6)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(952, 528)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Senden über COM"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'chkUseCOM
        '
        Me.chkUseCOM.AutoSize = True
        Me.chkUseCOM.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseCOM.ForeColor = System.Drawing.Color.Black
        Me.chkUseCOM.Location = New System.Drawing.Point(33, 29)
        Me.chkUseCOM.Name = "chkUseCOM"
        Me.chkUseCOM.Size = New System.Drawing.Size(152, 20)
        Me.chkUseCOM.TabIndex = 4310
        Me.chkUseCOM.Text = "Serial-Port verwenden"
        Me.chkUseCOM.UseVisualStyleBackColor = True
        '
        'chkRTS
        '
        Me.chkRTS.AutoSize = True
        Me.chkRTS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRTS.ForeColor = System.Drawing.Color.Black
        Me.chkRTS.Location = New System.Drawing.Point(423, 154)
        Me.chkRTS.Name = "chkRTS"
        Me.chkRTS.Size = New System.Drawing.Size(122, 20)
        Me.chkRTS.TabIndex = 3094
        Me.chkRTS.Text = "RTS einschalten"
        Me.chkRTS.UseVisualStyleBackColor = True
        '
        'chkDTR
        '
        Me.chkDTR.AutoSize = True
        Me.chkDTR.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDTR.ForeColor = System.Drawing.Color.Black
        Me.chkDTR.Location = New System.Drawing.Point(423, 89)
        Me.chkDTR.Name = "chkDTR"
        Me.chkDTR.Size = New System.Drawing.Size(122, 20)
        Me.chkDTR.TabIndex = 3093
        Me.chkDTR.Text = "DTR einschalten"
        Me.chkDTR.UseVisualStyleBackColor = True
        '
        'lstHandshake
        '
        Me.lstHandshake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstHandshake.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstHandshake.ForeColor = System.Drawing.Color.Black
        Me.lstHandshake.FormattingEnabled = True
        Me.lstHandshake.Location = New System.Drawing.Point(175, 411)
        Me.lstHandshake.Name = "lstHandshake"
        Me.lstHandshake.Size = New System.Drawing.Size(117, 24)
        Me.lstHandshake.TabIndex = 3092
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(30, 414)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(83, 16)
        Me.Label11.TabIndex = 3086
        Me.Label11.Text = "Handshaking"
        '
        'lstParitaet
        '
        Me.lstParitaet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstParitaet.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstParitaet.ForeColor = System.Drawing.Color.Black
        Me.lstParitaet.FormattingEnabled = True
        Me.lstParitaet.Location = New System.Drawing.Point(175, 340)
        Me.lstParitaet.Name = "lstParitaet"
        Me.lstParitaet.Size = New System.Drawing.Size(117, 24)
        Me.lstParitaet.TabIndex = 3091
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(30, 340)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 16)
        Me.Label10.TabIndex = 3085
        Me.Label10.Text = "Parität"
        '
        'lstStopbits
        '
        Me.lstStopbits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstStopbits.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstStopbits.ForeColor = System.Drawing.Color.Black
        Me.lstStopbits.FormattingEnabled = True
        Me.lstStopbits.Location = New System.Drawing.Point(175, 269)
        Me.lstStopbits.Name = "lstStopbits"
        Me.lstStopbits.Size = New System.Drawing.Size(117, 24)
        Me.lstStopbits.TabIndex = 3090
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(30, 272)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 3084
        Me.Label9.Text = "Stopbits"
        '
        'lstDatenbits
        '
        Me.lstDatenbits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDatenbits.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDatenbits.ForeColor = System.Drawing.Color.Black
        Me.lstDatenbits.FormattingEnabled = True
        Me.lstDatenbits.Location = New System.Drawing.Point(175, 207)
        Me.lstDatenbits.Name = "lstDatenbits"
        Me.lstDatenbits.Size = New System.Drawing.Size(117, 24)
        Me.lstDatenbits.TabIndex = 3089
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(30, 210)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 16)
        Me.Label8.TabIndex = 3083
        Me.Label8.Text = "Datenbits"
        '
        'lstBaudrate
        '
        Me.lstBaudrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstBaudrate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstBaudrate.ForeColor = System.Drawing.Color.Black
        Me.lstBaudrate.FormattingEnabled = True
        Me.lstBaudrate.Location = New System.Drawing.Point(175, 142)
        Me.lstBaudrate.Name = "lstBaudrate"
        Me.lstBaudrate.Size = New System.Drawing.Size(117, 24)
        Me.lstBaudrate.TabIndex = 3088
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(30, 145)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 16)
        Me.Label7.TabIndex = 3082
        Me.Label7.Text = "Baud-Rate"
        '
        'lstCOMPort
        '
        Me.lstCOMPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstCOMPort.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCOMPort.ForeColor = System.Drawing.Color.Black
        Me.lstCOMPort.FormattingEnabled = True
        Me.lstCOMPort.Location = New System.Drawing.Point(175, 86)
        Me.lstCOMPort.Name = "lstCOMPort"
        Me.lstCOMPort.Size = New System.Drawing.Size(117, 24)
        Me.lstCOMPort.TabIndex = 3087
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(30, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 16)
        Me.Label6.TabIndex = 3081
        Me.Label6.Text = "COM-Port"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.chkUseTCPIP)
        Me.TabPage5.Controls.Add(Me.txtTCP_Port)
        Me.TabPage5.Controls.Add(Me.Label16)
        Me.TabPage5.Controls.Add(Me.Label12)
        Me.TabPage5.Controls.Add(Me.txtServer)
        Me.TabPage5.Location = New System.Drawing.Point(4, 25)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(952, 528)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Senden über TCP/IP"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'chkUseTCPIP
        '
        Me.chkUseTCPIP.AutoSize = True
        Me.chkUseTCPIP.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseTCPIP.ForeColor = System.Drawing.Color.Black
        Me.chkUseTCPIP.Location = New System.Drawing.Point(47, 49)
        Me.chkUseTCPIP.Name = "chkUseTCPIP"
        Me.chkUseTCPIP.Size = New System.Drawing.Size(132, 20)
        Me.chkUseTCPIP.TabIndex = 4309
        Me.chkUseTCPIP.Text = "TCP/IP verwenden"
        Me.chkUseTCPIP.UseVisualStyleBackColor = True
        '
        'txtTCP_Port
        '
        Me.txtTCP_Port.Location = New System.Drawing.Point(47, 275)
        Me.txtTCP_Port.Name = "txtTCP_Port"
        Me.txtTCP_Port.Size = New System.Drawing.Size(109, 22)
        Me.txtTCP_Port.TabIndex = 4308
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(44, 244)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(52, 16)
        Me.Label16.TabIndex = 4307
        Me.Label16.Text = "Port-Nr."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(44, 136)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(76, 16)
        Me.Label12.TabIndex = 4306
        Me.Label12.Text = "Servername"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(47, 171)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(571, 22)
        Me.txtServer.TabIndex = 4305
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.cmdOpen)
        Me.TabPage6.Controls.Add(Me.Label20)
        Me.TabPage6.Controls.Add(Me.Label19)
        Me.TabPage6.Controls.Add(Me.Label18)
        Me.TabPage6.Controls.Add(Me.GridDB3)
        Me.TabPage6.Controls.Add(Me.cmdTable_Name)
        Me.TabPage6.Controls.Add(Me.cmdServer_Name)
        Me.TabPage6.Controls.Add(Me.txtServerName)
        Me.TabPage6.Controls.Add(Me.Label27)
        Me.TabPage6.Controls.Add(Me.PictureBox1)
        Me.TabPage6.Controls.Add(Me.cmdConnect)
        Me.TabPage6.Controls.Add(Me.GridDB2)
        Me.TabPage6.Controls.Add(Me.GridDB1)
        Me.TabPage6.Controls.Add(Me.cmdPassword)
        Me.TabPage6.Controls.Add(Me.cmdUser_Name)
        Me.TabPage6.Controls.Add(Me.Label21)
        Me.TabPage6.Controls.Add(Me.txtDatabase)
        Me.TabPage6.Controls.Add(Me.cmdDB_Name)
        Me.TabPage6.Controls.Add(Me.Label22)
        Me.TabPage6.Controls.Add(Me.Label23)
        Me.TabPage6.Controls.Add(Me.Label24)
        Me.TabPage6.Controls.Add(Me.Label25)
        Me.TabPage6.Controls.Add(Me.txtPassword)
        Me.TabPage6.Controls.Add(Me.txtUser)
        Me.TabPage6.Controls.Add(Me.txtTable)
        Me.TabPage6.Controls.Add(Me.txtConnection)
        Me.TabPage6.Controls.Add(Me.lstConnection)
        Me.TabPage6.Controls.Add(Me.rbtOracle)
        Me.TabPage6.Controls.Add(Me.rbtODBC)
        Me.TabPage6.Controls.Add(Me.rbtOLE)
        Me.TabPage6.Controls.Add(Me.chkUseDataBase)
        Me.TabPage6.Controls.Add(Me.rbtSQLServer)
        Me.TabPage6.Location = New System.Drawing.Point(4, 25)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(952, 528)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "an Datenbank"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'cmdOpen
        '
        Me.cmdOpen.Image = My.Resources.Resources.oeffnen
        Me.cmdOpen.Location = New System.Drawing.Point(797, 66)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpen.TabIndex = 4342
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Navy
        Me.Label20.Location = New System.Drawing.Point(641, 220)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(113, 16)
        Me.Label20.TabIndex = 4341
        Me.Label20.Text = "Matching Table :"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Navy
        Me.Label19.Location = New System.Drawing.Point(329, 220)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(122, 16)
        Me.Label19.TabIndex = 4340
        Me.Label19.Text = "Extern Definition :"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Navy
        Me.Label18.Location = New System.Drawing.Point(19, 220)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(101, 16)
        Me.Label18.TabIndex = 4339
        Me.Label18.Text = "MN Definition :"
        '
        'GridDB3
        '
        Me.GridDB3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridDB3.ContextMenuStrip = Me.ContextMenuStrip1
        Me.GridDB3.Location = New System.Drawing.Point(642, 239)
        Me.GridDB3.Name = "GridDB3"
        Me.GridDB3.Size = New System.Drawing.Size(293, 275)
        Me.GridDB3.TabIndex = 4338
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolLöschen})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(160, 26)
        '
        'toolLöschen
        '
        Me.toolLöschen.Name = "toolLöschen"
        Me.toolLöschen.Size = New System.Drawing.Size(159, 22)
        Me.toolLöschen.Text = "nichts eintragen"
        '
        'cmdTable_Name
        '
        Me.cmdTable_Name.Location = New System.Drawing.Point(455, 170)
        Me.cmdTable_Name.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdTable_Name.Name = "cmdTable_Name"
        Me.cmdTable_Name.Size = New System.Drawing.Size(25, 25)
        Me.cmdTable_Name.TabIndex = 4337
        Me.cmdTable_Name.Text = "!"
        Me.cmdTable_Name.UseVisualStyleBackColor = True
        '
        'cmdServer_Name
        '
        Me.cmdServer_Name.Location = New System.Drawing.Point(455, 105)
        Me.cmdServer_Name.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdServer_Name.Name = "cmdServer_Name"
        Me.cmdServer_Name.Size = New System.Drawing.Size(25, 25)
        Me.cmdServer_Name.TabIndex = 4336
        Me.cmdServer_Name.Text = "!"
        Me.cmdServer_Name.UseVisualStyleBackColor = True
        '
        'txtServerName
        '
        Me.txtServerName.Location = New System.Drawing.Point(190, 106)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(259, 22)
        Me.txtServerName.TabIndex = 4335
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.Black
        Me.Label27.Location = New System.Drawing.Point(25, 109)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(90, 16)
        Me.Label27.TabIndex = 4334
        Me.Label27.Text = "Server Name :"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(676, 106)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(78, 23)
        Me.PictureBox1.TabIndex = 4333
        Me.PictureBox1.TabStop = False
        '
        'cmdConnect
        '
        Me.cmdConnect.Location = New System.Drawing.Point(496, 105)
        Me.cmdConnect.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdConnect.Name = "cmdConnect"
        Me.cmdConnect.Size = New System.Drawing.Size(148, 25)
        Me.cmdConnect.TabIndex = 4332
        Me.cmdConnect.Text = "CONNECT"
        Me.cmdConnect.UseVisualStyleBackColor = True
        '
        'GridDB2
        '
        Me.GridDB2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridDB2.Location = New System.Drawing.Point(332, 239)
        Me.GridDB2.Name = "GridDB2"
        Me.GridDB2.Size = New System.Drawing.Size(293, 275)
        Me.GridDB2.TabIndex = 4331
        '
        'GridDB1
        '
        Me.GridDB1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridDB1.Location = New System.Drawing.Point(22, 239)
        Me.GridDB1.Name = "GridDB1"
        Me.GridDB1.Size = New System.Drawing.Size(293, 277)
        Me.GridDB1.TabIndex = 4330
        '
        'cmdPassword
        '
        Me.cmdPassword.Location = New System.Drawing.Point(887, 170)
        Me.cmdPassword.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdPassword.Name = "cmdPassword"
        Me.cmdPassword.Size = New System.Drawing.Size(25, 25)
        Me.cmdPassword.TabIndex = 4325
        Me.cmdPassword.Text = "!"
        Me.cmdPassword.UseVisualStyleBackColor = True
        '
        'cmdUser_Name
        '
        Me.cmdUser_Name.Location = New System.Drawing.Point(887, 134)
        Me.cmdUser_Name.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdUser_Name.Name = "cmdUser_Name"
        Me.cmdUser_Name.Size = New System.Drawing.Size(25, 25)
        Me.cmdUser_Name.TabIndex = 4324
        Me.cmdUser_Name.Text = "!"
        Me.cmdUser_Name.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(25, 140)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(109, 16)
        Me.Label21.TabIndex = 4321
        Me.Label21.Text = "Database Name :"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(190, 137)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(259, 22)
        Me.txtDatabase.TabIndex = 4320
        '
        'cmdDB_Name
        '
        Me.cmdDB_Name.Location = New System.Drawing.Point(455, 136)
        Me.cmdDB_Name.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdDB_Name.Name = "cmdDB_Name"
        Me.cmdDB_Name.Size = New System.Drawing.Size(25, 25)
        Me.cmdDB_Name.TabIndex = 4319
        Me.cmdDB_Name.Text = "!"
        Me.cmdDB_Name.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Black
        Me.Label22.Location = New System.Drawing.Point(493, 176)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(73, 16)
        Me.Label22.TabIndex = 4318
        Me.Label22.Text = "Password :"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.Black
        Me.Label23.Location = New System.Drawing.Point(493, 140)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(81, 16)
        Me.Label23.TabIndex = 4317
        Me.Label23.Text = "User Name :"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.Black
        Me.Label24.Location = New System.Drawing.Point(25, 176)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(84, 16)
        Me.Label24.TabIndex = 4316
        Me.Label24.Text = "Table Name :"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.Black
        Me.Label25.Location = New System.Drawing.Point(25, 78)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(117, 16)
        Me.Label25.TabIndex = 4315
        Me.Label25.Text = "Connection string :"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(678, 171)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(203, 22)
        Me.txtPassword.TabIndex = 4314
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(678, 137)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(203, 22)
        Me.txtUser.TabIndex = 4313
        '
        'txtTable
        '
        Me.txtTable.Location = New System.Drawing.Point(190, 173)
        Me.txtTable.Name = "txtTable"
        Me.txtTable.Size = New System.Drawing.Size(259, 22)
        Me.txtTable.TabIndex = 4312
        '
        'txtConnection
        '
        Me.txtConnection.Location = New System.Drawing.Point(191, 75)
        Me.txtConnection.Name = "txtConnection"
        Me.txtConnection.Size = New System.Drawing.Size(585, 22)
        Me.txtConnection.TabIndex = 4311
        '
        'lstConnection
        '
        Me.lstConnection.FormattingEnabled = True
        Me.lstConnection.Location = New System.Drawing.Point(28, 41)
        Me.lstConnection.Name = "lstConnection"
        Me.lstConnection.Size = New System.Drawing.Size(748, 24)
        Me.lstConnection.TabIndex = 5
        '
        'rbtOracle
        '
        Me.rbtOracle.AutoSize = True
        Me.rbtOracle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtOracle.ForeColor = System.Drawing.Color.Black
        Me.rbtOracle.Location = New System.Drawing.Point(440, 14)
        Me.rbtOracle.Name = "rbtOracle"
        Me.rbtOracle.Size = New System.Drawing.Size(64, 20)
        Me.rbtOracle.TabIndex = 6
        Me.rbtOracle.Text = "Oracle"
        Me.rbtOracle.UseVisualStyleBackColor = True
        '
        'rbtODBC
        '
        Me.rbtODBC.AutoSize = True
        Me.rbtODBC.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtODBC.ForeColor = System.Drawing.Color.Black
        Me.rbtODBC.Location = New System.Drawing.Point(690, 14)
        Me.rbtODBC.Name = "rbtODBC"
        Me.rbtODBC.Size = New System.Drawing.Size(130, 20)
        Me.rbtODBC.TabIndex = 4
        Me.rbtODBC.Text = "ODBC connection"
        Me.rbtODBC.UseVisualStyleBackColor = True
        '
        'rbtOLE
        '
        Me.rbtOLE.AutoSize = True
        Me.rbtOLE.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtOLE.ForeColor = System.Drawing.Color.Black
        Me.rbtOLE.Location = New System.Drawing.Point(526, 14)
        Me.rbtOLE.Name = "rbtOLE"
        Me.rbtOLE.Size = New System.Drawing.Size(119, 20)
        Me.rbtOLE.TabIndex = 3
        Me.rbtOLE.Text = "OLE connection"
        Me.rbtOLE.UseVisualStyleBackColor = True
        '
        'chkUseDataBase
        '
        Me.chkUseDataBase.AutoSize = True
        Me.chkUseDataBase.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseDataBase.ForeColor = System.Drawing.Color.Black
        Me.chkUseDataBase.Location = New System.Drawing.Point(28, 15)
        Me.chkUseDataBase.Name = "chkUseDataBase"
        Me.chkUseDataBase.Size = New System.Drawing.Size(153, 20)
        Me.chkUseDataBase.TabIndex = 4310
        Me.chkUseDataBase.Text = "an Datenbank senden"
        Me.chkUseDataBase.UseVisualStyleBackColor = True
        '
        'rbtSQLServer
        '
        Me.rbtSQLServer.AutoSize = True
        Me.rbtSQLServer.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtSQLServer.ForeColor = System.Drawing.Color.Black
        Me.rbtSQLServer.Location = New System.Drawing.Point(305, 14)
        Me.rbtSQLServer.Name = "rbtSQLServer"
        Me.rbtSQLServer.Size = New System.Drawing.Size(120, 20)
        Me.rbtSQLServer.TabIndex = 2
        Me.rbtSQLServer.Text = "MS SQL Server "
        Me.rbtSQLServer.UseVisualStyleBackColor = True
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.grpBBoxAcron)
        Me.TabPage8.Controls.Add(Me.chkUseAcron)
        Me.TabPage8.Location = New System.Drawing.Point(4, 25)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(952, 528)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "ACRON"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'grpBBoxAcron
        '
        Me.grpBBoxAcron.Controls.Add(Me.chkProbenahmeZeit)
        Me.grpBBoxAcron.Controls.Add(Me.chkACRON_Type)
        Me.grpBBoxAcron.Controls.Add(Me.chkACRON_Place)
        Me.grpBBoxAcron.Controls.Add(Me.chkGrosseSchätzwerte2)
        Me.grpBBoxAcron.Controls.Add(Me.chkProbeTyp)
        Me.grpBBoxAcron.Controls.Add(Me.chkProbenehmer)
        Me.grpBBoxAcron.Controls.Add(Me.chkProbenahmedatum)
        Me.grpBBoxAcron.Controls.Add(Me.chkKleineSchätzwerte2)
        Me.grpBBoxAcron.Controls.Add(Me.Label30)
        Me.grpBBoxAcron.Controls.Add(Me.txtDateiName2)
        Me.grpBBoxAcron.Controls.Add(Me.txtDateiPfad2)
        Me.grpBBoxAcron.Controls.Add(Me.Label31)
        Me.grpBBoxAcron.Controls.Add(Me.cmdPath2)
        Me.grpBBoxAcron.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBBoxAcron.ForeColor = System.Drawing.Color.Navy
        Me.grpBBoxAcron.Location = New System.Drawing.Point(37, 59)
        Me.grpBBoxAcron.Name = "grpBBoxAcron"
        Me.grpBBoxAcron.Size = New System.Drawing.Size(875, 439)
        Me.grpBBoxAcron.TabIndex = 7008
        Me.grpBBoxAcron.TabStop = False
        Me.grpBBoxAcron.Text = "ACRON - Datei"
        '
        'chkACRON_Type
        '
        Me.chkACRON_Type.AutoSize = True
        Me.chkACRON_Type.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkACRON_Type.ForeColor = System.Drawing.Color.Black
        Me.chkACRON_Type.Location = New System.Drawing.Point(512, 292)
        Me.chkACRON_Type.Name = "chkACRON_Type"
        Me.chkACRON_Type.Size = New System.Drawing.Size(271, 20)
        Me.chkACRON_Type.TabIndex = 4318
        Me.chkACRON_Type.Text = "ACRON-Variable mit Probe-Typ verwenden"
        Me.chkACRON_Type.UseVisualStyleBackColor = True
        '
        'chkACRON_Place
        '
        Me.chkACRON_Place.AutoSize = True
        Me.chkACRON_Place.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkACRON_Place.ForeColor = System.Drawing.Color.Black
        Me.chkACRON_Place.Location = New System.Drawing.Point(512, 242)
        Me.chkACRON_Place.Name = "chkACRON_Place"
        Me.chkACRON_Place.Size = New System.Drawing.Size(269, 20)
        Me.chkACRON_Place.TabIndex = 4317
        Me.chkACRON_Place.Text = "ACRON-Variable mit Probe-Ort verwenden"
        Me.chkACRON_Place.UseVisualStyleBackColor = True
        '
        'chkGrosseSchätzwerte2
        '
        Me.chkGrosseSchätzwerte2.AutoSize = True
        Me.chkGrosseSchätzwerte2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGrosseSchätzwerte2.ForeColor = System.Drawing.Color.Black
        Me.chkGrosseSchätzwerte2.Location = New System.Drawing.Point(16, 70)
        Me.chkGrosseSchätzwerte2.Name = "chkGrosseSchätzwerte2"
        Me.chkGrosseSchätzwerte2.Size = New System.Drawing.Size(265, 20)
        Me.chkGrosseSchätzwerte2.TabIndex = 4316
        Me.chkGrosseSchätzwerte2.Text = "Schätzwerte größer Messwert verwenden"
        Me.chkGrosseSchätzwerte2.UseVisualStyleBackColor = True
        '
        'chkProbeTyp
        '
        Me.chkProbeTyp.AutoSize = True
        Me.chkProbeTyp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProbeTyp.ForeColor = System.Drawing.Color.Black
        Me.chkProbeTyp.Location = New System.Drawing.Point(512, 144)
        Me.chkProbeTyp.Name = "chkProbeTyp"
        Me.chkProbeTyp.Size = New System.Drawing.Size(214, 20)
        Me.chkProbeTyp.TabIndex = 4315
        Me.chkProbeTyp.Text = "Probetyp  als Variable speichern"
        Me.chkProbeTyp.UseVisualStyleBackColor = True
        '
        'chkProbenehmer
        '
        Me.chkProbenehmer.AutoSize = True
        Me.chkProbenehmer.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProbenehmer.ForeColor = System.Drawing.Color.Black
        Me.chkProbenehmer.Location = New System.Drawing.Point(512, 107)
        Me.chkProbenehmer.Name = "chkProbenehmer"
        Me.chkProbenehmer.Size = New System.Drawing.Size(239, 20)
        Me.chkProbenehmer.TabIndex = 4314
        Me.chkProbenehmer.Text = "Probenehmer  als Variable speichern"
        Me.chkProbenehmer.UseVisualStyleBackColor = True
        '
        'chkProbenahmedatum
        '
        Me.chkProbenahmedatum.AutoSize = True
        Me.chkProbenahmedatum.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProbenahmedatum.ForeColor = System.Drawing.Color.Black
        Me.chkProbenahmedatum.Location = New System.Drawing.Point(512, 33)
        Me.chkProbenahmedatum.Name = "chkProbenahmedatum"
        Me.chkProbenahmedatum.Size = New System.Drawing.Size(267, 20)
        Me.chkProbenahmedatum.TabIndex = 4313
        Me.chkProbenahmedatum.Text = "Probenahmedatum als Variable speichern"
        Me.chkProbenahmedatum.UseVisualStyleBackColor = True
        '
        'chkKleineSchätzwerte2
        '
        Me.chkKleineSchätzwerte2.AutoSize = True
        Me.chkKleineSchätzwerte2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkKleineSchätzwerte2.ForeColor = System.Drawing.Color.Black
        Me.chkKleineSchätzwerte2.Location = New System.Drawing.Point(16, 33)
        Me.chkKleineSchätzwerte2.Name = "chkKleineSchätzwerte2"
        Me.chkKleineSchätzwerte2.Size = New System.Drawing.Size(265, 20)
        Me.chkKleineSchätzwerte2.TabIndex = 4312
        Me.chkKleineSchätzwerte2.Text = "Schätzwerte kleiner Messwert verwenden"
        Me.chkKleineSchätzwerte2.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Black
        Me.Label30.Location = New System.Drawing.Point(13, 270)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(76, 16)
        Me.Label30.TabIndex = 4305
        Me.Label30.Text = "Datei Name"
        '
        'txtDateiName2
        '
        Me.txtDateiName2.Enabled = False
        Me.txtDateiName2.Location = New System.Drawing.Point(16, 292)
        Me.txtDateiName2.Name = "txtDateiName2"
        Me.txtDateiName2.Size = New System.Drawing.Size(453, 22)
        Me.txtDateiName2.TabIndex = 4020
        '
        'txtDateiPfad2
        '
        Me.txtDateiPfad2.Location = New System.Drawing.Point(16, 240)
        Me.txtDateiPfad2.Name = "txtDateiPfad2"
        Me.txtDateiPfad2.Size = New System.Drawing.Size(453, 22)
        Me.txtDateiPfad2.TabIndex = 4010
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Black
        Me.Label31.Location = New System.Drawing.Point(13, 206)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(83, 16)
        Me.Label31.TabIndex = 4302
        Me.Label31.Text = "Ausgabepfad"
        '
        'cmdPath2
        '
        Me.cmdPath2.Image = My.Resources.Resources.oeffnen
        Me.cmdPath2.Location = New System.Drawing.Point(203, 194)
        Me.cmdPath2.Name = "cmdPath2"
        Me.cmdPath2.Size = New System.Drawing.Size(40, 40)
        Me.cmdPath2.TabIndex = 4000
        Me.cmdPath2.UseVisualStyleBackColor = True
        '
        'chkUseAcron
        '
        Me.chkUseAcron.AutoSize = True
        Me.chkUseAcron.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseAcron.ForeColor = System.Drawing.Color.Black
        Me.chkUseAcron.Location = New System.Drawing.Point(37, 17)
        Me.chkUseAcron.Name = "chkUseAcron"
        Me.chkUseAcron.Size = New System.Drawing.Size(136, 20)
        Me.chkUseAcron.TabIndex = 4311
        Me.chkUseAcron.Text = "an ACRON senden"
        Me.chkUseAcron.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.GridLIMS2)
        Me.TabPage7.Controls.Add(Me.lstAnzahl)
        Me.TabPage7.Controls.Add(Me.Label26)
        Me.TabPage7.Location = New System.Drawing.Point(4, 25)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(952, 528)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "zusätzliche Felder"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'GridLIMS2
        '
        Me.GridLIMS2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridLIMS2.Location = New System.Drawing.Point(213, 191)
        Me.GridLIMS2.Name = "GridLIMS2"
        Me.GridLIMS2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridLIMS2.Size = New System.Drawing.Size(389, 111)
        Me.GridLIMS2.TabIndex = 5002
        '
        'lstAnzahl
        '
        Me.lstAnzahl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAnzahl.ForeColor = System.Drawing.Color.Black
        Me.lstAnzahl.FormattingEnabled = True
        Me.lstAnzahl.Location = New System.Drawing.Point(304, 155)
        Me.lstAnzahl.Name = "lstAnzahl"
        Me.lstAnzahl.Size = New System.Drawing.Size(89, 24)
        Me.lstAnzahl.TabIndex = 5003
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Black
        Me.Label26.Location = New System.Drawing.Point(210, 158)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(48, 16)
        Me.Label26.TabIndex = 5001
        Me.Label26.Text = "Anzahl"
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.Color.Black
        Me.cmdOK.Image = My.Resources.Resources.save
        Me.cmdOK.Location = New System.Drawing.Point(781, 575)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 7001
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBeenden.ForeColor = System.Drawing.Color.Black
        Me.cmdBeenden.Image = My.Resources.Resources.ende
        Me.cmdBeenden.Location = New System.Drawing.Point(699, 575)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 7002
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'chkUseNothing
        '
        Me.chkUseNothing.AutoSize = True
        Me.chkUseNothing.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseNothing.ForeColor = System.Drawing.Color.Black
        Me.chkUseNothing.Location = New System.Drawing.Point(208, 586)
        Me.chkUseNothing.Name = "chkUseNothing"
        Me.chkUseNothing.Size = New System.Drawing.Size(201, 20)
        Me.chkUseNothing.TabIndex = 7011
        Me.chkUseNothing.Text = "kein LIMS / Datenbank Export"
        Me.chkUseNothing.UseVisualStyleBackColor = True
        '
        'chkProbenahmeZeit
        '
        Me.chkProbenahmeZeit.AutoSize = True
        Me.chkProbenahmeZeit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProbenahmeZeit.ForeColor = System.Drawing.Color.Black
        Me.chkProbenahmeZeit.Location = New System.Drawing.Point(512, 70)
        Me.chkProbenahmeZeit.Name = "chkProbenahmeZeit"
        Me.chkProbenahmeZeit.Size = New System.Drawing.Size(252, 20)
        Me.chkProbenahmeZeit.TabIndex = 4319
        Me.chkProbenahmeZeit.Text = "Probenahmezeit als Variable speichern"
        Me.chkProbenahmeZeit.UseVisualStyleBackColor = True
        '
        'frmDBLIMS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 627)
        Me.Controls.Add(Me.chkUseNothing)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.Name = "frmDBLIMS"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmDBLIMS"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.GridLIMS1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.GridDB3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridDB2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridDB1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.grpBBoxAcron.ResumeLayout(False)
        Me.grpBBoxAcron.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        CType(Me.GridLIMS2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
