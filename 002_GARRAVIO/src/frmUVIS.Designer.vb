Partial Class frmUVIS
    Inherits System.Windows.Forms.Form


    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUVIS))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel7 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel8 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel9 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel10 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel11 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel12 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel13 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel14 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel15 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel16 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel17 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel18 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel19 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel21 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel20 = New System.Windows.Forms.ToolStripStatusLabel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnSystem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnVerbinden = New System.Windows.Forms.ToolStripMenuItem
        Me.mnTrennen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnBatchList = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.mnEinstellungen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnAllgemeinEinstellungen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnScanEinstellungen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnRGB2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnAdressen2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnCompanyName = New System.Windows.Forms.ToolStripMenuItem
        Me.mnLIMS2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnFP100 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator
        Me.mnRightsReport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnWartung = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnReport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnDailyReport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnLOGFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnEncryptor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnEncrypt = New System.Windows.Forms.ToolStripMenuItem
        Me.mnDecrypt = New System.Windows.Forms.ToolStripMenuItem
        Me.mnExportMethods = New System.Windows.Forms.ToolStripMenuItem
        Me.mnImportMethods = New System.Windows.Forms.ToolStripMenuItem
        Me.mnQUARIRIADaten2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.mnHash = New System.Windows.Forms.ToolStripMenuItem
        Me.mnGUID = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnBeenden = New System.Windows.Forms.ToolStripMenuItem
        Me.mnMessen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnOffline = New System.Windows.Forms.ToolStripMenuItem
        Me.mnOnline = New System.Windows.Forms.ToolStripMenuItem
        Me.mnMethode = New System.Windows.Forms.ToolStripMenuItem
        Me.mnKinetik2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnBio = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.mnStandard = New System.Windows.Forms.ToolStripMenuItem
        Me.mnSonder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnMulti = New System.Windows.Forms.ToolStripMenuItem
        Me.mnFarbe = New System.Windows.Forms.ToolStripMenuItem
        Me.mnBier = New System.Windows.Forms.ToolStripMenuItem
        Me.mnEnzyme = New System.Windows.Forms.ToolStripMenuItem
        Me.mnAnisidinzahl = New System.Windows.Forms.ToolStripMenuItem
        Me.mnJalviRo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnColaFaktor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnColaMessen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnImportStick = New System.Windows.Forms.ToolStripMenuItem
        Me.mnOpenOriginal = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Oautosampler = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Oonline = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Ooffline = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Ostandard = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Okinetic = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Omulti = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Ocolour = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Obrewery = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Oencymatic = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Odevicetest = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_Omethod = New System.Windows.Forms.ToolStripMenuItem
        Me.mnAusOriginal = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_O2online = New System.Windows.Forms.ToolStripMenuItem
        Me.mn_O2offline = New System.Windows.Forms.ToolStripMenuItem
        Me.mnSetMessen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator
        Me.mnProbenwechsler = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.mnIQK = New System.Windows.Forms.ToolStripMenuItem
        Me.mnScan = New System.Windows.Forms.ToolStripMenuItem
        Me.mnScannen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnSimulateScan = New System.Windows.Forms.ToolStripMenuItem
        Me.mnNeuNull = New System.Windows.Forms.ToolStripMenuItem
        Me.mnNeuScannen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnScanoeffnen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnCDFspeichern = New System.Windows.Forms.ToolStripMenuItem
        Me.mnCDFspeichernAls = New System.Windows.Forms.ToolStripMenuItem
        Me.mnScandrucken = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnScanExport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnScanascii = New System.Windows.Forms.ToolStripMenuItem
        Me.tstlstScanExport1 = New System.Windows.Forms.ToolStripComboBox
        Me.mnScanexcel = New System.Windows.Forms.ToolStripMenuItem
        Me.tstlstScanExport2 = New System.Windows.Forms.ToolStripComboBox
        Me.mnOpenOffice = New System.Windows.Forms.ToolStripMenuItem
        Me.tstlstScanExport3 = New System.Windows.Forms.ToolStripComboBox
        Me.mnSaveANDI = New System.Windows.Forms.ToolStripMenuItem
        Me.mnScanImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnImportANDI = New System.Windows.Forms.ToolStripMenuItem
        Me.SECOMAMSCNFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.mnPrScanLoeschen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnAlleScansLoeschen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnDeletePresentLabels = New System.Windows.Forms.ToolStripMenuItem
        Me.mnDeleteAllLabels = New System.Windows.Forms.ToolStripMenuItem
        Me.mnDeletePresentLine = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.mnAbleitung = New System.Windows.Forms.ToolStripMenuItem
        Me.mnScanDivision = New System.Windows.Forms.ToolStripMenuItem
        Me.mnResolutionEnhancement = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.mnScanmethodeoeffnen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnBioScan = New System.Windows.Forms.ToolStripMenuItem
        Me.mnWeinScan = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator
        Me.mnScanEinstellungen2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnSondermethoden = New System.Windows.Forms.ToolStripMenuItem
        Me.mnGrafik = New System.Windows.Forms.ToolStripMenuItem
        Me.mnCopyGraphic = New System.Windows.Forms.ToolStripMenuItem
        Me.mnSaveGraphic = New System.Windows.Forms.ToolStripMenuItem
        Me.mnFenster = New System.Windows.Forms.ToolStripMenuItem
        Me.mnFensterÖffnen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnBerichtOeffnen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator
        Me.mnFensterAnordnen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator
        Me.mnStandardSize = New System.Windows.Forms.ToolStripMenuItem
        Me.mnInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnInfo2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnInfoUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnLesen = New System.Windows.Forms.ToolStripButton
        Me.btnMessen = New System.Windows.Forms.ToolStripButton
        Me.btnStatistik = New System.Windows.Forms.ToolStripButton
        Me.btnSpecial = New System.Windows.Forms.ToolStripButton
        Me.btnCieLab = New System.Windows.Forms.ToolStripButton
        Me.btnMultiWL = New System.Windows.Forms.ToolStripButton
        Me.btnReadFromStick = New System.Windows.Forms.ToolStripButton
        Me.btnSampleList = New System.Windows.Forms.ToolStripButton
        Me.btnAutosampler = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.btnScan = New System.Windows.Forms.ToolStripButton
        Me.btnSave = New System.Windows.Forms.ToolStripButton
        Me.btnOeffnen = New System.Windows.Forms.ToolStripButton
        Me.btnDelete = New System.Windows.Forms.ToolStripButton
        Me.btnDeletePrScan = New System.Windows.Forms.ToolStripButton
        Me.btnScanSettings = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.btnInfo = New System.Windows.Forms.ToolStripButton
        Me.btnSettings = New System.Windows.Forms.ToolStripButton
        Me.btnEnde = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.btnConnect = New System.Windows.Forms.ToolStripButton
        Me.btnTrennen = New System.Windows.Forms.ToolStripButton
        Me.btnInternet = New System.Windows.Forms.ToolStripButton
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument
        Me.PrintDocument3 = New System.Drawing.Printing.PrintDocument
        Me.mnImportOriginals = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        'StatusStrip1
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabel5, Me.ToolStripStatusLabel6, Me.ToolStripStatusLabel7, Me.ToolStripStatusLabel8, Me.ToolStripStatusLabel9, Me.ToolStripStatusLabel10, Me.ToolStripStatusLabel11, Me.ToolStripStatusLabel12, Me.ToolStripStatusLabel13, Me.ToolStripStatusLabel14, Me.ToolStripStatusLabel15, Me.ToolStripStatusLabel16, Me.ToolStripProgressBar1, Me.ToolStripStatusLabel17, Me.ToolStripStatusLabel18, Me.ToolStripStatusLabel19, Me.ToolStripStatusLabel21, Me.ToolStripStatusLabel20})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 688)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.Size = New System.Drawing.Size(1271, 24)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        'ToolStripStatusLabel1
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(41, 19)
        Me.ToolStripStatusLabel1.Text = "SN = "
        Me.ToolStripStatusLabel1.ToolTipText = "Seriennummer"
        'ToolStripStatusLabel2
        Me.ToolStripStatusLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(59, 19)
        Me.ToolStripStatusLabel2.Text = "10:01:01"
        Me.ToolStripStatusLabel2.ToolTipText = "Uhrzeit"
        'ToolStripStatusLabel3
        Me.ToolStripStatusLabel3.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel3.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(75, 19)
        Me.ToolStripStatusLabel3.Text = "2006-06-06"
        Me.ToolStripStatusLabel3.ToolTipText = "Datum"
        'ToolStripStatusLabel4
        Me.ToolStripStatusLabel4.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel4.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(53, 19)
        Me.ToolStripStatusLabel4.Text = "Bytes = "
        Me.ToolStripStatusLabel4.ToolTipText = "empfangene Bytes"
        'ToolStripStatusLabel5
        Me.ToolStripStatusLabel5.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel5.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(40, 19)
        Me.ToolStripStatusLabel5.Text = " [nm]"
        Me.ToolStripStatusLabel5.ToolTipText = "Wellenlänge nm"
        'ToolStripStatusLabel6
        Me.ToolStripStatusLabel6.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel6.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel6.Name = "ToolStripStatusLabel6"
        Me.ToolStripStatusLabel6.Size = New System.Drawing.Size(40, 19)
        Me.ToolStripStatusLabel6.Text = " [Ext.]"
        Me.ToolStripStatusLabel6.ToolTipText = "Extinktion"
        'ToolStripStatusLabel7
        Me.ToolStripStatusLabel7.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel7.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel7.Name = "ToolStripStatusLabel7"
        Me.ToolStripStatusLabel7.Size = New System.Drawing.Size(42, 19)
        Me.ToolStripStatusLabel7.Text = " T [%]"
        Me.ToolStripStatusLabel7.ToolTipText = "Transmission"
        'ToolStripStatusLabel8
        Me.ToolStripStatusLabel8.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel8.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel8.Name = "ToolStripStatusLabel8"
        Me.ToolStripStatusLabel8.Size = New System.Drawing.Size(94, 19)
        Me.ToolStripStatusLabel8.Text = "Anzahl Scans = "
        Me.ToolStripStatusLabel8.ToolTipText = "Anzahl Scans"
        'ToolStripStatusLabel9
        Me.ToolStripStatusLabel9.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel9.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel9.Name = "ToolStripStatusLabel9"
        Me.ToolStripStatusLabel9.Size = New System.Drawing.Size(100, 19)
        Me.ToolStripStatusLabel9.Text = "Aktueller Scan = "
        Me.ToolStripStatusLabel9.ToolTipText = "Aktueller Scan"
        'ToolStripStatusLabel10
        Me.ToolStripStatusLabel10.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel10.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel10.Name = "ToolStripStatusLabel10"
        Me.ToolStripStatusLabel10.Size = New System.Drawing.Size(27, 19)
        Me.ToolStripStatusLabel10.Text = "OK"
        Me.ToolStripStatusLabel10.ToolTipText = "Programmstatus"
        'ToolStripStatusLabel11
        Me.ToolStripStatusLabel11.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel11.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel11.Name = "ToolStripStatusLabel11"
        Me.ToolStripStatusLabel11.Size = New System.Drawing.Size(86, 19)
        Me.ToolStripStatusLabel11.Text = "überschreiben"
        Me.ToolStripStatusLabel11.ToolTipText = "klicken zum Ändern"
        'ToolStripStatusLabel12
        Me.ToolStripStatusLabel12.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel12.Name = "ToolStripStatusLabel12"
        Me.ToolStripStatusLabel12.Size = New System.Drawing.Size(37, 19)
        Me.ToolStripStatusLabel12.Text = "F = 1"
        'ToolStripStatusLabel13
        Me.ToolStripStatusLabel13.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel13.Name = "ToolStripStatusLabel13"
        Me.ToolStripStatusLabel13.Size = New System.Drawing.Size(47, 19)
        Me.ToolStripStatusLabel13.Text = "UV/VIS"
        'ToolStripStatusLabel14
        Me.ToolStripStatusLabel14.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel14.Name = "ToolStripStatusLabel14"
        Me.ToolStripStatusLabel14.Size = New System.Drawing.Size(19, 19)
        Me.ToolStripStatusLabel14.Text = "A"
        'ToolStripStatusLabel15
        Me.ToolStripStatusLabel15.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel15.Name = "ToolStripStatusLabel15"
        Me.ToolStripStatusLabel15.Size = New System.Drawing.Size(47, 19)
        Me.ToolStripStatusLabel15.Text = "Admin"
        'ToolStripStatusLabel16
        Me.ToolStripStatusLabel16.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel16.Name = "ToolStripStatusLabel16"
        Me.ToolStripStatusLabel16.Size = New System.Drawing.Size(17, 19)
        Me.ToolStripStatusLabel16.Text = "L"
        'ToolStripProgressBar1
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 18)
        'ToolStripStatusLabel17
        Me.ToolStripStatusLabel17.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel17.Name = "ToolStripStatusLabel17"
        Me.ToolStripStatusLabel17.Size = New System.Drawing.Size(33, 19)
        Me.ToolStripStatusLabel17.Text = "NET"
        'ToolStripStatusLabel18
        Me.ToolStripStatusLabel18.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel18.Name = "ToolStripStatusLabel18"
        Me.ToolStripStatusLabel18.Size = New System.Drawing.Size(38, 19)
        Me.ToolStripStatusLabel18.Text = "SAVE"
        'ToolStripStatusLabel19
        Me.ToolStripStatusLabel19.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel19.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel19.Name = "ToolStripStatusLabel19"
        Me.ToolStripStatusLabel19.Size = New System.Drawing.Size(17, 19)
        Me.ToolStripStatusLabel19.Text = "E"
        Me.ToolStripStatusLabel19.Visible = False
        'ToolStripStatusLabel21
        Me.ToolStripStatusLabel21.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel21.Name = "ToolStripStatusLabel21"
        Me.ToolStripStatusLabel21.Size = New System.Drawing.Size(51, 19)
        Me.ToolStripStatusLabel21.Text = "COM10"
        'ToolStripStatusLabel20
        Me.ToolStripStatusLabel20.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
        Me.ToolStripStatusLabel20.Name = "ToolStripStatusLabel20"
        Me.ToolStripStatusLabel20.Size = New System.Drawing.Size(204, 18)
        Me.ToolStripStatusLabel20.Spring = True
        Me.ToolStripStatusLabel20.Text = "WAIT 10s"
        'MenuStrip1
        Me.MenuStrip1.GripMargin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnSystem, Me.mnMessen, Me.mnScan, Me.mnSondermethoden, Me.mnGrafik, Me.mnFenster, Me.mnInfo})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1271, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        'mnSystem
        Me.mnSystem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnVerbinden, Me.mnTrennen, Me.ToolStripSeparator4, Me.mnBatchList, Me.ToolStripSeparator16, Me.mnEinstellungen, Me.mnWartung, Me.ToolStripSeparator7, Me.mnReport, Me.mnDailyReport, Me.mnLOGFiles, Me.mnEncryptor, Me.mnExportMethods, Me.mnImportMethods, Me.mnImportOriginals, Me.mnQUARIRIADaten2, Me.ToolStripSeparator12, Me.mnHash, Me.mnGUID, Me.ToolStripSeparator11, Me.mnBeenden})
        Me.mnSystem.Name = "mnSystem"
        Me.mnSystem.Size = New System.Drawing.Size(57, 20)
        Me.mnSystem.Text = "System"
        'mnVerbinden
        Me.mnVerbinden.Name = "mnVerbinden"
        Me.mnVerbinden.Size = New System.Drawing.Size(240, 22)
        Me.mnVerbinden.Text = "Verbinden"
        'mnTrennen
        Me.mnTrennen.Name = "mnTrennen"
        Me.mnTrennen.Size = New System.Drawing.Size(240, 22)
        Me.mnTrennen.Text = "Trennen"
        'ToolStripSeparator4
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(237, 6)
        'mnBatchList
        Me.mnBatchList.Name = "mnBatchList"
        Me.mnBatchList.Size = New System.Drawing.Size(240, 22)
        Me.mnBatchList.Text = "Probenliste"
        'ToolStripSeparator16
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(237, 6)
        'mnEinstellungen
        Me.mnEinstellungen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnAllgemeinEinstellungen, Me.mnScanEinstellungen, Me.mnRGB2, Me.mnAdressen2, Me.mnCompanyName, Me.mnLIMS2, Me.mnFP100, Me.ToolStripSeparator22, Me.mnRightsReport})
        Me.mnEinstellungen.Name = "mnEinstellungen"
        Me.mnEinstellungen.Size = New System.Drawing.Size(240, 22)
        Me.mnEinstellungen.Text = "Einstellungen"
        'mnAllgemeinEinstellungen
        Me.mnAllgemeinEinstellungen.Name = "mnAllgemeinEinstellungen"
        Me.mnAllgemeinEinstellungen.Size = New System.Drawing.Size(175, 22)
        Me.mnAllgemeinEinstellungen.Text = "Allgemein"
        'mnScanEinstellungen
        Me.mnScanEinstellungen.Name = "mnScanEinstellungen"
        Me.mnScanEinstellungen.Size = New System.Drawing.Size(175, 22)
        Me.mnScanEinstellungen.Text = "Scan-Einstellungen"
        'mnRGB2
        Me.mnRGB2.Name = "mnRGB2"
        Me.mnRGB2.Size = New System.Drawing.Size(175, 22)
        Me.mnRGB2.Text = "Farb-Einstellungen"
        'mnAdressen2
        Me.mnAdressen2.Name = "mnAdressen2"
        Me.mnAdressen2.Size = New System.Drawing.Size(175, 22)
        Me.mnAdressen2.Text = "Protokoll-Layout"
        'mnCompanyName
        Me.mnCompanyName.Name = "mnCompanyName"
        Me.mnCompanyName.Size = New System.Drawing.Size(175, 22)
        Me.mnCompanyName.Text = "Firmenname"
        'mnLIMS2
        Me.mnLIMS2.Name = "mnLIMS2"
        Me.mnLIMS2.Size = New System.Drawing.Size(175, 22)
        Me.mnLIMS2.Text = "LIMS"
        'mnFP100
        Me.mnFP100.Name = "mnFP100"
        Me.mnFP100.Size = New System.Drawing.Size(175, 22)
        Me.mnFP100.Text = "FP 100"
        'ToolStripSeparator22
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(172, 6)
        'mnRightsReport
        Me.mnRightsReport.Name = "mnRightsReport"
        Me.mnRightsReport.Size = New System.Drawing.Size(175, 22)
        Me.mnRightsReport.Text = "Rechte-Report"
        'mnWartung
        Me.mnWartung.Name = "mnWartung"
        Me.mnWartung.Size = New System.Drawing.Size(240, 22)
        Me.mnWartung.Text = "Prüfmittelkontrolle"
        'ToolStripSeparator7
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(237, 6)
        'mnReport
        Me.mnReport.Name = "mnReport"
        Me.mnReport.Size = New System.Drawing.Size(240, 22)
        Me.mnReport.Text = "Bericht"
        'mnDailyReport
        Me.mnDailyReport.Name = "mnDailyReport"
        Me.mnDailyReport.Size = New System.Drawing.Size(240, 22)
        Me.mnDailyReport.Text = "Tagesbericht"
        'mnLOGFiles
        Me.mnLOGFiles.Name = "mnLOGFiles"
        Me.mnLOGFiles.Size = New System.Drawing.Size(240, 22)
        Me.mnLOGFiles.Text = "LOG Files"
        'mnEncryptor
        Me.mnEncryptor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnEncrypt, Me.mnDecrypt})
        Me.mnEncryptor.Name = "mnEncryptor"
        Me.mnEncryptor.Size = New System.Drawing.Size(240, 22)
        Me.mnEncryptor.Text = "Encryptor"
        'mnEncrypt
        Me.mnEncrypt.Name = "mnEncrypt"
        Me.mnEncrypt.Size = New System.Drawing.Size(115, 22)
        Me.mnEncrypt.Text = "Encrypt"
        'mnDecrypt
        Me.mnDecrypt.Name = "mnDecrypt"
        Me.mnDecrypt.Size = New System.Drawing.Size(115, 22)
        Me.mnDecrypt.Text = "Decrypt"
        'mnExportMethods
        Me.mnExportMethods.Name = "mnExportMethods"
        Me.mnExportMethods.Size = New System.Drawing.Size(240, 22)
        Me.mnExportMethods.Text = "Kunden-Methoden exportieren"
        'mnImportMethods
        Me.mnImportMethods.Name = "mnImportMethods"
        Me.mnImportMethods.Size = New System.Drawing.Size(240, 22)
        Me.mnImportMethods.Text = "Kunden-Methoden importieren"
        'mnQUARIRIADaten2
        Me.mnQUARIRIADaten2.Name = "mnQUARIRIADaten2"
        Me.mnQUARIRIADaten2.Size = New System.Drawing.Size(240, 22)
        Me.mnQUARIRIADaten2.Text = "QUARIRIA® Daten"
        'ToolStripSeparator12
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(237, 6)
        'mnHash
        Me.mnHash.Name = "mnHash"
        Me.mnHash.Size = New System.Drawing.Size(240, 22)
        Me.mnHash.Text = "Hashcode zeigen"
        'mnGUID
        Me.mnGUID.Name = "mnGUID"
        Me.mnGUID.Size = New System.Drawing.Size(240, 22)
        Me.mnGUID.Text = "GUID's verwalten"
        'ToolStripSeparator11
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(237, 6)
        'mnBeenden
        Me.mnBeenden.Name = "mnBeenden"
        Me.mnBeenden.Size = New System.Drawing.Size(240, 22)
        Me.mnBeenden.Text = "Beenden"
        'mnMessen
        Me.mnMessen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnOffline, Me.mnOnline, Me.mnMethode, Me.mnKinetik2, Me.mnBio, Me.ToolStripSeparator10, Me.mnStandard, Me.mnSonder, Me.mnMulti, Me.mnFarbe, Me.mnBier, Me.mnEnzyme, Me.mnAnisidinzahl, Me.mnJalviRo, Me.ToolStripSeparator9, Me.mnImportStick, Me.mnOpenOriginal, Me.mnAusOriginal, Me.mnSetMessen, Me.ToolStripSeparator17, Me.mnProbenwechsler, Me.ToolStripSeparator18, Me.mnIQK})
        Me.mnMessen.Name = "mnMessen"
        Me.mnMessen.Size = New System.Drawing.Size(59, 20)
        Me.mnMessen.Text = "&Messen"
        'mnOffline
        Me.mnOffline.Name = "mnOffline"
        Me.mnOffline.Size = New System.Drawing.Size(231, 22)
        Me.mnOffline.Text = "Speicher auslesen"
        'mnOnline
        Me.mnOnline.Name = "mnOnline"
        Me.mnOnline.Size = New System.Drawing.Size(231, 22)
        Me.mnOnline.Text = "Online Messen"
        'mnMethode
        Me.mnMethode.Name = "mnMethode"
        Me.mnMethode.Size = New System.Drawing.Size(231, 22)
        Me.mnMethode.Text = "Methode erstellen"
        'mnKinetik2
        Me.mnKinetik2.Name = "mnKinetik2"
        Me.mnKinetik2.Size = New System.Drawing.Size(231, 22)
        Me.mnKinetik2.Text = "Kinetik"
        'mnBio
        Me.mnBio.Name = "mnBio"
        Me.mnBio.Size = New System.Drawing.Size(231, 22)
        Me.mnBio.Text = "Bioanalytik"
        'ToolStripSeparator10
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(228, 6)
        'mnStandard
        Me.mnStandard.Name = "mnStandard"
        Me.mnStandard.Size = New System.Drawing.Size(231, 22)
        Me.mnStandard.Text = "Standardmethoden"
        'mnSonder
        Me.mnSonder.Name = "mnSonder"
        Me.mnSonder.Size = New System.Drawing.Size(231, 22)
        Me.mnSonder.Text = "Sondermethoden"
        'mnMulti
        Me.mnMulti.Name = "mnMulti"
        Me.mnMulti.Size = New System.Drawing.Size(231, 22)
        Me.mnMulti.Text = "Multiwellenlänge"
        'mnFarbe
        Me.mnFarbe.Name = "mnFarbe"
        Me.mnFarbe.Size = New System.Drawing.Size(231, 22)
        Me.mnFarbe.Text = "Farbmessung"
        'mnBier
        Me.mnBier.Name = "mnBier"
        Me.mnBier.Size = New System.Drawing.Size(231, 22)
        Me.mnBier.Text = "Brauereianalytik"
        'mnEnzyme
        Me.mnEnzyme.Name = "mnEnzyme"
        Me.mnEnzyme.Size = New System.Drawing.Size(231, 22)
        Me.mnEnzyme.Text = "Enzymatische Teste"
        'mnAnisidinzahl
        Me.mnAnisidinzahl.Name = "mnAnisidinzahl"
        Me.mnAnisidinzahl.Size = New System.Drawing.Size(231, 22)
        Me.mnAnisidinzahl.Text = "Anisidinzahl"
        'mnJalviRo
        Me.mnJalviRo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnColaFaktor, Me.mnColaMessen})
        Me.mnJalviRo.Name = "mnJalviRo"
        Me.mnJalviRo.Size = New System.Drawing.Size(231, 22)
        Me.mnJalviRo.Text = "Phosphat (JalviRo)"
        'mnColaFaktor
        Me.mnColaFaktor.Name = "mnColaFaktor"
        Me.mnColaFaktor.Size = New System.Drawing.Size(170, 22)
        Me.mnColaFaktor.Text = "Faktor bestimmen"
        'mnColaMessen
        Me.mnColaMessen.Name = "mnColaMessen"
        Me.mnColaMessen.Size = New System.Drawing.Size(170, 22)
        Me.mnColaMessen.Text = "Proben messen"
        'ToolStripSeparator9
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(228, 6)
        'mnImportStick
        Me.mnImportStick.Name = "mnImportStick"
        Me.mnImportStick.Size = New System.Drawing.Size(231, 22)
        Me.mnImportStick.Text = "von USB Stick importieren"
        'mnOpenOriginal
        Me.mnOpenOriginal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mn_Oautosampler, Me.mn_Oonline, Me.mn_Ooffline, Me.mn_Ostandard, Me.mn_Okinetic, Me.mn_Omulti, Me.mn_Ocolour, Me.mn_Obrewery, Me.mn_Oencymatic, Me.mn_Odevicetest, Me.mn_Omethod})
        Me.mnOpenOriginal.Name = "mnOpenOriginal"
        Me.mnOpenOriginal.Size = New System.Drawing.Size(231, 22)
        Me.mnOpenOriginal.Text = "Original anzeigen"
        'mn_Oautosampler
        Me.mn_Oautosampler.Name = "mn_Oautosampler"
        Me.mn_Oautosampler.Size = New System.Drawing.Size(140, 22)
        Me.mn_Oautosampler.Text = "autosampler"
        'mn_Oonline
        Me.mn_Oonline.Name = "mn_Oonline"
        Me.mn_Oonline.Size = New System.Drawing.Size(140, 22)
        Me.mn_Oonline.Text = "online"
        'mn_Ooffline
        Me.mn_Ooffline.Name = "mn_Ooffline"
        Me.mn_Ooffline.Size = New System.Drawing.Size(140, 22)
        Me.mn_Ooffline.Text = "offline"
        'mn_Ostandard
        Me.mn_Ostandard.Name = "mn_Ostandard"
        Me.mn_Ostandard.Size = New System.Drawing.Size(140, 22)
        Me.mn_Ostandard.Text = "standard"
        'mn_Okinetic
        Me.mn_Okinetic.Name = "mn_Okinetic"
        Me.mn_Okinetic.Size = New System.Drawing.Size(140, 22)
        Me.mn_Okinetic.Text = "kinetic"
        'mn_Omulti
        Me.mn_Omulti.Name = "mn_Omulti"
        Me.mn_Omulti.Size = New System.Drawing.Size(140, 22)
        Me.mn_Omulti.Text = "multi"
        'mn_Ocolour
        Me.mn_Ocolour.Name = "mn_Ocolour"
        Me.mn_Ocolour.Size = New System.Drawing.Size(140, 22)
        Me.mn_Ocolour.Text = "colour"
        'mn_Obrewery
        Me.mn_Obrewery.Name = "mn_Obrewery"
        Me.mn_Obrewery.Size = New System.Drawing.Size(140, 22)
        Me.mn_Obrewery.Text = "brewery"
        'mn_Oencymatic
        Me.mn_Oencymatic.Name = "mn_Oencymatic"
        Me.mn_Oencymatic.Size = New System.Drawing.Size(140, 22)
        Me.mn_Oencymatic.Text = "encymatic"
        'mn_Odevicetest
        Me.mn_Odevicetest.Name = "mn_Odevicetest"
        Me.mn_Odevicetest.Size = New System.Drawing.Size(140, 22)
        Me.mn_Odevicetest.Text = "devicetest"
        'mn_Omethod
        Me.mn_Omethod.Name = "mn_Omethod"
        Me.mn_Omethod.Size = New System.Drawing.Size(140, 22)
        Me.mn_Omethod.Text = "method"
        'mnAusOriginal
        Me.mnAusOriginal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mn_O2online, Me.mn_O2offline})
        Me.mnAusOriginal.Name = "mnAusOriginal"
        Me.mnAusOriginal.Size = New System.Drawing.Size(231, 22)
        Me.mnAusOriginal.Text = "Aus Original wiederherstelllen"
        'mn_O2online
        Me.mn_O2online.Name = "mn_O2online"
        Me.mn_O2online.Size = New System.Drawing.Size(108, 22)
        Me.mn_O2online.Text = "online"
        'mn_O2offline
        Me.mn_O2offline.Name = "mn_O2offline"
        Me.mn_O2offline.Size = New System.Drawing.Size(108, 22)
        Me.mn_O2offline.Text = "offline"
        'mnSetMessen
        Me.mnSetMessen.Name = "mnSetMessen"
        Me.mnSetMessen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mnSetMessen.Size = New System.Drawing.Size(231, 22)
        Me.mnSetMessen.Text = "Set messen"
        'ToolStripSeparator17
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(228, 6)
        'mnProbenwechsler
        Me.mnProbenwechsler.Name = "mnProbenwechsler"
        Me.mnProbenwechsler.Size = New System.Drawing.Size(231, 22)
        Me.mnProbenwechsler.Text = "Probenwechsler"
        'ToolStripSeparator18
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(228, 6)
        'mnIQK
        Me.mnIQK.Name = "mnIQK"
        Me.mnIQK.Size = New System.Drawing.Size(231, 22)
        Me.mnIQK.Text = "IQK"
        'mnScan
        Me.mnScan.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnScannen, Me.mnSimulateScan, Me.mnNeuNull, Me.mnNeuScannen, Me.ToolStripSeparator5, Me.mnScanoeffnen, Me.mnCDFspeichern, Me.mnCDFspeichernAls, Me.mnScandrucken, Me.ToolStripSeparator6, Me.mnScanExport, Me.mnScanImport, Me.ToolStripSeparator15, Me.mnPrScanLoeschen, Me.mnAlleScansLoeschen, Me.ToolStripSeparator8, Me.mnDeletePresentLabels, Me.mnDeleteAllLabels, Me.mnDeletePresentLine, Me.ToolStripSeparator13, Me.mnAbleitung, Me.mnScanDivision, Me.mnResolutionEnhancement, Me.ToolStripSeparator14, Me.mnScanmethodeoeffnen, Me.mnBioScan, Me.mnWeinScan, Me.ToolStripSeparator21, Me.mnScanEinstellungen2})
        Me.mnScan.Name = "mnScan"
        Me.mnScan.Size = New System.Drawing.Size(44, 20)
        Me.mnScan.Text = "&Scan"
        'mnScannen
        Me.mnScannen.Name = "mnScannen"
        Me.mnScannen.Size = New System.Drawing.Size(221, 22)
        Me.mnScannen.Text = "&Scan ausführen"
        'mnSimulateScan
        Me.mnSimulateScan.Name = "mnSimulateScan"
        Me.mnSimulateScan.Size = New System.Drawing.Size(221, 22)
        Me.mnSimulateScan.Text = "Simulieren"
        'mnNeuNull
        Me.mnNeuNull.Name = "mnNeuNull"
        Me.mnNeuNull.Size = New System.Drawing.Size(221, 22)
        Me.mnNeuNull.Text = "Neu NULL messen"
        'mnNeuScannen
        Me.mnNeuScannen.Name = "mnNeuScannen"
        Me.mnNeuScannen.Size = New System.Drawing.Size(221, 22)
        Me.mnNeuScannen.Text = "Neu scannen"
        'ToolStripSeparator5
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(218, 6)
        'mnScanoeffnen
        Me.mnScanoeffnen.Name = "mnScanoeffnen"
        Me.mnScanoeffnen.Size = New System.Drawing.Size(221, 22)
        Me.mnScanoeffnen.Text = "Scan ö&ffnen"
        'mnCDFspeichern
        Me.mnCDFspeichern.Name = "mnCDFspeichern"
        Me.mnCDFspeichern.Size = New System.Drawing.Size(221, 22)
        Me.mnCDFspeichern.Text = "Scan &speichern"
        'mnCDFspeichernAls
        Me.mnCDFspeichernAls.Name = "mnCDFspeichernAls"
        Me.mnCDFspeichernAls.Size = New System.Drawing.Size(221, 22)
        Me.mnCDFspeichernAls.Text = "speichern als"
        'mnScandrucken
        Me.mnScandrucken.Name = "mnScandrucken"
        Me.mnScandrucken.Size = New System.Drawing.Size(221, 22)
        Me.mnScandrucken.Text = "Scan &drucken"
        'ToolStripSeparator6
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(218, 6)
        'mnScanExport
        Me.mnScanExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnScanascii, Me.mnScanexcel, Me.mnOpenOffice, Me.mnSaveANDI})
        Me.mnScanExport.Name = "mnScanExport"
        Me.mnScanExport.Size = New System.Drawing.Size(221, 22)
        Me.mnScanExport.Text = "Scan &exportieren"
        'mnScanascii
        Me.mnScanascii.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tstlstScanExport1})
        Me.mnScanascii.Name = "mnScanascii"
        Me.mnScanascii.Size = New System.Drawing.Size(152, 22)
        Me.mnScanascii.Text = "A&SCII (;)"
        'tstlstScanExport1
        Me.tstlstScanExport1.Name = "tstlstScanExport1"
        Me.tstlstScanExport1.Size = New System.Drawing.Size(121, 23)
        'mnScanexcel
        Me.mnScanexcel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tstlstScanExport2})
        Me.mnScanexcel.Name = "mnScanexcel"
        Me.mnScanexcel.Size = New System.Drawing.Size(152, 22)
        Me.mnScanexcel.Text = "MS E&XCEL"
        'tstlstScanExport2
        Me.tstlstScanExport2.Name = "tstlstScanExport2"
        Me.tstlstScanExport2.Size = New System.Drawing.Size(121, 23)
        'mnOpenOffice
        Me.mnOpenOffice.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tstlstScanExport3})
        Me.mnOpenOffice.Name = "mnOpenOffice"
        Me.mnOpenOffice.Size = New System.Drawing.Size(152, 22)
        Me.mnOpenOffice.Text = "OpenOffice"
        'tstlstScanExport3
        Me.tstlstScanExport3.Name = "tstlstScanExport3"
        Me.tstlstScanExport3.Size = New System.Drawing.Size(121, 23)
        'mnSaveANDI
        Me.mnSaveANDI.Name = "mnSaveANDI"
        Me.mnSaveANDI.Size = New System.Drawing.Size(152, 22)
        Me.mnSaveANDI.Text = "&ANDI / netCDF"
        'mnScanImport
        Me.mnScanImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnImportANDI, Me.SECOMAMSCNFileToolStripMenuItem})
        Me.mnScanImport.Name = "mnScanImport"
        Me.mnScanImport.Size = New System.Drawing.Size(221, 22)
        Me.mnScanImport.Text = "Import Scan"
        'mnImportANDI
        Me.mnImportANDI.Name = "mnImportANDI"
        Me.mnImportANDI.Size = New System.Drawing.Size(188, 22)
        Me.mnImportANDI.Text = "ANDI / netCDF"
        'SECOMAMSCNFileToolStripMenuItem
        Me.SECOMAMSCNFileToolStripMenuItem.Name = "SECOMAMSCNFileToolStripMenuItem"
        Me.SECOMAMSCNFileToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.SECOMAMSCNFileToolStripMenuItem.Text = "SECOMAM *.SCN File"
        'ToolStripSeparator15
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(218, 6)
        'mnPrScanLoeschen
        Me.mnPrScanLoeschen.Name = "mnPrScanLoeschen"
        Me.mnPrScanLoeschen.Size = New System.Drawing.Size(221, 22)
        Me.mnPrScanLoeschen.Text = "Aktuellen Scan &löschen"
        'mnAlleScansLoeschen
        Me.mnAlleScansLoeschen.Name = "mnAlleScansLoeschen"
        Me.mnAlleScansLoeschen.Size = New System.Drawing.Size(221, 22)
        Me.mnAlleScansLoeschen.Text = "Alle Scans &lö&schen"
        'ToolStripSeparator8
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(218, 6)
        'mnDeletePresentLabels
        Me.mnDeletePresentLabels.Name = "mnDeletePresentLabels"
        Me.mnDeletePresentLabels.Size = New System.Drawing.Size(221, 22)
        Me.mnDeletePresentLabels.Text = "DeletePresentLables"
        'mnDeleteAllLabels
        Me.mnDeleteAllLabels.Name = "mnDeleteAllLabels"
        Me.mnDeleteAllLabels.Size = New System.Drawing.Size(221, 22)
        Me.mnDeleteAllLabels.Text = "Alle Beschriftungen löschen"
        'mnDeletePresentLine
        Me.mnDeletePresentLine.Name = "mnDeletePresentLine"
        Me.mnDeletePresentLine.Size = New System.Drawing.Size(221, 22)
        Me.mnDeletePresentLine.Text = "mnDeletePresentLine"
        'ToolStripSeparator13
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(218, 6)
        'mnAbleitung
        Me.mnAbleitung.Name = "mnAbleitung"
        Me.mnAbleitung.Size = New System.Drawing.Size(221, 22)
        Me.mnAbleitung.Text = "Ableitung"
        'mnScanDivision
        Me.mnScanDivision.Name = "mnScanDivision"
        Me.mnScanDivision.Size = New System.Drawing.Size(221, 22)
        Me.mnScanDivision.Text = "Verhältnis"
        'mnResolutionEnhancement
        Me.mnResolutionEnhancement.Name = "mnResolutionEnhancement"
        Me.mnResolutionEnhancement.Size = New System.Drawing.Size(221, 22)
        Me.mnResolutionEnhancement.Text = "Resolution Enhancement"
        'ToolStripSeparator14
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(218, 6)
        'mnScanmethodeoeffnen
        Me.mnScanmethodeoeffnen.Name = "mnScanmethodeoeffnen"
        Me.mnScanmethodeoeffnen.Size = New System.Drawing.Size(221, 22)
        Me.mnScanmethodeoeffnen.Text = "Scan &Methoden"
        'mnBioScan
        Me.mnBioScan.Name = "mnBioScan"
        Me.mnBioScan.Size = New System.Drawing.Size(221, 22)
        Me.mnBioScan.Text = "Bioanalytik Scan"
        'mnWeinScan
        Me.mnWeinScan.Name = "mnWeinScan"
        Me.mnWeinScan.Size = New System.Drawing.Size(221, 22)
        Me.mnWeinScan.Text = "WeinScan"
        'ToolStripSeparator21
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(218, 6)
        'mnScanEinstellungen2
        Me.mnScanEinstellungen2.Name = "mnScanEinstellungen2"
        Me.mnScanEinstellungen2.Size = New System.Drawing.Size(221, 22)
        Me.mnScanEinstellungen2.Text = "Einstellungen"
        'mnSondermethoden
        Me.mnSondermethoden.Name = "mnSondermethoden"
        Me.mnSondermethoden.Size = New System.Drawing.Size(130, 20)
        Me.mnSondermethoden.Text = "Methodendatenbank"
        'mnGrafik
        Me.mnGrafik.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnCopyGraphic, Me.mnSaveGraphic})
        Me.mnGrafik.Name = "mnGrafik"
        Me.mnGrafik.Size = New System.Drawing.Size(50, 20)
        Me.mnGrafik.Text = "Grafik"
        'mnCopyGraphic
        Me.mnCopyGraphic.Name = "mnCopyGraphic"
        Me.mnCopyGraphic.Size = New System.Drawing.Size(161, 22)
        Me.mnCopyGraphic.Text = "mnCopyGraphic"
        'mnSaveGraphic
        Me.mnSaveGraphic.Name = "mnSaveGraphic"
        Me.mnSaveGraphic.Size = New System.Drawing.Size(161, 22)
        Me.mnSaveGraphic.Text = "mnSaveGraphic"
        'mnFenster
        Me.mnFenster.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnFensterÖffnen, Me.mnBerichtOeffnen, Me.ToolStripSeparator19, Me.mnFensterAnordnen, Me.ToolStripSeparator20, Me.mnStandardSize})
        Me.mnFenster.Name = "mnFenster"
        Me.mnFenster.Size = New System.Drawing.Size(57, 20)
        Me.mnFenster.Text = "&Fenster"
        'mnFensterÖffnen
        Me.mnFensterÖffnen.Name = "mnFensterÖffnen"
        Me.mnFensterÖffnen.Size = New System.Drawing.Size(178, 22)
        Me.mnFensterÖffnen.Text = "&Scan Fenster öffnen"
        'mnBerichtOeffnen
        Me.mnBerichtOeffnen.Name = "mnBerichtOeffnen"
        Me.mnBerichtOeffnen.Size = New System.Drawing.Size(178, 22)
        Me.mnBerichtOeffnen.Text = "&Bericht öffnen"
        'ToolStripSeparator19
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(175, 6)
        'mnFensterAnordnen
        Me.mnFensterAnordnen.Name = "mnFensterAnordnen"
        Me.mnFensterAnordnen.Size = New System.Drawing.Size(178, 22)
        Me.mnFensterAnordnen.Text = "Anordnen"
        'ToolStripSeparator20
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(175, 6)
        'mnStandardSize
        Me.mnStandardSize.Name = "mnStandardSize"
        Me.mnStandardSize.Size = New System.Drawing.Size(178, 22)
        Me.mnStandardSize.Text = "Standardgröße"
        'mnInfo
        Me.mnInfo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnInfo2, Me.mnInfoUpdate})
        Me.mnInfo.Name = "mnInfo"
        Me.mnInfo.Size = New System.Drawing.Size(40, 20)
        Me.mnInfo.Text = "Info"
        'mnInfo2
        Me.mnInfo2.Name = "mnInfo2"
        Me.mnInfo2.Size = New System.Drawing.Size(112, 22)
        Me.mnInfo2.Text = "Info"
        'mnInfoUpdate
        Me.mnInfoUpdate.Name = "mnInfoUpdate"
        Me.mnInfoUpdate.Size = New System.Drawing.Size(112, 22)
        Me.mnInfoUpdate.Text = "Update"
        'ToolStrip1
        Me.ToolStrip1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.GripMargin = New System.Windows.Forms.Padding(20, 1, 1, 1)
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(28, 28)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnLesen, Me.btnMessen, Me.btnStatistik, Me.btnSpecial, Me.btnCieLab, Me.btnMultiWL, Me.btnReadFromStick, Me.btnSampleList, Me.btnAutosampler, Me.ToolStripSeparator1, Me.btnScan, Me.btnSave, Me.btnOeffnen, Me.btnDelete, Me.btnDeletePrScan, Me.btnScanSettings, Me.ToolStripSeparator2, Me.btnInfo, Me.btnSettings, Me.btnEnde, Me.ToolStripSeparator3, Me.btnConnect, Me.btnTrennen, Me.btnInternet})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(1)
        Me.ToolStrip1.Size = New System.Drawing.Size(1271, 44)
        Me.ToolStrip1.TabIndex = 10
        Me.ToolStrip1.Text = "ToolStrip1"
        'btnLesen
        Me.btnLesen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLesen.Image = CType(resources.GetObject("btnLesen.Image"), System.Drawing.Image)
        Me.btnLesen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLesen.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnLesen.Name = "btnLesen"
        Me.btnLesen.Size = New System.Drawing.Size(32, 42)
        Me.btnLesen.ToolTipText = "Photometer auslesen"
        'btnMessen
        Me.btnMessen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMessen.Image = CType(resources.GetObject("btnMessen.Image"), System.Drawing.Image)
        Me.btnMessen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMessen.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnMessen.Name = "btnMessen"
        Me.btnMessen.Size = New System.Drawing.Size(32, 42)
        Me.btnMessen.ToolTipText = "Küvette messen"
        'btnStatistik
        Me.btnStatistik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnStatistik.Image = CType(resources.GetObject("btnStatistik.Image"), System.Drawing.Image)
        Me.btnStatistik.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnStatistik.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnStatistik.Name = "btnStatistik"
        Me.btnStatistik.Size = New System.Drawing.Size(32, 42)
        'btnSpecial
        Me.btnSpecial.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSpecial.Image = My.Resources.Resources.specialmethod
        Me.btnSpecial.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSpecial.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnSpecial.Name = "btnSpecial"
        Me.btnSpecial.Size = New System.Drawing.Size(32, 42)
        'btnCieLab
        Me.btnCieLab.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCieLab.Image = My.Resources.Resources.cielab3
        Me.btnCieLab.ImageTransparentColor = System.Drawing.Color.Thistle
        Me.btnCieLab.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnCieLab.Name = "btnCieLab"
        Me.btnCieLab.Size = New System.Drawing.Size(32, 42)
        'btnMultiWL
        Me.btnMultiWL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMultiWL.Image = My.Resources.Resources.multiwl
        Me.btnMultiWL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMultiWL.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnMultiWL.Name = "btnMultiWL"
        Me.btnMultiWL.Size = New System.Drawing.Size(32, 42)
        'btnReadFromStick
        Me.btnReadFromStick.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnReadFromStick.Image = My.Resources.Resources.readfromstick1
        Me.btnReadFromStick.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReadFromStick.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnReadFromStick.Name = "btnReadFromStick"
        Me.btnReadFromStick.Size = New System.Drawing.Size(32, 42)
        'btnSampleList
        Me.btnSampleList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSampleList.Image = My.Resources.Resources.probenliste
        Me.btnSampleList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSampleList.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnSampleList.Name = "btnSampleList"
        Me.btnSampleList.Size = New System.Drawing.Size(32, 42)
        'btnAutosampler
        Me.btnAutosampler.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAutosampler.Image = My.Resources.Resources.probenwechsler1
        Me.btnAutosampler.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAutosampler.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAutosampler.Name = "btnAutosampler"
        Me.btnAutosampler.Size = New System.Drawing.Size(32, 42)
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 42)
        'btnScan
        Me.btnScan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnScan.Image = CType(resources.GetObject("btnScan.Image"), System.Drawing.Image)
        Me.btnScan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnScan.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(32, 42)
        Me.btnScan.ToolTipText = "Scannen"
        'btnSave
        Me.btnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(32, 42)
        Me.btnSave.ToolTipText = "Scan speichern"
        'btnOeffnen
        Me.btnOeffnen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOeffnen.Image = CType(resources.GetObject("btnOeffnen.Image"), System.Drawing.Image)
        Me.btnOeffnen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOeffnen.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnOeffnen.Name = "btnOeffnen"
        Me.btnOeffnen.Size = New System.Drawing.Size(32, 42)
        Me.btnOeffnen.ToolTipText = "Scan öffnen"
        'btnDelete
        Me.btnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(32, 42)
        Me.btnDelete.ToolTipText = "alle Scans löschen"
        'btnDeletePrScan
        Me.btnDeletePrScan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDeletePrScan.Image = CType(resources.GetObject("btnDeletePrScan.Image"), System.Drawing.Image)
        Me.btnDeletePrScan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDeletePrScan.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnDeletePrScan.Name = "btnDeletePrScan"
        Me.btnDeletePrScan.Size = New System.Drawing.Size(32, 42)
        Me.btnDeletePrScan.ToolTipText = "Aktuellen Scan löschen"
        'btnScanSettings
        Me.btnScanSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnScanSettings.Image = My.Resources.Resources.scansettings1
        Me.btnScanSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnScanSettings.Margin = New System.Windows.Forms.Padding(0)
        Me.btnScanSettings.Name = "btnScanSettings"
        Me.btnScanSettings.Size = New System.Drawing.Size(32, 42)
        'ToolStripSeparator2
        Me.ToolStripSeparator2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 42)
        'btnInfo
        Me.btnInfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnInfo.Image = CType(resources.GetObject("btnInfo.Image"), System.Drawing.Image)
        Me.btnInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnInfo.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(32, 42)
        Me.btnInfo.ToolTipText = "Info"
        'btnSettings
        Me.btnSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSettings.Image = CType(resources.GetObject("btnSettings.Image"), System.Drawing.Image)
        Me.btnSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSettings.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(32, 42)
        Me.btnSettings.ToolTipText = "Einstellungen"
        'btnEnde
        Me.btnEnde.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnEnde.Image = My.Resources.Resources.notausgang
        Me.btnEnde.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEnde.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.btnEnde.Name = "btnEnde"
        Me.btnEnde.Size = New System.Drawing.Size(32, 42)
        Me.btnEnde.ToolTipText = "Programm beenden"
        'ToolStripSeparator3
        Me.ToolStripSeparator3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 42)
        'btnConnect
        Me.btnConnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnConnect.Image = CType(resources.GetObject("btnConnect.Image"), System.Drawing.Image)
        Me.btnConnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnConnect.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(32, 42)
        'btnTrennen
        Me.btnTrennen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTrennen.Image = CType(resources.GetObject("btnTrennen.Image"), System.Drawing.Image)
        Me.btnTrennen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTrennen.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnTrennen.Name = "btnTrennen"
        Me.btnTrennen.Size = New System.Drawing.Size(32, 42)
        'btnInternet
        Me.btnInternet.AutoSize = False
        Me.btnInternet.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnInternet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnInternet.Image = CType(resources.GetObject("btnInternet.Image"), System.Drawing.Image)
        Me.btnInternet.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnInternet.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnInternet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnInternet.Margin = New System.Windows.Forms.Padding(0)
        Me.btnInternet.Name = "btnInternet"
        Me.btnInternet.Size = New System.Drawing.Size(150, 42)
        'mnImportOriginals
        Me.mnImportOriginals.Name = "mnImportOriginals"
        Me.mnImportOriginals.Size = New System.Drawing.Size(240, 22)
        Me.mnImportOriginals.Text = "Bulk-Import Originale "
        'frmUVIS
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(1271, 712)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmUVIS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Contoso UV/VIS Software"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
