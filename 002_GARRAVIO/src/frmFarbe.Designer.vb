Partial Class frmFarbe
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFarbe))
        Me.lblToolTip = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.BoxSettings = New System.Windows.Forms.GroupBox
        Me.lblKüvettenmaterial = New System.Windows.Forms.Label
        Me.lstCellMaterial = New System.Windows.Forms.ComboBox
        Me.chkKuevettenkennung = New System.Windows.Forms.CheckBox
        Me.chkPresentReport = New System.Windows.Forms.CheckBox
        Me.chkUseList = New System.Windows.Forms.CheckBox
        Me.chkRGB = New System.Windows.Forms.CheckBox
        Me.txtReport = New System.Windows.Forms.TextBox
        Me.BoxFarbe = New System.Windows.Forms.GroupBox
        Me.cmdOpenScan = New System.Windows.Forms.Button
        Me.cmdSaveScan = New System.Windows.Forms.Button
        Me.lblCal2 = New System.Windows.Forms.Label
        Me.cmdLIS = New System.Windows.Forms.Button
        Me.cmdSpektrum = New System.Windows.Forms.Button
        Me.cmdDeleteFromList = New System.Windows.Forms.Button
        Me.cmdAddToList = New System.Windows.Forms.Button
        Me.cmdOpenOffice = New System.Windows.Forms.Button
        Me.cmdExcel = New System.Windows.Forms.Button
        Me.cmdStop = New System.Windows.Forms.Button
        Me.lblCal40 = New System.Windows.Forms.Label
        Me.cmdNormfarbtafel = New System.Windows.Forms.Button
        Me.txtICUMSA = New System.Windows.Forms.TextBox
        Me.lblICUMSA = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblProbe = New System.Windows.Forms.Label
        Me.txtProbe = New System.Windows.Forms.TextBox
        Me.cmdLöschen = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.chkNeu1 = New System.Windows.Forms.CheckBox
        Me.lblCal10 = New System.Windows.Forms.Label
        Me.lblCal50 = New System.Windows.Forms.Label
        Me.lblCal20 = New System.Windows.Forms.Label
        Me.lblCal14 = New System.Windows.Forms.Label
        Me.lstKlettFilter = New System.Windows.Forms.ComboBox
        Me.lblKüvette = New System.Windows.Forms.Label
        Me.lstFarbmessung = New System.Windows.Forms.ComboBox
        Me.chkLAB = New System.Windows.Forms.CheckBox
        Me.cmdShowColor = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lstIntegration = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdCreateRef = New System.Windows.Forms.Button
        Me.lstDDE = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblSelRef = New System.Windows.Forms.Label
        Me.lstDE = New System.Windows.Forms.ComboBox
        Me.lstRef = New System.Windows.Forms.ComboBox
        Me.cmdDeleteRef = New System.Windows.Forms.Button
        Me.cmdSaveRef = New System.Windows.Forms.Button
        Me.txtRefName = New System.Windows.Forms.TextBox
        Me.chkDelta = New System.Windows.Forms.CheckBox
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument
        Me.lblSysInfo = New System.Windows.Forms.Label
        Me.PrintDocument3 = New System.Drawing.Printing.PrintDocument
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblErgebnis2 = New System.Windows.Forms.Label
        Me.lblErgebnis1 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.rbt10Grad = New System.Windows.Forms.RadioButton
        Me.rbt2Grad = New System.Windows.Forms.RadioButton
        Me.lstLicht = New System.Windows.Forms.ComboBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.cmdDisableFavorite = New System.Windows.Forms.Button
        Me.lstFavoriten = New System.Windows.Forms.ComboBox
        Me.cmdWeiter = New System.Windows.Forms.Button
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.BoxSettings.SuspendLayout()
        Me.BoxFarbe.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblToolTip
        '
        Me.lblToolTip.AutoSize = True
        Me.lblToolTip.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolTip.ForeColor = System.Drawing.Color.Navy
        Me.lblToolTip.Location = New System.Drawing.Point(-211, 256)
        Me.lblToolTip.Name = "lblToolTip"
        Me.lblToolTip.Size = New System.Drawing.Size(55, 16)
        Me.lblToolTip.TabIndex = 1261
        Me.lblToolTip.Text = "ToolTip"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(Trubgrenze, 554)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(445, 15)
        Me.ProgressBar1.TabIndex = 1263
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(14, 535)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 16)
        Me.Label1.TabIndex = 1268
        Me.Label1.Text = "ToolTip"
        '
        'BoxSettings
        '
        Me.BoxSettings.Controls.Add(Me.lblKüvettenmaterial)
        Me.BoxSettings.Controls.Add(Me.lstCellMaterial)
        Me.BoxSettings.Controls.Add(Me.chkKuevettenkennung)
        Me.BoxSettings.Controls.Add(Me.chkPresentReport)
        Me.BoxSettings.Controls.Add(Me.chkUseList)
        Me.BoxSettings.Controls.Add(Me.chkRGB)
        Me.BoxSettings.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxSettings.ForeColor = System.Drawing.Color.Navy
        Me.BoxSettings.Location = New System.Drawing.Point(130, 57)
        Me.BoxSettings.Name = "BoxSettings"
        Me.BoxSettings.Size = New System.Drawing.Size(393, 89)
        Me.BoxSettings.TabIndex = 1270
        Me.BoxSettings.TabStop = False
        Me.BoxSettings.Text = "Einstellungen"
        '
        'lblKüvettenmaterial
        '
        Me.lblKüvettenmaterial.AutoSize = True
        Me.lblKüvettenmaterial.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKüvettenmaterial.ForeColor = System.Drawing.Color.Black
        Me.lblKüvettenmaterial.Location = New System.Drawing.Point(17, 62)
        Me.lblKüvettenmaterial.Name = "lblKüvettenmaterial"
        Me.lblKüvettenmaterial.Size = New System.Drawing.Size(104, 16)
        Me.lblKüvettenmaterial.TabIndex = 10027
        Me.lblKüvettenmaterial.Text = "Küvettenmaterial"
        '
        'lstCellMaterial
        '
        Me.lstCellMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstCellMaterial.FormattingEnabled = True
        Me.lstCellMaterial.Location = New System.Drawing.Point(221, 59)
        Me.lstCellMaterial.Name = "lstCellMaterial"
        Me.lstCellMaterial.Size = New System.Drawing.Size(155, 24)
        Me.lstCellMaterial.TabIndex = 10026
        '
        'chkKuevettenkennung
        '
        Me.chkKuevettenkennung.AutoSize = True
        Me.chkKuevettenkennung.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.chkKuevettenkennung.ForeColor = System.Drawing.Color.Black
        Me.chkKuevettenkennung.Location = New System.Drawing.Point(Trubgrenze, 19)
        Me.chkKuevettenkennung.Name = "chkKuevettenkennung"
        Me.chkKuevettenkennung.Size = New System.Drawing.Size(200, 20)
        Me.chkKuevettenkennung.TabIndex = 10004
        Me.chkKuevettenkennung.Text = "Küvettenkennung ausschalten"
        Me.chkKuevettenkennung.UseVisualStyleBackColor = True
        '
        'chkPresentReport
        '
        Me.chkPresentReport.AutoSize = True
        Me.chkPresentReport.Checked = True
        Me.chkPresentReport.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPresentReport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPresentReport.ForeColor = System.Drawing.Color.Black
        Me.chkPresentReport.Location = New System.Drawing.Point(Trubgrenze, 37)
        Me.chkPresentReport.Name = "chkPresentReport"
        Me.chkPresentReport.Size = New System.Drawing.Size(196, 20)
        Me.chkPresentReport.TabIndex = 10003
        Me.chkPresentReport.Text = "nur aktuellen Bericht drucken"
        Me.chkPresentReport.UseVisualStyleBackColor = True
        '
        'chkUseList
        '
        Me.chkUseList.AutoSize = True
        Me.chkUseList.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseList.ForeColor = System.Drawing.Color.Black
        Me.chkUseList.Location = New System.Drawing.Point(221, 19)
        Me.chkUseList.Name = "chkUseList"
        Me.chkUseList.Size = New System.Drawing.Size(156, 20)
        Me.chkUseList.TabIndex = 10002
        Me.chkUseList.Text = "Probenliste verwenden"
        Me.chkUseList.UseVisualStyleBackColor = True
        '
        'chkRGB
        '
        Me.chkRGB.AutoSize = True
        Me.chkRGB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRGB.ForeColor = System.Drawing.Color.Black
        Me.chkRGB.Location = New System.Drawing.Point(222, 37)
        Me.chkRGB.Name = "chkRGB"
        Me.chkRGB.Size = New System.Drawing.Size(55, 20)
        Me.chkRGB.TabIndex = 1070
        Me.chkRGB.Text = "RGB"
        Me.chkRGB.UseVisualStyleBackColor = True
        '
        'txtReport
        '
        Me.txtReport.Location = New System.Drawing.Point(530, 57)
        Me.txtReport.Multiline = True
        Me.txtReport.Name = "txtReport"
        Me.txtReport.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReport.Size = New System.Drawing.Size(453, 482)
        Me.txtReport.TabIndex = 1271
        '
        'BoxFarbe
        '
        Me.BoxFarbe.Controls.Add(Me.cmdOpenScan)
        Me.BoxFarbe.Controls.Add(Me.cmdSaveScan)
        Me.BoxFarbe.Controls.Add(Me.lblCal2)
        Me.BoxFarbe.Controls.Add(Me.cmdLIS)
        Me.BoxFarbe.Controls.Add(Me.cmdSpektrum)
        Me.BoxFarbe.Controls.Add(Me.cmdDeleteFromList)
        Me.BoxFarbe.Controls.Add(Me.cmdAddToList)
        Me.BoxFarbe.Controls.Add(Me.cmdOpenOffice)
        Me.BoxFarbe.Controls.Add(Me.cmdExcel)
        Me.BoxFarbe.Controls.Add(Me.cmdStop)
        Me.BoxFarbe.Controls.Add(Me.lblCal40)
        Me.BoxFarbe.Controls.Add(Me.cmdNormfarbtafel)
        Me.BoxFarbe.Controls.Add(Me.txtICUMSA)
        Me.BoxFarbe.Controls.Add(Me.lblICUMSA)
        Me.BoxFarbe.Controls.Add(Me.Label2)
        Me.BoxFarbe.Controls.Add(Me.lblProbe)
        Me.BoxFarbe.Controls.Add(Me.txtProbe)
        Me.BoxFarbe.Controls.Add(Me.cmdLöschen)
        Me.BoxFarbe.Controls.Add(Me.cmdOK)
        Me.BoxFarbe.Controls.Add(Me.cmdPrint)
        Me.BoxFarbe.Controls.Add(Me.cmdCopy)
        Me.BoxFarbe.Controls.Add(Me.chkNeu1)
        Me.BoxFarbe.Controls.Add(Me.lblCal10)
        Me.BoxFarbe.Controls.Add(Me.lblCal50)
        Me.BoxFarbe.Controls.Add(Me.lblCal20)
        Me.BoxFarbe.Controls.Add(Me.lblCal14)
        Me.BoxFarbe.Controls.Add(Me.lstKlettFilter)
        Me.BoxFarbe.Controls.Add(Me.lblKüvette)
        Me.BoxFarbe.Controls.Add(Me.lstFarbmessung)
        Me.BoxFarbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxFarbe.ForeColor = System.Drawing.Color.Navy
        Me.BoxFarbe.Location = New System.Drawing.Point(7, 152)
        Me.BoxFarbe.Name = "BoxFarbe"
        Me.BoxFarbe.Size = New System.Drawing.Size(513, 180)
        Me.BoxFarbe.TabIndex = 1267
        Me.BoxFarbe.TabStop = False
        Me.BoxFarbe.Text = "Farbmessung"
        '
        'cmdOpenScan
        '
        Me.cmdOpenScan.Image = My.Resources.Resources.load
        Me.cmdOpenScan.Location = New System.Drawing.Point(204, 97)
        Me.cmdOpenScan.Name = "cmdOpenScan"
        Me.cmdOpenScan.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenScan.TabIndex = 10027
        Me.cmdOpenScan.UseVisualStyleBackColor = True
        '
        'cmdSaveScan
        '
        Me.cmdSaveScan.Image = My.Resources.Resources.save
        Me.cmdSaveScan.Location = New System.Drawing.Point(254, 97)
        Me.cmdSaveScan.Name = "cmdSaveScan"
        Me.cmdSaveScan.Size = New System.Drawing.Size(40, 40)
        Me.cmdSaveScan.TabIndex = 10026
        Me.cmdSaveScan.UseVisualStyleBackColor = True
        '
        'lblCal2
        '
        Me.lblCal2.AutoSize = True
        Me.lblCal2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCal2.ForeColor = System.Drawing.Color.Black
        Me.lblCal2.Location = New System.Drawing.Point(19, 77)
        Me.lblCal2.Name = "lblCal2"
        Me.lblCal2.Size = New System.Drawing.Size(32, 14)
        Me.lblCal2.TabIndex = 10025
        Me.lblCal2.Text = "2 mm"
        '
        'cmdLIS
        '
        Me.cmdLIS.Image = My.Resources.Resources.lis
        Me.cmdLIS.Location = New System.Drawing.Point(460, 97)
        Me.cmdLIS.Name = "cmdLIS"
        Me.cmdLIS.Size = New System.Drawing.Size(40, 40)
        Me.cmdLIS.TabIndex = 10004
        Me.cmdLIS.UseVisualStyleBackColor = True
        '
        'cmdSpektrum
        '
        Me.cmdSpektrum.Image = My.Resources.Resources.spektrum
        Me.cmdSpektrum.Location = New System.Drawing.Point(304, 98)
        Me.cmdSpektrum.Name = "cmdSpektrum"
        Me.cmdSpektrum.Size = New System.Drawing.Size(40, 40)
        Me.cmdSpektrum.TabIndex = 10024
        Me.cmdSpektrum.UseVisualStyleBackColor = True
        '
        'cmdDeleteFromList
        '
        Me.cmdDeleteFromList.Image = My.Resources.Resources.deletefromlist
        Me.cmdDeleteFromList.Location = New System.Drawing.Point(460, 55)
        Me.cmdDeleteFromList.Name = "cmdDeleteFromList"
        Me.cmdDeleteFromList.Size = New System.Drawing.Size(40, 40)
        Me.cmdDeleteFromList.TabIndex = 10023
        Me.cmdDeleteFromList.UseVisualStyleBackColor = True
        '
        'cmdAddToList
        '
        Me.cmdAddToList.Image = My.Resources.Resources.addtolist
        Me.cmdAddToList.Location = New System.Drawing.Point(408, 55)
        Me.cmdAddToList.Name = "cmdAddToList"
        Me.cmdAddToList.Size = New System.Drawing.Size(40, 40)
        Me.cmdAddToList.TabIndex = 10022
        Me.cmdAddToList.UseVisualStyleBackColor = True
        '
        'cmdOpenOffice
        '
        Me.cmdOpenOffice.Image = My.Resources.Resources.ods
        Me.cmdOpenOffice.Location = New System.Drawing.Point(408, 98)
        Me.cmdOpenOffice.Name = "cmdOpenOffice"
        Me.cmdOpenOffice.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenOffice.TabIndex = 10020
        Me.cmdOpenOffice.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Image = My.Resources.Resources.excel3
        Me.cmdExcel.Location = New System.Drawing.Point(356, 98)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(40, 40)
        Me.cmdExcel.TabIndex = 10021
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'cmdStop
        '
        Me.cmdStop.Image = My.Resources.Resources.halt1
        Me.cmdStop.Location = New System.Drawing.Point(408, 12)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(40, 40)
        Me.cmdStop.TabIndex = 10002
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'lblCal40
        '
        Me.lblCal40.AutoSize = True
        Me.lblCal40.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCal40.ForeColor = System.Drawing.Color.Black
        Me.lblCal40.Location = New System.Drawing.Point(211, 77)
        Me.lblCal40.Name = "lblCal40"
        Me.lblCal40.Size = New System.Drawing.Size(38, 14)
        Me.lblCal40.TabIndex = 1306
        Me.lblCal40.Text = "40 mm"
        '
        'cmdNormfarbtafel
        '
        Me.cmdNormfarbtafel.Image = My.Resources.Resources.normchart2
        Me.cmdNormfarbtafel.Location = New System.Drawing.Point(460, 12)
        Me.cmdNormfarbtafel.Name = "cmdNormfarbtafel"
        Me.cmdNormfarbtafel.Size = New System.Drawing.Size(40, 40)
        Me.cmdNormfarbtafel.TabIndex = 2020
        Me.cmdNormfarbtafel.UseVisualStyleBackColor = True
        '
        'txtICUMSA
        '
        Me.txtICUMSA.Location = New System.Drawing.Point(108, 123)
        Me.txtICUMSA.Name = "txtICUMSA"
        Me.txtICUMSA.Size = New System.Drawing.Size(74, 22)
        Me.txtICUMSA.TabIndex = 1020
        '
        'lblICUMSA
        '
        Me.lblICUMSA.AutoSize = True
        Me.lblICUMSA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblICUMSA.ForeColor = System.Drawing.Color.Black
        Me.lblICUMSA.Location = New System.Drawing.Point(15, 126)
        Me.lblICUMSA.Name = "lblICUMSA"
        Me.lblICUMSA.Size = New System.Drawing.Size(37, 16)
        Me.lblICUMSA.TabIndex = 1300
        Me.lblICUMSA.Text = "g/mL"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(436, 150)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(13, 16)
        Me.Label2.TabIndex = 1299
        Me.Label2.Text = "*"
        '
        'lblProbe
        '
        Me.lblProbe.AutoSize = True
        Me.lblProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProbe.ForeColor = System.Drawing.Color.Black
        Me.lblProbe.Location = New System.Drawing.Point(15, 153)
        Me.lblProbe.Name = "lblProbe"
        Me.lblProbe.Size = New System.Drawing.Size(42, 16)
        Me.lblProbe.TabIndex = 1298
        Me.lblProbe.Text = "Probe"
        '
        'txtProbe
        '
        Me.txtProbe.Location = New System.Drawing.Point(108, 150)
        Me.txtProbe.Name = "txtProbe"
        Me.txtProbe.Size = New System.Drawing.Size(326, 22)
        Me.txtProbe.TabIndex = 1030
        '
        'cmdLöschen
        '
        Me.cmdLöschen.Image = My.Resources.Resources.Muell
        Me.cmdLöschen.Location = New System.Drawing.Point(357, 55)
        Me.cmdLöschen.Name = "cmdLöschen"
        Me.cmdLöschen.Size = New System.Drawing.Size(40, 40)
        Me.cmdLöschen.TabIndex = 2040
        Me.cmdLöschen.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(304, 12)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 2000
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(304, 55)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 2030
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(356, 12)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 2010
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'chkNeu1
        '
        Me.chkNeu1.AutoSize = True
        Me.chkNeu1.Checked = True
        Me.chkNeu1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNeu1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNeu1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkNeu1.Location = New System.Drawing.Point(19, 97)
        Me.chkNeu1.Name = "chkNeu1"
        Me.chkNeu1.Size = New System.Drawing.Size(141, 20)
        Me.chkNeu1.TabIndex = 1292
        Me.chkNeu1.Text = "Neu NULL Messen"
        Me.chkNeu1.UseVisualStyleBackColor = True
        '
        'lblCal10
        '
        Me.lblCal10.AutoSize = True
        Me.lblCal10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCal10.ForeColor = System.Drawing.Color.Black
        Me.lblCal10.Location = New System.Drawing.Point(71, 77)
        Me.lblCal10.Name = "lblCal10"
        Me.lblCal10.Size = New System.Drawing.Size(38, 14)
        Me.lblCal10.TabIndex = 1289
        Me.lblCal10.Text = "10 mm"
        '
        'lblCal50
        '
        Me.lblCal50.AutoSize = True
        Me.lblCal50.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCal50.ForeColor = System.Drawing.Color.Black
        Me.lblCal50.Location = New System.Drawing.Point(256, 77)
        Me.lblCal50.Name = "lblCal50"
        Me.lblCal50.Size = New System.Drawing.Size(38, 14)
        Me.lblCal50.TabIndex = 1288
        Me.lblCal50.Text = "50 mm"
        '
        'lblCal20
        '
        Me.lblCal20.AutoSize = True
        Me.lblCal20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCal20.ForeColor = System.Drawing.Color.Black
        Me.lblCal20.Location = New System.Drawing.Point(163, 77)
        Me.lblCal20.Name = "lblCal20"
        Me.lblCal20.Size = New System.Drawing.Size(41, 14)
        Me.lblCal20.TabIndex = 1287
        Me.lblCal20.Text = " 20 mm"
        '
        'lblCal14
        '
        Me.lblCal14.AutoSize = True
        Me.lblCal14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCal14.ForeColor = System.Drawing.Color.Black
        Me.lblCal14.Location = New System.Drawing.Point(119, 77)
        Me.lblCal14.Name = "lblCal14"
        Me.lblCal14.Size = New System.Drawing.Size(38, 14)
        Me.lblCal14.TabIndex = 1286
        Me.lblCal14.Text = "14 mm"
        '
        'lstKlettFilter
        '
        Me.lstKlettFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstKlettFilter.FormattingEnabled = True
        Me.lstKlettFilter.Location = New System.Drawing.Point(187, 47)
        Me.lstKlettFilter.Name = "lstKlettFilter"
        Me.lstKlettFilter.Size = New System.Drawing.Size(107, 24)
        Me.lstKlettFilter.TabIndex = 1010
        '
        'lblKüvette
        '
        Me.lblKüvette.AutoSize = True
        Me.lblKüvette.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKüvette.ForeColor = System.Drawing.Color.Navy
        Me.lblKüvette.Location = New System.Drawing.Point(16, 50)
        Me.lblKüvette.Name = "lblKüvette"
        Me.lblKüvette.Size = New System.Drawing.Size(68, 16)
        Me.lblKüvette.TabIndex = 1284
        Me.lblKüvette.Text = "Küvette : "
        '
        'lstFarbmessung
        '
        Me.lstFarbmessung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFarbmessung.FormattingEnabled = True
        Me.lstFarbmessung.Location = New System.Drawing.Point(19, 20)
        Me.lstFarbmessung.Name = "lstFarbmessung"
        Me.lstFarbmessung.Size = New System.Drawing.Size(276, 24)
        Me.lstFarbmessung.TabIndex = 1000
        '
        'chkLAB
        '
        Me.chkLAB.AutoSize = True
        Me.chkLAB.Checked = True
        Me.chkLAB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLAB.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLAB.ForeColor = System.Drawing.Color.Navy
        Me.chkLAB.Location = New System.Drawing.Point(467, 415)
        Me.chkLAB.Name = "chkLAB"
        Me.chkLAB.Size = New System.Drawing.Size(49, 19)
        Me.chkLAB.TabIndex = 2060
        Me.chkLAB.Text = "LAB"
        Me.chkLAB.UseVisualStyleBackColor = True
        '
        'cmdShowColor
        '
        Me.cmdShowColor.Location = New System.Drawing.Point(466, 444)
        Me.cmdShowColor.Name = "cmdShowColor"
        Me.cmdShowColor.Size = New System.Drawing.Size(40, 40)
        Me.cmdShowColor.TabIndex = 2050
        Me.cmdShowColor.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstIntegration)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(358, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(211, 50)
        Me.GroupBox1.TabIndex = 1275
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Integration"
        '
        'lstIntegration
        '
        Me.lstIntegration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstIntegration.FormattingEnabled = True
        Me.lstIntegration.Location = New System.Drawing.Point(7, 18)
        Me.lstIntegration.Name = "lstIntegration"
        Me.lstIntegration.Size = New System.Drawing.Size(193, 24)
        Me.lstIntegration.TabIndex = 3080
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdCreateRef)
        Me.GroupBox2.Controls.Add(Me.lstDDE)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.lblSelRef)
        Me.GroupBox2.Controls.Add(Me.lstDE)
        Me.GroupBox2.Controls.Add(Me.lstRef)
        Me.GroupBox2.Controls.Add(Me.cmdDeleteRef)
        Me.GroupBox2.Controls.Add(Me.cmdSaveRef)
        Me.GroupBox2.Controls.Add(Me.txtRefName)
        Me.GroupBox2.Controls.Add(Me.chkDelta)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(Trubgrenze, 408)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(418, 124)
        Me.GroupBox2.TabIndex = 1283
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Farbreferenzen"
        '
        'cmdCreateRef
        '
        Me.cmdCreateRef.Image = My.Resources.Resources.newsmall3
        Me.cmdCreateRef.Location = New System.Drawing.Point(7, 47)
        Me.cmdCreateRef.Name = "cmdCreateRef"
        Me.cmdCreateRef.Size = New System.Drawing.Size(25, 25)
        Me.cmdCreateRef.TabIndex = 1290
        Me.cmdCreateRef.UseVisualStyleBackColor = True
        '
        'lstDDE
        '
        Me.lstDDE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDDE.FormattingEnabled = True
        Me.lstDDE.Location = New System.Drawing.Point(342, 49)
        Me.lstDDE.Name = "lstDDE"
        Me.lstDDE.Size = New System.Drawing.Size(70, 24)
        Me.lstDDE.TabIndex = 1289
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Symbol", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(313, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 20)
        Me.Label3.TabIndex = 1288
        Me.Label3.Text = "d :"
        '
        'lblSelRef
        '
        Me.lblSelRef.AutoSize = True
        Me.lblSelRef.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelRef.Location = New System.Drawing.Point(39, 105)
        Me.lblSelRef.Name = "lblSelRef"
        Me.lblSelRef.Size = New System.Drawing.Size(45, 15)
        Me.lblSelRef.TabIndex = 1283
        Me.lblSelRef.Text = "Label9"
        '
        'lstDE
        '
        Me.lstDE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDE.FormattingEnabled = True
        Me.lstDE.Location = New System.Drawing.Point(317, 14)
        Me.lstDE.Name = "lstDE"
        Me.lstDE.Size = New System.Drawing.Size(95, 24)
        Me.lstDE.TabIndex = 1110
        '
        'lstRef
        '
        Me.lstRef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstRef.FormattingEnabled = True
        Me.lstRef.Location = New System.Drawing.Point(38, 77)
        Me.lstRef.Name = "lstRef"
        Me.lstRef.Size = New System.Drawing.Size(330, 24)
        Me.lstRef.TabIndex = 1140
        '
        'cmdDeleteRef
        '
        Me.cmdDeleteRef.Image = CType(resources.GetObject("cmdDeleteRef.Image"), System.Drawing.Image)
        Me.cmdDeleteRef.Location = New System.Drawing.Point(385, 77)
        Me.cmdDeleteRef.Name = "cmdDeleteRef"
        Me.cmdDeleteRef.Size = New System.Drawing.Size(25, 25)
        Me.cmdDeleteRef.TabIndex = 1150
        Me.cmdDeleteRef.UseVisualStyleBackColor = True
        '
        'cmdSaveRef
        '
        Me.cmdSaveRef.Image = My.Resources.Resources.smallgreenarrowright2
        Me.cmdSaveRef.Location = New System.Drawing.Point(7, 77)
        Me.cmdSaveRef.Name = "cmdSaveRef"
        Me.cmdSaveRef.Size = New System.Drawing.Size(25, 25)
        Me.cmdSaveRef.TabIndex = 1130
        Me.cmdSaveRef.UseVisualStyleBackColor = True
        '
        'txtRefName
        '
        Me.txtRefName.Location = New System.Drawing.Point(38, 49)
        Me.txtRefName.Name = "txtRefName"
        Me.txtRefName.Size = New System.Drawing.Size(269, 22)
        Me.txtRefName.TabIndex = 1120
        '
        'chkDelta
        '
        Me.chkDelta.AutoSize = True
        Me.chkDelta.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDelta.ForeColor = System.Drawing.Color.Black
        Me.chkDelta.Location = New System.Drawing.Point(7, 18)
        Me.chkDelta.Name = "chkDelta"
        Me.chkDelta.Size = New System.Drawing.Size(140, 20)
        Me.chkDelta.TabIndex = 1100
        Me.chkDelta.Text = "Differenzmessung"
        Me.chkDelta.UseVisualStyleBackColor = True
        '
        'lblSysInfo
        '
        Me.lblSysInfo.AutoSize = True
        Me.lblSysInfo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSysInfo.ForeColor = System.Drawing.Color.Navy
        Me.lblSysInfo.Location = New System.Drawing.Point(527, 554)
        Me.lblSysInfo.Name = "lblSysInfo"
        Me.lblSysInfo.Size = New System.Drawing.Size(45, 15)
        Me.lblSysInfo.TabIndex = 1285
        Me.lblSysInfo.Text = "Label9"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblErgebnis2)
        Me.GroupBox3.Controls.Add(Me.lblErgebnis1)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(Trubgrenze, 336)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(513, 69)
        Me.GroupBox3.TabIndex = 1292
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Ergebnis"
        '
        'lblErgebnis2
        '
        Me.lblErgebnis2.AutoSize = True
        Me.lblErgebnis2.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErgebnis2.ForeColor = System.Drawing.Color.Navy
        Me.lblErgebnis2.Location = New System.Drawing.Point(8, 41)
        Me.lblErgebnis2.Name = "lblErgebnis2"
        Me.lblErgebnis2.Size = New System.Drawing.Size(94, 24)
        Me.lblErgebnis2.TabIndex = 1284
        Me.lblErgebnis2.Text = "Ergebnis"
        '
        'lblErgebnis1
        '
        Me.lblErgebnis1.AutoSize = True
        Me.lblErgebnis1.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErgebnis1.ForeColor = System.Drawing.Color.Navy
        Me.lblErgebnis1.Location = New System.Drawing.Point(8, 16)
        Me.lblErgebnis1.Name = "lblErgebnis1"
        Me.lblErgebnis1.Size = New System.Drawing.Size(94, 24)
        Me.lblErgebnis1.TabIndex = 1283
        Me.lblErgebnis1.Text = "Ergebnis"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbt10Grad)
        Me.GroupBox4.Controls.Add(Me.rbt2Grad)
        Me.GroupBox4.Controls.Add(Me.lstLicht)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(130, 1)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(222, 50)
        Me.GroupBox4.TabIndex = 10001
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Lichtquelle / Beobachter"
        '
        'rbt10Grad
        '
        Me.rbt10Grad.AutoSize = True
        Me.rbt10Grad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbt10Grad.ForeColor = System.Drawing.Color.Black
        Me.rbt10Grad.Location = New System.Drawing.Point(129, 22)
        Me.rbt10Grad.Name = "rbt10Grad"
        Me.rbt10Grad.Size = New System.Drawing.Size(45, 20)
        Me.rbt10Grad.TabIndex = 1061
        Me.rbt10Grad.Text = "10°"
        Me.rbt10Grad.UseVisualStyleBackColor = True
        '
        'rbt2Grad
        '
        Me.rbt2Grad.AutoSize = True
        Me.rbt2Grad.Checked = True
        Me.rbt2Grad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbt2Grad.ForeColor = System.Drawing.Color.Black
        Me.rbt2Grad.Location = New System.Drawing.Point(91, 22)
        Me.rbt2Grad.Name = "rbt2Grad"
        Me.rbt2Grad.Size = New System.Drawing.Size(38, 20)
        Me.rbt2Grad.TabIndex = 1051
        Me.rbt2Grad.TabStop = True
        Me.rbt2Grad.Text = "2°"
        Me.rbt2Grad.UseVisualStyleBackColor = True
        '
        'lstLicht
        '
        Me.lstLicht.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstLicht.FormattingEnabled = True
        Me.lstLicht.Location = New System.Drawing.Point(18, 18)
        Me.lstLicht.Name = "lstLicht"
        Me.lstLicht.Size = New System.Drawing.Size(61, 24)
        Me.lstLicht.TabIndex = 1041
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmdDisableFavorite)
        Me.GroupBox5.Controls.Add(Me.lstFavoriten)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox5.Location = New System.Drawing.Point(577, 1)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(406, 50)
        Me.GroupBox5.TabIndex = 10003
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Favoriten"
        '
        'cmdDisableFavorite
        '
        Me.cmdDisableFavorite.Image = CType(resources.GetObject("cmdDisableFavorite.Image"), System.Drawing.Image)
        Me.cmdDisableFavorite.Location = New System.Drawing.Point(369, 17)
        Me.cmdDisableFavorite.Name = "cmdDisableFavorite"
        Me.cmdDisableFavorite.Size = New System.Drawing.Size(25, 25)
        Me.cmdDisableFavorite.TabIndex = 3081
        Me.cmdDisableFavorite.UseVisualStyleBackColor = True
        '
        'lstFavoriten
        '
        Me.lstFavoriten.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFavoriten.FormattingEnabled = True
        Me.lstFavoriten.Location = New System.Drawing.Point(15, 18)
        Me.lstFavoriten.Name = "lstFavoriten"
        Me.lstFavoriten.Size = New System.Drawing.Size(348, 24)
        Me.lstFavoriten.TabIndex = 3080
        '
        'cmdWeiter
        '
        Me.cmdWeiter.Image = My.Resources.Resources.rec
        Me.cmdWeiter.Location = New System.Drawing.Point(467, 536)
        Me.cmdWeiter.Name = "cmdWeiter"
        Me.cmdWeiter.Size = New System.Drawing.Size(40, 40)
        Me.cmdWeiter.TabIndex = 10002
        Me.cmdWeiter.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(466, 490)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 1290
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.vistaimg
        Me.PictureBox1.Location = New System.Drawing.Point(7, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(118, 144)
        Me.PictureBox1.TabIndex = 1279
        Me.PictureBox1.TabStop = False
        '
        'frmFarbe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(989, 581)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.cmdWeiter)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.lblSysInfo)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.chkLAB)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.cmdShowColor)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtReport)
        Me.Controls.Add(Me.BoxSettings)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BoxFarbe)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblToolTip)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFarbe"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "  "
        Me.BoxSettings.ResumeLayout(False)
        Me.BoxSettings.PerformLayout()
        Me.BoxFarbe.ResumeLayout(False)
        Me.BoxFarbe.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
