Partial Class frmScan
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScan))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkNM = New System.Windows.Forms.CheckBox
        Me.rbtUseBigSymbols = New System.Windows.Forms.RadioButton
        Me.rbtUseSmallSymbols = New System.Windows.Forms.RadioButton
        Me.chkDrawValleyMarks = New System.Windows.Forms.CheckBox
        Me.chkDrawPeakMarks = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkThickLine = New System.Windows.Forms.CheckBox
        Me.chkMouseTracking = New System.Windows.Forms.CheckBox
        Me.chkGlaetten = New System.Windows.Forms.CheckBox
        Me.chkNullLine = New System.Windows.Forms.CheckBox
        Me.chkUseFactor = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.trcResolutionFactor = New System.Windows.Forms.TrackBar
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkDrawGauss = New System.Windows.Forms.CheckBox
        Me.TrackEdge = New System.Windows.Forms.TrackBar
        Me.Label4 = New System.Windows.Forms.Label
        Me.TracDeltaE = New System.Windows.Forms.TrackBar
        Me.Label2 = New System.Windows.Forms.Label
        Me.TrackMinPeakHeight = New System.Windows.Forms.TrackBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cmdCopyText = New System.Windows.Forms.Button
        Me.txtWL = New System.Windows.Forms.TextBox
        Me.lblFarbe = New System.Windows.Forms.Label
        Me.cmdFarbe = New System.Windows.Forms.Button
        Me.cmdZero4 = New System.Windows.Forms.Button
        Me.lblYShift = New System.Windows.Forms.Label
        Me.TrackYShift = New System.Windows.Forms.TrackBar
        Me.cmdZero2 = New System.Windows.Forms.Button
        Me.cmdZero3 = New System.Windows.Forms.Button
        Me.cmdZero1 = New System.Windows.Forms.Button
        Me.TrackXShift = New System.Windows.Forms.TrackBar
        Me.lblXShift = New System.Windows.Forms.Label
        Me.TrackMultiplicator = New System.Windows.Forms.TrackBar
        Me.lblMultiplikator = New System.Windows.Forms.Label
        Me.TrackSmoothFactor = New System.Windows.Forms.TrackBar
        Me.lblGFaktor = New System.Windows.Forms.Label
        Me.lblAktuellerScan = New System.Windows.Forms.Label
        Me.lstScan = New System.Windows.Forms.ComboBox
        Me.rbtOverWrite = New System.Windows.Forms.RadioButton
        Me.rbtOverLay = New System.Windows.Forms.RadioButton
        Me.lblStatus = New System.Windows.Forms.Label
        Me.txtSampleName = New System.Windows.Forms.TextBox
        Me.cmdNeuScannen = New System.Windows.Forms.Button
        Me.cmdPeakAnalyse = New System.Windows.Forms.Button
        Me.cmdLabel = New System.Windows.Forms.Button
        Me.cmdKinetik = New System.Windows.Forms.Button
        Me.cmdAddMinus = New System.Windows.Forms.Button
        Me.cmdAddPLus = New System.Windows.Forms.Button
        Me.cmdDrucken = New System.Windows.Forms.Button
        Me.cmdBericht = New System.Windows.Forms.Button
        Me.cmdXGrid = New System.Windows.Forms.Button
        Me.cmdYGrid = New System.Windows.Forms.Button
        Me.cmdNullLinie = New System.Windows.Forms.Button
        Me.cmdAusZoomen = New System.Windows.Forms.Button
        Me.cmdVergleich = New System.Windows.Forms.Button
        Me.cmdAnalyse = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ScanContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.toolmnExtinktion = New System.Windows.Forms.ToolStripMenuItem
        Me.toolmnTransmission = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolmnGRFadenkreuz = New System.Windows.Forms.ToolStripMenuItem
        Me.toolmnKLFadenkreuz = New System.Windows.Forms.ToolStripMenuItem
        Me.toolmnZeiger = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolmnBeschriften = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.toolmnEinstellungen = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdClose = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.trcResolutionFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackEdge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TracDeltaE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackMinPeakHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.TrackYShift, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackXShift, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackMultiplicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackSmoothFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ScanContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNM)
        Me.GroupBox1.Controls.Add(Me.rbtUseBigSymbols)
        Me.GroupBox1.Controls.Add(Me.rbtUseSmallSymbols)
        Me.GroupBox1.Controls.Add(Me.chkDrawValleyMarks)
        Me.GroupBox1.Controls.Add(Me.chkDrawPeakMarks)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(865, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(128, 116)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Markierungen"
        '
        'chkNM
        '
        Me.chkNM.AutoSize = True
        Me.chkNM.Checked = True
        Me.chkNM.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNM.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNM.ForeColor = System.Drawing.Color.Black
        Me.chkNM.Location = New System.Drawing.Point(13, 17)
        Me.chkNM.Name = "chkNM"
        Me.chkNM.Size = New System.Drawing.Size(40, 18)
        Me.chkNM.TabIndex = 431
        Me.chkNM.Text = "nm"
        Me.chkNM.UseVisualStyleBackColor = True
        '
        'rbtUseBigSymbols
        '
        Me.rbtUseBigSymbols.AutoSize = True
        Me.rbtUseBigSymbols.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtUseBigSymbols.ForeColor = System.Drawing.Color.Black
        Me.rbtUseBigSymbols.Location = New System.Drawing.Point(13, 93)
        Me.rbtUseBigSymbols.Name = "rbtUseBigSymbols"
        Me.rbtUseBigSymbols.Size = New System.Drawing.Size(98, 18)
        Me.rbtUseBigSymbols.TabIndex = 430
        Me.rbtUseBigSymbols.TabStop = True
        Me.rbtUseBigSymbols.Text = "große Symbole"
        Me.rbtUseBigSymbols.UseVisualStyleBackColor = True
        '
        'rbtUseSmallSymbols
        '
        Me.rbtUseSmallSymbols.AutoSize = True
        Me.rbtUseSmallSymbols.Checked = True
        Me.rbtUseSmallSymbols.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtUseSmallSymbols.ForeColor = System.Drawing.Color.Black
        Me.rbtUseSmallSymbols.Location = New System.Drawing.Point(13, 74)
        Me.rbtUseSmallSymbols.Name = "rbtUseSmallSymbols"
        Me.rbtUseSmallSymbols.Size = New System.Drawing.Size(96, 18)
        Me.rbtUseSmallSymbols.TabIndex = 420
        Me.rbtUseSmallSymbols.TabStop = True
        Me.rbtUseSmallSymbols.Text = "kleine Symbole"
        Me.rbtUseSmallSymbols.UseVisualStyleBackColor = True
        '
        'chkDrawValleyMarks
        '
        Me.chkDrawValleyMarks.AutoSize = True
        Me.chkDrawValleyMarks.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDrawValleyMarks.ForeColor = System.Drawing.Color.Black
        Me.chkDrawValleyMarks.Location = New System.Drawing.Point(13, 55)
        Me.chkDrawValleyMarks.Name = "chkDrawValleyMarks"
        Me.chkDrawValleyMarks.Size = New System.Drawing.Size(94, 18)
        Me.chkDrawValleyMarks.TabIndex = 410
        Me.chkDrawValleyMarks.Text = "Valley-Marken"
        Me.chkDrawValleyMarks.UseVisualStyleBackColor = True
        '
        'chkDrawPeakMarks
        '
        Me.chkDrawPeakMarks.AutoSize = True
        Me.chkDrawPeakMarks.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDrawPeakMarks.ForeColor = System.Drawing.Color.Black
        Me.chkDrawPeakMarks.Location = New System.Drawing.Point(13, 36)
        Me.chkDrawPeakMarks.Name = "chkDrawPeakMarks"
        Me.chkDrawPeakMarks.Size = New System.Drawing.Size(88, 18)
        Me.chkDrawPeakMarks.TabIndex = 400
        Me.chkDrawPeakMarks.Text = "Peak-Marken"
        Me.chkDrawPeakMarks.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkThickLine)
        Me.GroupBox2.Controls.Add(Me.chkMouseTracking)
        Me.GroupBox2.Controls.Add(Me.chkGlaetten)
        Me.GroupBox2.Controls.Add(Me.chkNullLine)
        Me.GroupBox2.Controls.Add(Me.chkUseFactor)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(864, 124)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(129, 121)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Kurve"
        '
        'chkThickLine
        '
        Me.chkThickLine.AutoSize = True
        Me.chkThickLine.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThickLine.ForeColor = System.Drawing.Color.Black
        Me.chkThickLine.Location = New System.Drawing.Point(9, 56)
        Me.chkThickLine.Name = "chkThickLine"
        Me.chkThickLine.Size = New System.Drawing.Size(76, 18)
        Me.chkThickLine.TabIndex = 561
        Me.chkThickLine.Text = "dicke Linie"
        Me.chkThickLine.UseVisualStyleBackColor = True
        '
        'chkMouseTracking
        '
        Me.chkMouseTracking.AutoSize = True
        Me.chkMouseTracking.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMouseTracking.ForeColor = System.Drawing.Color.Black
        Me.chkMouseTracking.Location = New System.Drawing.Point(9, 96)
        Me.chkMouseTracking.Name = "chkMouseTracking"
        Me.chkMouseTracking.Size = New System.Drawing.Size(97, 18)
        Me.chkMouseTracking.TabIndex = 560
        Me.chkMouseTracking.Text = "Maus-Tracking"
        Me.chkMouseTracking.UseVisualStyleBackColor = True
        '
        'chkGlaetten
        '
        Me.chkGlaetten.AutoSize = True
        Me.chkGlaetten.Checked = True
        Me.chkGlaetten.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGlaetten.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGlaetten.ForeColor = System.Drawing.Color.Black
        Me.chkGlaetten.Location = New System.Drawing.Point(9, 76)
        Me.chkGlaetten.Name = "chkGlaetten"
        Me.chkGlaetten.Size = New System.Drawing.Size(60, 18)
        Me.chkGlaetten.TabIndex = 550
        Me.chkGlaetten.Text = "Glätten"
        Me.chkGlaetten.UseVisualStyleBackColor = True
        '
        'chkNullLine
        '
        Me.chkNullLine.AutoSize = True
        Me.chkNullLine.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNullLine.ForeColor = System.Drawing.Color.Black
        Me.chkNullLine.Location = New System.Drawing.Point(9, 36)
        Me.chkNullLine.Name = "chkNullLine"
        Me.chkNullLine.Size = New System.Drawing.Size(69, 18)
        Me.chkNullLine.TabIndex = 510
        Me.chkNullLine.Text = "Null-Linie"
        Me.chkNullLine.UseVisualStyleBackColor = True
        '
        'chkUseFactor
        '
        Me.chkUseFactor.AutoSize = True
        Me.chkUseFactor.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseFactor.ForeColor = System.Drawing.Color.Black
        Me.chkUseFactor.Location = New System.Drawing.Point(9, 16)
        Me.chkUseFactor.Name = "chkUseFactor"
        Me.chkUseFactor.Size = New System.Drawing.Size(115, 18)
        Me.chkUseFactor.TabIndex = 500
        Me.chkUseFactor.Text = "Faktor verwenden"
        Me.chkUseFactor.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.trcResolutionFactor)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.chkDrawGauss)
        Me.GroupBox3.Controls.Add(Me.TrackEdge)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.TracDeltaE)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.TrackMinPeakHeight)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(718, 7)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(142, 238)
        Me.GroupBox3.TabIndex = 24
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Peak Funktionen"
        '
        'trcResolutionFactor
        '
        Me.trcResolutionFactor.LargeChange = 10
        Me.trcResolutionFactor.Location = New System.Drawing.Point(5, 189)
        Me.trcResolutionFactor.Maximum = 200
        Me.trcResolutionFactor.Minimum = 10
        Me.trcResolutionFactor.Name = "trcResolutionFactor"
        Me.trcResolutionFactor.Size = New System.Drawing.Size(131, 45)
        Me.trcResolutionFactor.SmallChange = 5
        Me.trcResolutionFactor.TabIndex = 332
        Me.trcResolutionFactor.TickFrequency = 25
        Me.trcResolutionFactor.Value = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(7, 178)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(77, 12)
        Me.Label7.TabIndex = 331
        Me.Label7.Text = "Resolution factor"
        '
        'chkDrawGauss
        '
        Me.chkDrawGauss.AutoSize = True
        Me.chkDrawGauss.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDrawGauss.ForeColor = System.Drawing.Color.Black
        Me.chkDrawGauss.Location = New System.Drawing.Point(9, 154)
        Me.chkDrawGauss.Name = "chkDrawGauss"
        Me.chkDrawGauss.Size = New System.Drawing.Size(96, 18)
        Me.chkDrawGauss.TabIndex = 330
        Me.chkDrawGauss.Text = "Gauss Kurven"
        Me.chkDrawGauss.UseVisualStyleBackColor = True
        '
        'TrackEdge
        '
        Me.TrackEdge.LargeChange = 10
        Me.TrackEdge.Location = New System.Drawing.Point(3, 120)
        Me.TrackEdge.Maximum = 200
        Me.TrackEdge.Minimum = 10
        Me.TrackEdge.Name = "TrackEdge"
        Me.TrackEdge.Size = New System.Drawing.Size(131, 45)
        Me.TrackEdge.SmallChange = 5
        Me.TrackEdge.TabIndex = 320
        Me.TrackEdge.TickFrequency = 25
        Me.TrackEdge.Value = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(7, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Rand [Ext.]"
        '
        'TracDeltaE
        '
        Me.TracDeltaE.LargeChange = 10
        Me.TracDeltaE.Location = New System.Drawing.Point(3, 73)
        Me.TracDeltaE.Maximum = 200
        Me.TracDeltaE.Minimum = 10
        Me.TracDeltaE.Name = "TracDeltaE"
        Me.TracDeltaE.Size = New System.Drawing.Size(131, 45)
        Me.TracDeltaE.SmallChange = 5
        Me.TracDeltaE.TabIndex = 310
        Me.TracDeltaE.TickFrequency = 25
        Me.TracDeltaE.Value = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(7, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 12)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "delta-E (Ext)"
        '
        'TrackMinPeakHeight
        '
        Me.TrackMinPeakHeight.LargeChange = 10
        Me.TrackMinPeakHeight.Location = New System.Drawing.Point(3, 27)
        Me.TrackMinPeakHeight.Maximum = 200
        Me.TrackMinPeakHeight.Minimum = 10
        Me.TrackMinPeakHeight.Name = "TrackMinPeakHeight"
        Me.TrackMinPeakHeight.Size = New System.Drawing.Size(131, 45)
        Me.TrackMinPeakHeight.SmallChange = 5
        Me.TrackMinPeakHeight.TabIndex = 300
        Me.TrackMinPeakHeight.TickFrequency = 25
        Me.TrackMinPeakHeight.Value = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(7, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 12)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "min. Peak Höhe (Ext)"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdCopyText)
        Me.GroupBox4.Controls.Add(Me.txtWL)
        Me.GroupBox4.Controls.Add(Me.lblFarbe)
        Me.GroupBox4.Controls.Add(Me.cmdFarbe)
        Me.GroupBox4.Controls.Add(Me.cmdZero4)
        Me.GroupBox4.Controls.Add(Me.lblYShift)
        Me.GroupBox4.Controls.Add(Me.TrackYShift)
        Me.GroupBox4.Controls.Add(Me.cmdZero2)
        Me.GroupBox4.Controls.Add(Me.cmdZero3)
        Me.GroupBox4.Controls.Add(Me.cmdZero1)
        Me.GroupBox4.Controls.Add(Me.TrackXShift)
        Me.GroupBox4.Controls.Add(Me.lblXShift)
        Me.GroupBox4.Controls.Add(Me.TrackMultiplicator)
        Me.GroupBox4.Controls.Add(Me.lblMultiplikator)
        Me.GroupBox4.Controls.Add(Me.TrackSmoothFactor)
        Me.GroupBox4.Controls.Add(Me.lblGFaktor)
        Me.GroupBox4.Controls.Add(Me.lblAktuellerScan)
        Me.GroupBox4.Controls.Add(Me.lstScan)
        Me.GroupBox4.Controls.Add(Me.rbtOverWrite)
        Me.GroupBox4.Controls.Add(Me.rbtOverLay)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(718, 251)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(275, 316)
        Me.GroupBox4.TabIndex = 25
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Scan Funktionen"
        '
        'cmdCopyText
        '
        Me.cmdCopyText.ForeColor = System.Drawing.Color.Black
        Me.cmdCopyText.Location = New System.Drawing.Point(241, 279)
        Me.cmdCopyText.Name = "cmdCopyText"
        Me.cmdCopyText.Size = New System.Drawing.Size(22, 30)
        Me.cmdCopyText.TabIndex = 704
        Me.cmdCopyText.Text = ">"
        Me.cmdCopyText.UseVisualStyleBackColor = True
        '
        'txtWL
        '
        Me.txtWL.Enabled = False
        Me.txtWL.Location = New System.Drawing.Point(14, 284)
        Me.txtWL.Name = "txtWL"
        Me.txtWL.Size = New System.Drawing.Size(159, 21)
        Me.txtWL.TabIndex = 703
        '
        'lblFarbe
        '
        Me.lblFarbe.AutoSize = True
        Me.lblFarbe.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFarbe.ForeColor = System.Drawing.Color.Black
        Me.lblFarbe.Location = New System.Drawing.Point(156, 51)
        Me.lblFarbe.Name = "lblFarbe"
        Me.lblFarbe.Size = New System.Drawing.Size(35, 14)
        Me.lblFarbe.TabIndex = 702
        Me.lblFarbe.Text = "Farbe"
        '
        'cmdFarbe
        '
        Me.cmdFarbe.ForeColor = System.Drawing.Color.Black
        Me.cmdFarbe.Location = New System.Drawing.Point(135, 45)
        Me.cmdFarbe.Name = "cmdFarbe"
        Me.cmdFarbe.Size = New System.Drawing.Size(22, 30)
        Me.cmdFarbe.TabIndex = 701
        Me.cmdFarbe.UseVisualStyleBackColor = True
        '
        'cmdZero4
        '
        Me.cmdZero4.ForeColor = System.Drawing.Color.Black
        Me.cmdZero4.Location = New System.Drawing.Point(241, 235)
        Me.cmdZero4.Name = "cmdZero4"
        Me.cmdZero4.Size = New System.Drawing.Size(22, 30)
        Me.cmdZero4.TabIndex = 700
        Me.cmdZero4.Text = "0"
        Me.cmdZero4.UseVisualStyleBackColor = True
        '
        'lblYShift
        '
        Me.lblYShift.AutoSize = True
        Me.lblYShift.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYShift.ForeColor = System.Drawing.Color.Black
        Me.lblYShift.Location = New System.Drawing.Point(12, 223)
        Me.lblYShift.Name = "lblYShift"
        Me.lblYShift.Size = New System.Drawing.Size(40, 14)
        Me.lblYShift.TabIndex = 42
        Me.lblYShift.Text = "Y-Shift"
        '
        'TrackYShift
        '
        Me.TrackYShift.LargeChange = 10
        Me.TrackYShift.Location = New System.Drawing.Point(3, 236)
        Me.TrackYShift.Maximum = 200
        Me.TrackYShift.Minimum = 10
        Me.TrackYShift.Name = "TrackYShift"
        Me.TrackYShift.Size = New System.Drawing.Size(234, 45)
        Me.TrackYShift.SmallChange = 5
        Me.TrackYShift.TabIndex = 690
        Me.TrackYShift.TickFrequency = 25
        Me.TrackYShift.Value = 10
        '
        'cmdZero2
        '
        Me.cmdZero2.ForeColor = System.Drawing.Color.Black
        Me.cmdZero2.Location = New System.Drawing.Point(240, 131)
        Me.cmdZero2.Name = "cmdZero2"
        Me.cmdZero2.Size = New System.Drawing.Size(22, 30)
        Me.cmdZero2.TabIndex = 660
        Me.cmdZero2.Text = "1"
        Me.cmdZero2.UseVisualStyleBackColor = True
        '
        'cmdZero3
        '
        Me.cmdZero3.ForeColor = System.Drawing.Color.Black
        Me.cmdZero3.Location = New System.Drawing.Point(241, 183)
        Me.cmdZero3.Name = "cmdZero3"
        Me.cmdZero3.Size = New System.Drawing.Size(22, 30)
        Me.cmdZero3.TabIndex = 680
        Me.cmdZero3.Text = "0"
        Me.cmdZero3.UseVisualStyleBackColor = True
        '
        'cmdZero1
        '
        Me.cmdZero1.ForeColor = System.Drawing.Color.Black
        Me.cmdZero1.Location = New System.Drawing.Point(241, 80)
        Me.cmdZero1.Name = "cmdZero1"
        Me.cmdZero1.Size = New System.Drawing.Size(22, 30)
        Me.cmdZero1.TabIndex = 640
        Me.cmdZero1.Text = "1"
        Me.cmdZero1.UseVisualStyleBackColor = True
        '
        'TrackXShift
        '
        Me.TrackXShift.LargeChange = 10
        Me.TrackXShift.Location = New System.Drawing.Point(4, 183)
        Me.TrackXShift.Maximum = 200
        Me.TrackXShift.Minimum = 10
        Me.TrackXShift.Name = "TrackXShift"
        Me.TrackXShift.Size = New System.Drawing.Size(234, 45)
        Me.TrackXShift.SmallChange = 5
        Me.TrackXShift.TabIndex = 670
        Me.TrackXShift.TickFrequency = 25
        Me.TrackXShift.Value = 10
        '
        'lblXShift
        '
        Me.lblXShift.AutoSize = True
        Me.lblXShift.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXShift.ForeColor = System.Drawing.Color.Black
        Me.lblXShift.Location = New System.Drawing.Point(11, 170)
        Me.lblXShift.Name = "lblXShift"
        Me.lblXShift.Size = New System.Drawing.Size(40, 14)
        Me.lblXShift.TabIndex = 34
        Me.lblXShift.Text = "X-Shift"
        '
        'TrackMultiplicator
        '
        Me.TrackMultiplicator.LargeChange = 10
        Me.TrackMultiplicator.Location = New System.Drawing.Point(4, 131)
        Me.TrackMultiplicator.Maximum = 200
        Me.TrackMultiplicator.Minimum = 10
        Me.TrackMultiplicator.Name = "TrackMultiplicator"
        Me.TrackMultiplicator.Size = New System.Drawing.Size(236, 45)
        Me.TrackMultiplicator.SmallChange = 5
        Me.TrackMultiplicator.TabIndex = 650
        Me.TrackMultiplicator.TickFrequency = 25
        Me.TrackMultiplicator.Value = 10
        '
        'lblMultiplikator
        '
        Me.lblMultiplikator.AutoSize = True
        Me.lblMultiplikator.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMultiplikator.ForeColor = System.Drawing.Color.Black
        Me.lblMultiplikator.Location = New System.Drawing.Point(12, 117)
        Me.lblMultiplikator.Name = "lblMultiplikator"
        Me.lblMultiplikator.Size = New System.Drawing.Size(62, 14)
        Me.lblMultiplikator.TabIndex = 32
        Me.lblMultiplikator.Text = "Multiplikator"
        '
        'TrackSmoothFactor
        '
        Me.TrackSmoothFactor.LargeChange = 10
        Me.TrackSmoothFactor.Location = New System.Drawing.Point(4, 80)
        Me.TrackSmoothFactor.Maximum = 200
        Me.TrackSmoothFactor.Minimum = 10
        Me.TrackSmoothFactor.Name = "TrackSmoothFactor"
        Me.TrackSmoothFactor.Size = New System.Drawing.Size(236, 45)
        Me.TrackSmoothFactor.SmallChange = 5
        Me.TrackSmoothFactor.TabIndex = 630
        Me.TrackSmoothFactor.TickFrequency = 25
        Me.TrackSmoothFactor.Value = 10
        '
        'lblGFaktor
        '
        Me.lblGFaktor.AutoSize = True
        Me.lblGFaktor.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGFaktor.ForeColor = System.Drawing.Color.Black
        Me.lblGFaktor.Location = New System.Drawing.Point(9, 67)
        Me.lblGFaktor.Name = "lblGFaktor"
        Me.lblGFaktor.Size = New System.Drawing.Size(81, 14)
        Me.lblGFaktor.TabIndex = 30
        Me.lblGFaktor.Text = "Glättungsfaktor"
        '
        'lblAktuellerScan
        '
        Me.lblAktuellerScan.AutoSize = True
        Me.lblAktuellerScan.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAktuellerScan.ForeColor = System.Drawing.Color.Black
        Me.lblAktuellerScan.Location = New System.Drawing.Point(6, 20)
        Me.lblAktuellerScan.Name = "lblAktuellerScan"
        Me.lblAktuellerScan.Size = New System.Drawing.Size(77, 14)
        Me.lblAktuellerScan.TabIndex = 29
        Me.lblAktuellerScan.Text = "Aktueller Scan"
        '
        'lstScan
        '
        Me.lstScan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstScan.FormattingEnabled = True
        Me.lstScan.Location = New System.Drawing.Point(6, 39)
        Me.lstScan.Name = "lstScan"
        Me.lstScan.Size = New System.Drawing.Size(118, 23)
        Me.lstScan.TabIndex = 600
        '
        'rbtOverWrite
        '
        Me.rbtOverWrite.AutoSize = True
        Me.rbtOverWrite.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtOverWrite.ForeColor = System.Drawing.Color.Black
        Me.rbtOverWrite.Location = New System.Drawing.Point(139, 12)
        Me.rbtOverWrite.Name = "rbtOverWrite"
        Me.rbtOverWrite.Size = New System.Drawing.Size(95, 18)
        Me.rbtOverWrite.TabIndex = 610
        Me.rbtOverWrite.Text = "überschreiben"
        Me.rbtOverWrite.UseVisualStyleBackColor = True
        '
        'rbtOverLay
        '
        Me.rbtOverLay.AutoSize = True
        Me.rbtOverLay.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtOverLay.ForeColor = System.Drawing.Color.Black
        Me.rbtOverLay.Location = New System.Drawing.Point(139, 29)
        Me.rbtOverLay.Name = "rbtOverLay"
        Me.rbtOverLay.Size = New System.Drawing.Size(77, 18)
        Me.rbtOverLay.TabIndex = 620
        Me.rbtOverLay.Text = "überlagern"
        Me.rbtOverLay.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Red
        Me.lblStatus.Location = New System.Drawing.Point(68, 1)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(95, 15)
        Me.lblStatus.TabIndex = 26
        Me.lblStatus.Text = "min. Peak Höhe"
        '
        'txtSampleName
        '
        Me.txtSampleName.Location = New System.Drawing.Point(5, 493)
        Me.txtSampleName.Name = "txtSampleName"
        Me.txtSampleName.Size = New System.Drawing.Size(711, 22)
        Me.txtSampleName.TabIndex = 0
        '
        'cmdNeuScannen
        '
        Me.cmdNeuScannen.Image = My.Resources.Resources.rec
        Me.cmdNeuScannen.Location = New System.Drawing.Point(6, 519)
        Me.cmdNeuScannen.Name = "cmdNeuScannen"
        Me.cmdNeuScannen.Size = New System.Drawing.Size(40, 40)
        Me.cmdNeuScannen.TabIndex = 100
        Me.cmdNeuScannen.UseVisualStyleBackColor = True
        '
        'cmdPeakAnalyse
        '
        Me.cmdPeakAnalyse.Image = My.Resources.Resources.peakanalyse
        Me.cmdPeakAnalyse.Location = New System.Drawing.Point(244, 519)
        Me.cmdPeakAnalyse.Name = "cmdPeakAnalyse"
        Me.cmdPeakAnalyse.Size = New System.Drawing.Size(40, 40)
        Me.cmdPeakAnalyse.TabIndex = 150
        Me.cmdPeakAnalyse.UseVisualStyleBackColor = True
        '
        'cmdLabel
        '
        Me.cmdLabel.Image = My.Resources.Resources.label
        Me.cmdLabel.Location = New System.Drawing.Point(436, 519)
        Me.cmdLabel.Name = "cmdLabel"
        Me.cmdLabel.Size = New System.Drawing.Size(40, 40)
        Me.cmdLabel.TabIndex = 190
        Me.cmdLabel.UseVisualStyleBackColor = True
        '
        'cmdKinetik
        '
        Me.cmdKinetik.Image = My.Resources.Resources.kinetic
        Me.cmdKinetik.Location = New System.Drawing.Point(532, 519)
        Me.cmdKinetik.Name = "cmdKinetik"
        Me.cmdKinetik.Size = New System.Drawing.Size(40, 40)
        Me.cmdKinetik.TabIndex = 210
        Me.cmdKinetik.UseVisualStyleBackColor = True
        '
        'cmdAddMinus
        '
        Me.cmdAddMinus.Image = My.Resources.Resources.minus1
        Me.cmdAddMinus.Location = New System.Drawing.Point(100, 519)
        Me.cmdAddMinus.Name = "cmdAddMinus"
        Me.cmdAddMinus.Size = New System.Drawing.Size(40, 40)
        Me.cmdAddMinus.TabIndex = 120
        Me.cmdAddMinus.UseVisualStyleBackColor = True
        '
        'cmdAddPLus
        '
        Me.cmdAddPLus.Image = My.Resources.Resources.plus3
        Me.cmdAddPLus.Location = New System.Drawing.Point(52, 519)
        Me.cmdAddPLus.Name = "cmdAddPLus"
        Me.cmdAddPLus.Size = New System.Drawing.Size(40, 40)
        Me.cmdAddPLus.TabIndex = 110
        Me.cmdAddPLus.UseVisualStyleBackColor = True
        '
        'cmdDrucken
        '
        Me.cmdDrucken.Image = CType(resources.GetObject("cmdDrucken.Image"), System.Drawing.Image)
        Me.cmdDrucken.Location = New System.Drawing.Point(628, 519)
        Me.cmdDrucken.Name = "cmdDrucken"
        Me.cmdDrucken.Size = New System.Drawing.Size(40, 40)
        Me.cmdDrucken.TabIndex = 230
        Me.cmdDrucken.UseVisualStyleBackColor = True
        '
        'cmdBericht
        '
        Me.cmdBericht.Image = My.Resources.Resources.bericht
        Me.cmdBericht.Location = New System.Drawing.Point(580, 519)
        Me.cmdBericht.Name = "cmdBericht"
        Me.cmdBericht.Size = New System.Drawing.Size(40, 40)
        Me.cmdBericht.TabIndex = 220
        Me.cmdBericht.UseVisualStyleBackColor = True
        '
        'cmdXGrid
        '
        Me.cmdXGrid.Image = My.Resources.Resources.y_lines2
        Me.cmdXGrid.Location = New System.Drawing.Point(388, 519)
        Me.cmdXGrid.Name = "cmdXGrid"
        Me.cmdXGrid.Size = New System.Drawing.Size(40, 40)
        Me.cmdXGrid.TabIndex = 180
        Me.cmdXGrid.UseVisualStyleBackColor = True
        '
        'cmdYGrid
        '
        Me.cmdYGrid.Image = My.Resources.Resources.x_lines2
        Me.cmdYGrid.Location = New System.Drawing.Point(340, 519)
        Me.cmdYGrid.Name = "cmdYGrid"
        Me.cmdYGrid.Size = New System.Drawing.Size(40, 40)
        Me.cmdYGrid.TabIndex = 170
        Me.cmdYGrid.UseVisualStyleBackColor = True
        '
        'cmdNullLinie
        '
        Me.cmdNullLinie.Image = My.Resources.Resources.zeroline
        Me.cmdNullLinie.Location = New System.Drawing.Point(292, 519)
        Me.cmdNullLinie.Name = "cmdNullLinie"
        Me.cmdNullLinie.Size = New System.Drawing.Size(40, 40)
        Me.cmdNullLinie.TabIndex = 160
        Me.cmdNullLinie.UseVisualStyleBackColor = True
        '
        'cmdAusZoomen
        '
        Me.cmdAusZoomen.Image = CType(resources.GetObject("cmdAusZoomen.Image"), System.Drawing.Image)
        Me.cmdAusZoomen.Location = New System.Drawing.Point(484, 519)
        Me.cmdAusZoomen.Name = "cmdAusZoomen"
        Me.cmdAusZoomen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAusZoomen.TabIndex = 200
        Me.cmdAusZoomen.UseVisualStyleBackColor = True
        '
        'cmdVergleich
        '
        Me.cmdVergleich.Image = My.Resources.Resources.vergleich
        Me.cmdVergleich.Location = New System.Drawing.Point(149, 519)
        Me.cmdVergleich.Name = "cmdVergleich"
        Me.cmdVergleich.Size = New System.Drawing.Size(40, 40)
        Me.cmdVergleich.TabIndex = 130
        Me.cmdVergleich.UseVisualStyleBackColor = True
        '
        'cmdAnalyse
        '
        Me.cmdAnalyse.Image = My.Resources.Resources.analyse
        Me.cmdAnalyse.Location = New System.Drawing.Point(196, 519)
        Me.cmdAnalyse.Name = "cmdAnalyse"
        Me.cmdAnalyse.Size = New System.Drawing.Size(40, 40)
        Me.cmdAnalyse.TabIndex = 140
        Me.cmdAnalyse.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.ContextMenuStrip = Me.ScanContextMenu
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PictureBox1.Location = New System.Drawing.Point(5, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(710, 470)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'ScanContextMenu
        '
        Me.ScanContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolmnExtinktion, Me.toolmnTransmission, Me.ToolStripSeparator1, Me.toolmnGRFadenkreuz, Me.toolmnKLFadenkreuz, Me.toolmnZeiger, Me.ToolStripSeparator2, Me.toolmnBeschriften, Me.ToolStripSeparator3, Me.toolmnEinstellungen})
        Me.ScanContextMenu.Name = "ScanContextMenu"
        Me.ScanContextMenu.Size = New System.Drawing.Size(205, 176)
        '
        'toolmnExtinktion
        '
        Me.toolmnExtinktion.Name = "toolmnExtinktion"
        Me.toolmnExtinktion.Size = New System.Drawing.Size(204, 22)
        Me.toolmnExtinktion.Text = "Extinktion"
        '
        'toolmnTransmission
        '
        Me.toolmnTransmission.Name = "toolmnTransmission"
        Me.toolmnTransmission.Size = New System.Drawing.Size(204, 22)
        Me.toolmnTransmission.Text = "Transmission"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(201, 6)
        '
        'toolmnGRFadenkreuz
        '
        Me.toolmnGRFadenkreuz.Name = "toolmnGRFadenkreuz"
        Me.toolmnGRFadenkreuz.Size = New System.Drawing.Size(204, 22)
        Me.toolmnGRFadenkreuz.Text = "grosses Fadenkreuz"
        '
        'toolmnKLFadenkreuz
        '
        Me.toolmnKLFadenkreuz.Name = "toolmnKLFadenkreuz"
        Me.toolmnKLFadenkreuz.Size = New System.Drawing.Size(204, 22)
        Me.toolmnKLFadenkreuz.Text = "normaler Mauszeiger"
        '
        'toolmnZeiger
        '
        Me.toolmnZeiger.Name = "toolmnZeiger"
        Me.toolmnZeiger.Size = New System.Drawing.Size(204, 22)
        Me.toolmnZeiger.Text = "Zeiger beschriften"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(201, 6)
        '
        'toolmnBeschriften
        '
        Me.toolmnBeschriften.Name = "toolmnBeschriften"
        Me.toolmnBeschriften.Size = New System.Drawing.Size(204, 22)
        Me.toolmnBeschriften.Text = "Beschriftung hinzufügen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(201, 6)
        '
        'toolmnEinstellungen
        '
        Me.toolmnEinstellungen.Name = "toolmnEinstellungen"
        Me.toolmnEinstellungen.Size = New System.Drawing.Size(204, 22)
        Me.toolmnEinstellungen.Text = "Einstellungen"
        '
        'cmdClose
        '
        Me.cmdClose.Image = My.Resources.Resources.ende
        Me.cmdClose.Location = New System.Drawing.Point(676, 519)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(40, 40)
        Me.cmdClose.TabIndex = 240
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(7, 178)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(77, 12)
        Me.Label7.TabIndex = 331
        Me.Label7.Text = "Resolution factor"
        '
        'trcResolutionFactor
        '
        Me.trcResolutionFactor.LargeChange = 10
        Me.trcResolutionFactor.Location = New System.Drawing.Point(5, 189)
        Me.trcResolutionFactor.Maximum = 200
        Me.trcResolutionFactor.Minimum = 10
        Me.trcResolutionFactor.Name = "trcResolutionFactor"
        Me.trcResolutionFactor.Size = New System.Drawing.Size(131, 45)
        Me.trcResolutionFactor.SmallChange = 5
        Me.trcResolutionFactor.TabIndex = 332
        Me.trcResolutionFactor.TickFrequency = 25
        Me.trcResolutionFactor.Value = 10
        '
        'frmScan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(1000, 578)
        Me.Controls.Add(Me.cmdNeuScannen)
        Me.Controls.Add(Me.cmdPeakAnalyse)
        Me.Controls.Add(Me.cmdLabel)
        Me.Controls.Add(Me.cmdKinetik)
        Me.Controls.Add(Me.cmdAddMinus)
        Me.Controls.Add(Me.cmdAddPLus)
        Me.Controls.Add(Me.txtSampleName)
        Me.Controls.Add(Me.cmdDrucken)
        Me.Controls.Add(Me.cmdBericht)
        Me.Controls.Add(Me.cmdXGrid)
        Me.Controls.Add(Me.cmdYGrid)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdNullLinie)
        Me.Controls.Add(Me.cmdAusZoomen)
        Me.Controls.Add(Me.cmdVergleich)
        Me.Controls.Add(Me.cmdAnalyse)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmScan"
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.trcResolutionFactor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackEdge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TracDeltaE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackMinPeakHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.TrackYShift, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackXShift, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackMultiplicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackSmoothFactor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ScanContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
