<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEinstellungen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            CleanUP()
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
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lstSprache = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.chkStopStandard = New System.Windows.Forms.CheckBox()
        Me.chkIQK_Anwendungen = New System.Windows.Forms.CheckBox()
        Me.chkGUID_Anwendungen = New System.Windows.Forms.CheckBox()
        Me.chkBio_Anwendungen = New System.Windows.Forms.CheckBox()
        Me.chkSpezialanwendungen = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.lblStatistikPath = New System.Windows.Forms.Label()
        Me.cmdPath9 = New System.Windows.Forms.Button()
        Me.txtStatistikPath = New System.Windows.Forms.TextBox()
        Me.lblMethodpath = New System.Windows.Forms.Label()
        Me.cmdPath8 = New System.Windows.Forms.Button()
        Me.txtMethods = New System.Windows.Forms.TextBox()
        Me.lblDatenbankPfad = New System.Windows.Forms.Label()
        Me.lblBerichtPfad = New System.Windows.Forms.Label()
        Me.lblGrafikPfad = New System.Windows.Forms.Label()
        Me.lblLogoPfad = New System.Windows.Forms.Label()
        Me.lblExportDataPfad = New System.Windows.Forms.Label()
        Me.cmdPath7 = New System.Windows.Forms.Button()
        Me.cmdPath6 = New System.Windows.Forms.Button()
        Me.cmdPath5 = New System.Windows.Forms.Button()
        Me.cmdPath4 = New System.Windows.Forms.Button()
        Me.cmdPath3 = New System.Windows.Forms.Button()
        Me.txtDatenbankPfad = New System.Windows.Forms.TextBox()
        Me.txtBerichtPfad = New System.Windows.Forms.TextBox()
        Me.txtBilderPfad = New System.Windows.Forms.TextBox()
        Me.txtLogoPfad = New System.Windows.Forms.TextBox()
        Me.txtExportDataPfad = New System.Windows.Forms.TextBox()
        Me.lblScanPath = New System.Windows.Forms.Label()
        Me.lblOriginalPath = New System.Windows.Forms.Label()
        Me.cmdPath2 = New System.Windows.Forms.Button()
        Me.txtScanPfad = New System.Windows.Forms.TextBox()
        Me.txtOriginalPfad = New System.Windows.Forms.TextBox()
        Me.cmdPath = New System.Windows.Forms.Button()
        Me.DirectorySearcher1 = New System.DirectoryServices.DirectorySearcher()
        Me.grbSecurity = New System.Windows.Forms.GroupBox()
        Me.chkShowLISMessage = New System.Windows.Forms.CheckBox()
        Me.chkUseGUID = New System.Windows.Forms.CheckBox()
        Me.chkMail = New System.Windows.Forms.CheckBox()
        Me.rbtNormal = New System.Windows.Forms.RadioButton()
        Me.rbtHoch = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.lstNTU = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.chkMeldungZeigen = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkEXCELAuto = New System.Windows.Forms.CheckBox()
        Me.rbtEXCELXML = New System.Windows.Forms.RadioButton()
        Me.rbtExcelXLS = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkOOAuto = New System.Windows.Forms.CheckBox()
        Me.rbtOOXML = New System.Windows.Forms.RadioButton()
        Me.rbtOOods = New System.Windows.Forms.RadioButton()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.grbSecurity.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lstSprache)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(637, 297)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(211, 58)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Vorhandene Sprachen"
        '
        'lstSprache
        '
        Me.lstSprache.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstSprache.FormattingEnabled = True
        Me.lstSprache.Location = New System.Drawing.Point(33, 22)
        Me.lstSprache.Name = "lstSprache"
        Me.lstSprache.Size = New System.Drawing.Size(137, 24)
        Me.lstSprache.TabIndex = 2700
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkStopStandard)
        Me.GroupBox5.Controls.Add(Me.chkIQK_Anwendungen)
        Me.GroupBox5.Controls.Add(Me.chkGUID_Anwendungen)
        Me.GroupBox5.Controls.Add(Me.chkBio_Anwendungen)
        Me.GroupBox5.Controls.Add(Me.chkSpezialanwendungen)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox5.Location = New System.Drawing.Point(13, 297)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(403, 132)
        Me.GroupBox5.TabIndex = 9
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Funktionsumfang"
        '
        'chkStopStandard
        '
        Me.chkStopStandard.AutoSize = True
        Me.chkStopStandard.Checked = True
        Me.chkStopStandard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStopStandard.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStopStandard.ForeColor = System.Drawing.Color.Black
        Me.chkStopStandard.Location = New System.Drawing.Point(36, 106)
        Me.chkStopStandard.Name = "chkStopStandard"
        Me.chkStopStandard.Size = New System.Drawing.Size(348, 20)
        Me.chkStopStandard.TabIndex = 4107
        Me.chkStopStandard.Text = "nach nichtbestandenem Standard _Software.Abbrechen"
        Me.chkStopStandard.UseVisualStyleBackColor = True
        '
        'chkIQK_Anwendungen
        '
        Me.chkIQK_Anwendungen.AutoSize = True
        Me.chkIQK_Anwendungen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIQK_Anwendungen.ForeColor = System.Drawing.Color.Black
        Me.chkIQK_Anwendungen.Location = New System.Drawing.Point(36, 83)
        Me.chkIQK_Anwendungen.Name = "chkIQK_Anwendungen"
        Me.chkIQK_Anwendungen.Size = New System.Drawing.Size(141, 20)
        Me.chkIQK_Anwendungen.TabIndex = 1303
        Me.chkIQK_Anwendungen.Text = "IQK in Menü zeigen"
        Me.chkIQK_Anwendungen.UseVisualStyleBackColor = True
        '
        'chkGUID_Anwendungen
        '
        Me.chkGUID_Anwendungen.AutoSize = True
        Me.chkGUID_Anwendungen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGUID_Anwendungen.ForeColor = System.Drawing.Color.Black
        Me.chkGUID_Anwendungen.Location = New System.Drawing.Point(36, 62)
        Me.chkGUID_Anwendungen.Name = "chkGUID_Anwendungen"
        Me.chkGUID_Anwendungen.Size = New System.Drawing.Size(250, 20)
        Me.chkGUID_Anwendungen.TabIndex = 1302
        Me.chkGUID_Anwendungen.Text = "Signierungsfunktionen in Menü  zeigen"
        Me.chkGUID_Anwendungen.UseVisualStyleBackColor = True
        '
        'chkBio_Anwendungen
        '
        Me.chkBio_Anwendungen.AutoSize = True
        Me.chkBio_Anwendungen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBio_Anwendungen.ForeColor = System.Drawing.Color.Black
        Me.chkBio_Anwendungen.Location = New System.Drawing.Point(36, 40)
        Me.chkBio_Anwendungen.Name = "chkBio_Anwendungen"
        Me.chkBio_Anwendungen.Size = New System.Drawing.Size(227, 20)
        Me.chkBio_Anwendungen.TabIndex = 1301
        Me.chkBio_Anwendungen.Text = "Bioanalytik/Kinetik in Menü zeigen"
        Me.chkBio_Anwendungen.UseVisualStyleBackColor = True
        '
        'chkSpezialanwendungen
        '
        Me.chkSpezialanwendungen.AutoSize = True
        Me.chkSpezialanwendungen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSpezialanwendungen.ForeColor = System.Drawing.Color.Black
        Me.chkSpezialanwendungen.Location = New System.Drawing.Point(36, 19)
        Me.chkSpezialanwendungen.Name = "chkSpezialanwendungen"
        Me.chkSpezialanwendungen.Size = New System.Drawing.Size(241, 20)
        Me.chkSpezialanwendungen.TabIndex = 1300
        Me.chkSpezialanwendungen.Text = "Spezialanwendungen in Menü zeigen"
        Me.chkSpezialanwendungen.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.lblStatistikPath)
        Me.GroupBox8.Controls.Add(Me.cmdPath9)
        Me.GroupBox8.Controls.Add(Me.txtStatistikPath)
        Me.GroupBox8.Controls.Add(Me.lblMethodpath)
        Me.GroupBox8.Controls.Add(Me.cmdPath8)
        Me.GroupBox8.Controls.Add(Me.txtMethods)
        Me.GroupBox8.Controls.Add(Me.lblDatenbankPfad)
        Me.GroupBox8.Controls.Add(Me.lblBerichtPfad)
        Me.GroupBox8.Controls.Add(Me.lblGrafikPfad)
        Me.GroupBox8.Controls.Add(Me.lblLogoPfad)
        Me.GroupBox8.Controls.Add(Me.lblExportDataPfad)
        Me.GroupBox8.Controls.Add(Me.cmdPath7)
        Me.GroupBox8.Controls.Add(Me.cmdPath6)
        Me.GroupBox8.Controls.Add(Me.cmdPath5)
        Me.GroupBox8.Controls.Add(Me.cmdPath4)
        Me.GroupBox8.Controls.Add(Me.cmdPath3)
        Me.GroupBox8.Controls.Add(Me.txtDatenbankPfad)
        Me.GroupBox8.Controls.Add(Me.txtBerichtPfad)
        Me.GroupBox8.Controls.Add(Me.txtBilderPfad)
        Me.GroupBox8.Controls.Add(Me.txtLogoPfad)
        Me.GroupBox8.Controls.Add(Me.txtExportDataPfad)
        Me.GroupBox8.Controls.Add(Me.lblScanPath)
        Me.GroupBox8.Controls.Add(Me.lblOriginalPath)
        Me.GroupBox8.Controls.Add(Me.cmdPath2)
        Me.GroupBox8.Controls.Add(Me.txtScanPfad)
        Me.GroupBox8.Controls.Add(Me.txtOriginalPfad)
        Me.GroupBox8.Controls.Add(Me.cmdPath)
        Me.GroupBox8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox8.Location = New System.Drawing.Point(13, 12)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(892, 282)
        Me.GroupBox8.TabIndex = 12
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "GroupBox8"
        '
        'lblStatistikPath
        '
        Me.lblStatistikPath.AutoSize = True
        Me.lblStatistikPath.Location = New System.Drawing.Point(663, 248)
        Me.lblStatistikPath.Name = "lblStatistikPath"
        Me.lblStatistikPath.Size = New System.Drawing.Size(51, 16)
        Me.lblStatistikPath.TabIndex = 4325
        Me.lblStatistikPath.Text = "Label9"
        '
        'cmdPath9
        '
        Me.cmdPath9.Image = My.Resources.Resources.up
        Me.cmdPath9.Location = New System.Drawing.Point(622, 245)
        Me.cmdPath9.Name = "cmdPath9"
        Me.cmdPath9.Size = New System.Drawing.Size(27, 27)
        Me.cmdPath9.TabIndex = 4324
        Me.cmdPath9.UseVisualStyleBackColor = True
        '
        'txtStatistikPath
        '
        Me.txtStatistikPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatistikPath.Location = New System.Drawing.Point(15, 245)
        Me.txtStatistikPath.Name = "txtStatistikPath"
        Me.txtStatistikPath.Size = New System.Drawing.Size(599, 22)
        Me.txtStatistikPath.TabIndex = 4323
        '
        'lblMethodpath
        '
        Me.lblMethodpath.AutoSize = True
        Me.lblMethodpath.Location = New System.Drawing.Point(663, 220)
        Me.lblMethodpath.Name = "lblMethodpath"
        Me.lblMethodpath.Size = New System.Drawing.Size(51, 16)
        Me.lblMethodpath.TabIndex = 4322
        Me.lblMethodpath.Text = "Label9"
        '
        'cmdPath8
        '
        Me.cmdPath8.Image = My.Resources.Resources.up
        Me.cmdPath8.Location = New System.Drawing.Point(622, 215)
        Me.cmdPath8.Name = "cmdPath8"
        Me.cmdPath8.Size = New System.Drawing.Size(27, 27)
        Me.cmdPath8.TabIndex = 4321
        Me.cmdPath8.UseVisualStyleBackColor = True
        '
        'txtMethods
        '
        Me.txtMethods.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMethods.Location = New System.Drawing.Point(15, 217)
        Me.txtMethods.Name = "txtMethods"
        Me.txtMethods.Size = New System.Drawing.Size(599, 22)
        Me.txtMethods.TabIndex = 4320
        '
        'lblDatenbankPfad
        '
        Me.lblDatenbankPfad.AutoSize = True
        Me.lblDatenbankPfad.Location = New System.Drawing.Point(663, 192)
        Me.lblDatenbankPfad.Name = "lblDatenbankPfad"
        Me.lblDatenbankPfad.Size = New System.Drawing.Size(51, 16)
        Me.lblDatenbankPfad.TabIndex = 4319
        Me.lblDatenbankPfad.Text = "Label9"
        '
        'lblBerichtPfad
        '
        Me.lblBerichtPfad.AutoSize = True
        Me.lblBerichtPfad.Location = New System.Drawing.Point(663, 165)
        Me.lblBerichtPfad.Name = "lblBerichtPfad"
        Me.lblBerichtPfad.Size = New System.Drawing.Size(51, 16)
        Me.lblBerichtPfad.TabIndex = 4318
        Me.lblBerichtPfad.Text = "Label9"
        '
        'lblGrafikPfad
        '
        Me.lblGrafikPfad.AutoSize = True
        Me.lblGrafikPfad.Location = New System.Drawing.Point(663, 137)
        Me.lblGrafikPfad.Name = "lblGrafikPfad"
        Me.lblGrafikPfad.Size = New System.Drawing.Size(51, 16)
        Me.lblGrafikPfad.TabIndex = 4317
        Me.lblGrafikPfad.Text = "Label9"
        '
        'lblLogoPfad
        '
        Me.lblLogoPfad.AutoSize = True
        Me.lblLogoPfad.Location = New System.Drawing.Point(663, 108)
        Me.lblLogoPfad.Name = "lblLogoPfad"
        Me.lblLogoPfad.Size = New System.Drawing.Size(51, 16)
        Me.lblLogoPfad.TabIndex = 4316
        Me.lblLogoPfad.Text = "Label9"
        '
        'lblExportDataPfad
        '
        Me.lblExportDataPfad.AutoSize = True
        Me.lblExportDataPfad.Location = New System.Drawing.Point(663, 80)
        Me.lblExportDataPfad.Name = "lblExportDataPfad"
        Me.lblExportDataPfad.Size = New System.Drawing.Size(51, 16)
        Me.lblExportDataPfad.TabIndex = 4315
        Me.lblExportDataPfad.Text = "Label9"
        '
        'cmdPath7
        '
        Me.cmdPath7.Image = My.Resources.Resources.up
        Me.cmdPath7.Location = New System.Drawing.Point(622, 188)
        Me.cmdPath7.Name = "cmdPath7"
        Me.cmdPath7.Size = New System.Drawing.Size(27, 27)
        Me.cmdPath7.TabIndex = 4314
        Me.cmdPath7.UseVisualStyleBackColor = True
        '
        'cmdPath6
        '
        Me.cmdPath6.Image = My.Resources.Resources.up
        Me.cmdPath6.Location = New System.Drawing.Point(622, 160)
        Me.cmdPath6.Name = "cmdPath6"
        Me.cmdPath6.Size = New System.Drawing.Size(27, 27)
        Me.cmdPath6.TabIndex = 4313
        Me.cmdPath6.UseVisualStyleBackColor = True
        '
        'cmdPath5
        '
        Me.cmdPath5.Image = My.Resources.Resources.up
        Me.cmdPath5.Location = New System.Drawing.Point(622, 132)
        Me.cmdPath5.Name = "cmdPath5"
        Me.cmdPath5.Size = New System.Drawing.Size(27, 27)
        Me.cmdPath5.TabIndex = 4312
        Me.cmdPath5.UseVisualStyleBackColor = True
        '
        'cmdPath4
        '
        Me.cmdPath4.Image = My.Resources.Resources.up
        Me.cmdPath4.Location = New System.Drawing.Point(622, 104)
        Me.cmdPath4.Name = "cmdPath4"
        Me.cmdPath4.Size = New System.Drawing.Size(27, 27)
        Me.cmdPath4.TabIndex = 4311
        Me.cmdPath4.UseVisualStyleBackColor = True
        '
        'cmdPath3
        '
        Me.cmdPath3.Image = My.Resources.Resources.up
        Me.cmdPath3.Location = New System.Drawing.Point(622, 75)
        Me.cmdPath3.Name = "cmdPath3"
        Me.cmdPath3.Size = New System.Drawing.Size(27, 27)
        Me.cmdPath3.TabIndex = 4310
        Me.cmdPath3.UseVisualStyleBackColor = True
        '
        'txtDatenbankPfad
        '
        Me.txtDatenbankPfad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDatenbankPfad.Location = New System.Drawing.Point(15, 189)
        Me.txtDatenbankPfad.Name = "txtDatenbankPfad"
        Me.txtDatenbankPfad.Size = New System.Drawing.Size(599, 22)
        Me.txtDatenbankPfad.TabIndex = 4309
        '
        'txtBerichtPfad
        '
        Me.txtBerichtPfad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBerichtPfad.Location = New System.Drawing.Point(15, 161)
        Me.txtBerichtPfad.Name = "txtBerichtPfad"
        Me.txtBerichtPfad.Size = New System.Drawing.Size(599, 22)
        Me.txtBerichtPfad.TabIndex = 4308
        '
        'txtBilderPfad
        '
        Me.txtBilderPfad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBilderPfad.Location = New System.Drawing.Point(15, 133)
        Me.txtBilderPfad.Name = "txtBilderPfad"
        Me.txtBilderPfad.Size = New System.Drawing.Size(599, 22)
        Me.txtBilderPfad.TabIndex = 4307
        '
        'txtLogoPfad
        '
        Me.txtLogoPfad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogoPfad.Location = New System.Drawing.Point(15, 105)
        Me.txtLogoPfad.Name = "txtLogoPfad"
        Me.txtLogoPfad.Size = New System.Drawing.Size(599, 22)
        Me.txtLogoPfad.TabIndex = 4306
        '
        'txtExportDataPfad
        '
        Me.txtExportDataPfad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExportDataPfad.Location = New System.Drawing.Point(15, 77)
        Me.txtExportDataPfad.Name = "txtExportDataPfad"
        Me.txtExportDataPfad.Size = New System.Drawing.Size(599, 22)
        Me.txtExportDataPfad.TabIndex = 4305
        '
        'lblScanPath
        '
        Me.lblScanPath.AutoSize = True
        Me.lblScanPath.Location = New System.Drawing.Point(663, 52)
        Me.lblScanPath.Name = "lblScanPath"
        Me.lblScanPath.Size = New System.Drawing.Size(51, 16)
        Me.lblScanPath.TabIndex = 4304
        Me.lblScanPath.Text = "Label9"
        '
        'lblOriginalPath
        '
        Me.lblOriginalPath.AutoSize = True
        Me.lblOriginalPath.Location = New System.Drawing.Point(663, 24)
        Me.lblOriginalPath.Name = "lblOriginalPath"
        Me.lblOriginalPath.Size = New System.Drawing.Size(51, 16)
        Me.lblOriginalPath.TabIndex = 4303
        Me.lblOriginalPath.Text = "Label8"
        '
        'cmdPath2
        '
        Me.cmdPath2.Image = My.Resources.Resources.up
        Me.cmdPath2.Location = New System.Drawing.Point(622, 48)
        Me.cmdPath2.Name = "cmdPath2"
        Me.cmdPath2.Size = New System.Drawing.Size(27, 27)
        Me.cmdPath2.TabIndex = 4302
        Me.cmdPath2.UseVisualStyleBackColor = True
        '
        'txtScanPfad
        '
        Me.txtScanPfad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScanPfad.Location = New System.Drawing.Point(15, 49)
        Me.txtScanPfad.Name = "txtScanPfad"
        Me.txtScanPfad.Size = New System.Drawing.Size(599, 22)
        Me.txtScanPfad.TabIndex = 4301
        '
        'txtOriginalPfad
        '
        Me.txtOriginalPfad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOriginalPfad.Location = New System.Drawing.Point(15, 21)
        Me.txtOriginalPfad.Name = "txtOriginalPfad"
        Me.txtOriginalPfad.Size = New System.Drawing.Size(599, 22)
        Me.txtOriginalPfad.TabIndex = 4200
        '
        'cmdPath
        '
        Me.cmdPath.Image = My.Resources.Resources.up
        Me.cmdPath.Location = New System.Drawing.Point(622, 19)
        Me.cmdPath.Name = "cmdPath"
        Me.cmdPath.Size = New System.Drawing.Size(27, 27)
        Me.cmdPath.TabIndex = 4300
        Me.cmdPath.UseVisualStyleBackColor = True
        '
        'DirectorySearcher1
        '
        Me.DirectorySearcher1.ClientTimeout = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerPageTimeLimit = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerTimeLimit = System.TimeSpan.Parse("-00:00:01")
        '
        'grbSecurity
        '
        Me.grbSecurity.Controls.Add(Me.chkShowLISMessage)
        Me.grbSecurity.Controls.Add(Me.chkUseGUID)
        Me.grbSecurity.Controls.Add(Me.chkMail)
        Me.grbSecurity.Controls.Add(Me.rbtNormal)
        Me.grbSecurity.Controls.Add(Me.rbtHoch)
        Me.grbSecurity.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grbSecurity.ForeColor = System.Drawing.Color.Red
        Me.grbSecurity.Location = New System.Drawing.Point(422, 297)
        Me.grbSecurity.Name = "grbSecurity"
        Me.grbSecurity.Size = New System.Drawing.Size(200, 132)
        Me.grbSecurity.TabIndex = 13
        Me.grbSecurity.TabStop = False
        Me.grbSecurity.Text = "Software Sicherheit"
        '
        'chkShowLISMessage
        '
        Me.chkShowLISMessage.AutoSize = True
        Me.chkShowLISMessage.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowLISMessage.ForeColor = System.Drawing.Color.Red
        Me.chkShowLISMessage.Location = New System.Drawing.Point(13, 106)
        Me.chkShowLISMessage.Name = "chkShowLISMessage"
        Me.chkShowLISMessage.Size = New System.Drawing.Size(135, 20)
        Me.chkShowLISMessage.TabIndex = 2701
        Me.chkShowLISMessage.Text = "LIS Antwort zeigen"
        Me.chkShowLISMessage.UseVisualStyleBackColor = True
        '
        'chkUseGUID
        '
        Me.chkUseGUID.AutoSize = True
        Me.chkUseGUID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseGUID.ForeColor = System.Drawing.Color.Red
        Me.chkUseGUID.Location = New System.Drawing.Point(13, 83)
        Me.chkUseGUID.Name = "chkUseGUID"
        Me.chkUseGUID.Size = New System.Drawing.Size(85, 20)
        Me.chkUseGUID.TabIndex = 2700
        Me.chkUseGUID.Text = "Use GUID"
        Me.chkUseGUID.UseVisualStyleBackColor = True
        '
        'chkMail
        '
        Me.chkMail.AutoSize = True
        Me.chkMail.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMail.ForeColor = System.Drawing.Color.Red
        Me.chkMail.Location = New System.Drawing.Point(13, 62)
        Me.chkMail.Name = "chkMail"
        Me.chkMail.Size = New System.Drawing.Size(104, 20)
        Me.chkMail.TabIndex = 2600
        Me.chkMail.Text = "Mail erlauben"
        Me.chkMail.UseVisualStyleBackColor = True
        '
        'rbtNormal
        '
        Me.rbtNormal.AutoSize = True
        Me.rbtNormal.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtNormal.ForeColor = System.Drawing.Color.Green
        Me.rbtNormal.Location = New System.Drawing.Point(13, 39)
        Me.rbtNormal.Name = "rbtNormal"
        Me.rbtNormal.Size = New System.Drawing.Size(65, 20)
        Me.rbtNormal.TabIndex = 2500
        Me.rbtNormal.TabStop = True
        Me.rbtNormal.Text = "normal"
        Me.rbtNormal.UseVisualStyleBackColor = True
        '
        'rbtHoch
        '
        Me.rbtHoch.AutoSize = True
        Me.rbtHoch.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtHoch.ForeColor = System.Drawing.Color.Red
        Me.rbtHoch.Location = New System.Drawing.Point(13, 18)
        Me.rbtHoch.Name = "rbtHoch"
        Me.rbtHoch.Size = New System.Drawing.Size(54, 20)
        Me.rbtHoch.TabIndex = 2400
        Me.rbtHoch.TabStop = True
        Me.rbtHoch.Text = "hoch"
        Me.rbtHoch.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(865, 499)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 4100
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(863, 383)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 4000
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.lstNTU)
        Me.GroupBox10.Controls.Add(Me.Label8)
        Me.GroupBox10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox10.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox10.Location = New System.Drawing.Point(637, 365)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(211, 64)
        Me.GroupBox10.TabIndex = 4102
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "akzeptierte Trübung"
        '
        'lstNTU
        '
        Me.lstNTU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstNTU.FormattingEnabled = True
        Me.lstNTU.Location = New System.Drawing.Point(33, 22)
        Me.lstNTU.Name = "lstNTU"
        Me.lstNTU.Size = New System.Drawing.Size(77, 24)
        Me.lstNTU.TabIndex = 2701
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(140, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(33, 16)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "NTU"
        '
        'chkMeldungZeigen
        '
        Me.chkMeldungZeigen.AutoSize = True
        Me.chkMeldungZeigen.Location = New System.Drawing.Point(426, 539)
        Me.chkMeldungZeigen.Name = "chkMeldungZeigen"
        Me.chkMeldungZeigen.Size = New System.Drawing.Size(94, 20)
        Me.chkMeldungZeigen.TabIndex = 4104
        Me.chkMeldungZeigen.Text = "CheckBox1"
        Me.chkMeldungZeigen.UseVisualStyleBackColor = True
        Me.chkMeldungZeigen.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkEXCELAuto)
        Me.GroupBox1.Controls.Add(Me.rbtEXCELXML)
        Me.GroupBox1.Controls.Add(Me.rbtExcelXLS)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(13, 435)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(403, 98)
        Me.GroupBox1.TabIndex = 4105
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "MS EXCEL"
        '
        'chkEXCELAuto
        '
        Me.chkEXCELAuto.AutoSize = True
        Me.chkEXCELAuto.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEXCELAuto.ForeColor = System.Drawing.Color.Black
        Me.chkEXCELAuto.Location = New System.Drawing.Point(15, 72)
        Me.chkEXCELAuto.Name = "chkEXCELAuto"
        Me.chkEXCELAuto.Size = New System.Drawing.Size(211, 20)
        Me.chkEXCELAuto.TabIndex = 2
        Me.chkEXCELAuto.Text = "MS EXCEL automatisch starten"
        Me.chkEXCELAuto.UseVisualStyleBackColor = True
        '
        'rbtEXCELXML
        '
        Me.rbtEXCELXML.AutoSize = True
        Me.rbtEXCELXML.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtEXCELXML.ForeColor = System.Drawing.Color.Black
        Me.rbtEXCELXML.Location = New System.Drawing.Point(15, 47)
        Me.rbtEXCELXML.Name = "rbtEXCELXML"
        Me.rbtEXCELXML.Size = New System.Drawing.Size(197, 20)
        Me.rbtEXCELXML.TabIndex = 1
        Me.rbtEXCELXML.TabStop = True
        Me.rbtEXCELXML.Text = "MS EXCEL XML-Spreadsheet"
        Me.rbtEXCELXML.UseVisualStyleBackColor = True
        '
        'rbtExcelXLS
        '
        Me.rbtExcelXLS.AutoSize = True
        Me.rbtExcelXLS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtExcelXLS.ForeColor = System.Drawing.Color.Black
        Me.rbtExcelXLS.Location = New System.Drawing.Point(15, 21)
        Me.rbtExcelXLS.Name = "rbtExcelXLS"
        Me.rbtExcelXLS.Size = New System.Drawing.Size(166, 20)
        Me.rbtExcelXLS.TabIndex = 0
        Me.rbtExcelXLS.TabStop = True
        Me.rbtExcelXLS.Text = "MS EXCEL *.xls / *.xlsx"
        Me.rbtExcelXLS.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkOOAuto)
        Me.GroupBox2.Controls.Add(Me.rbtOOXML)
        Me.GroupBox2.Controls.Add(Me.rbtOOods)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(422, 435)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(426, 98)
        Me.GroupBox2.TabIndex = 4106
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'chkOOAuto
        '
        Me.chkOOAuto.AutoSize = True
        Me.chkOOAuto.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOOAuto.ForeColor = System.Drawing.Color.Black
        Me.chkOOAuto.Location = New System.Drawing.Point(18, 72)
        Me.chkOOAuto.Name = "chkOOAuto"
        Me.chkOOAuto.Size = New System.Drawing.Size(159, 20)
        Me.chkOOAuto.TabIndex = 5
        Me.chkOOAuto.Text = "OO atomatisch starten"
        Me.chkOOAuto.UseVisualStyleBackColor = True
        '
        'rbtOOXML
        '
        Me.rbtOOXML.AutoSize = True
        Me.rbtOOXML.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtOOXML.ForeColor = System.Drawing.Color.Black
        Me.rbtOOXML.Location = New System.Drawing.Point(18, 47)
        Me.rbtOOXML.Name = "rbtOOXML"
        Me.rbtOOXML.Size = New System.Drawing.Size(152, 20)
        Me.rbtOOXML.TabIndex = 4
        Me.rbtOOXML.TabStop = True
        Me.rbtOOXML.Text = "OO XML-Spreadsheet"
        Me.rbtOOXML.UseVisualStyleBackColor = True
        '
        'rbtOOods
        '
        Me.rbtOOods.AutoSize = True
        Me.rbtOOods.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtOOods.ForeColor = System.Drawing.Color.Black
        Me.rbtOOods.Location = New System.Drawing.Point(18, 21)
        Me.rbtOOods.Name = "rbtOOods"
        Me.rbtOOods.Size = New System.Drawing.Size(80, 20)
        Me.rbtOOods.TabIndex = 3
        Me.rbtOOods.TabStop = True
        Me.rbtOOods.Text = "OO *.ods"
        Me.rbtOOods.UseVisualStyleBackColor = True
        '
        'frmEinstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(915, 563)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkMeldungZeigen)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.grbSecurity)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEinstellungen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmEinstellungen"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.grbSecurity.ResumeLayout(False)
        Me.grbSecurity.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents lstSprache As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents chkSpezialanwendungen As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Public WithEvents txtOriginalPfad As System.Windows.Forms.TextBox
    Public WithEvents cmdPath As System.Windows.Forms.Button
    Public WithEvents DirectorySearcher1 As System.DirectoryServices.DirectorySearcher
    Public WithEvents grbSecurity As System.Windows.Forms.GroupBox
    Public WithEvents rbtNormal As System.Windows.Forms.RadioButton
    Public WithEvents rbtHoch As System.Windows.Forms.RadioButton
    Public WithEvents chkMail As System.Windows.Forms.CheckBox
    Public WithEvents lblScanPath As System.Windows.Forms.Label
    Public WithEvents lblOriginalPath As System.Windows.Forms.Label
    Public WithEvents cmdPath2 As System.Windows.Forms.Button
    Public WithEvents txtScanPfad As System.Windows.Forms.TextBox
    Public WithEvents chkUseGUID As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lstNTU As System.Windows.Forms.ComboBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Public WithEvents chkIQK_Anwendungen As System.Windows.Forms.CheckBox
    Public WithEvents chkGUID_Anwendungen As System.Windows.Forms.CheckBox
    Public WithEvents chkBio_Anwendungen As System.Windows.Forms.CheckBox
    Public WithEvents txtBerichtPfad As System.Windows.Forms.TextBox
    Public WithEvents txtBilderPfad As System.Windows.Forms.TextBox
    Public WithEvents txtLogoPfad As System.Windows.Forms.TextBox
    Public WithEvents txtExportDataPfad As System.Windows.Forms.TextBox
    Public WithEvents cmdPath7 As System.Windows.Forms.Button
    Public WithEvents cmdPath6 As System.Windows.Forms.Button
    Public WithEvents cmdPath5 As System.Windows.Forms.Button
    Public WithEvents cmdPath4 As System.Windows.Forms.Button
    Public WithEvents cmdPath3 As System.Windows.Forms.Button
    Public WithEvents txtDatenbankPfad As System.Windows.Forms.TextBox
    Public WithEvents lblDatenbankPfad As System.Windows.Forms.Label
    Public WithEvents lblBerichtPfad As System.Windows.Forms.Label
    Public WithEvents lblGrafikPfad As System.Windows.Forms.Label
    Public WithEvents lblLogoPfad As System.Windows.Forms.Label
    Public WithEvents lblExportDataPfad As System.Windows.Forms.Label
    Public WithEvents lblMethodpath As System.Windows.Forms.Label
    Public WithEvents cmdPath8 As System.Windows.Forms.Button
    Public WithEvents txtMethods As System.Windows.Forms.TextBox
    Public WithEvents lblStatistikPath As System.Windows.Forms.Label
    Public WithEvents cmdPath9 As System.Windows.Forms.Button
    Public WithEvents txtStatistikPath As System.Windows.Forms.TextBox
    Public WithEvents chkMeldungZeigen As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents chkEXCELAuto As System.Windows.Forms.CheckBox
    Public WithEvents rbtEXCELXML As System.Windows.Forms.RadioButton
    Public WithEvents rbtExcelXLS As System.Windows.Forms.RadioButton
    Public WithEvents chkOOAuto As System.Windows.Forms.CheckBox
    Public WithEvents rbtOOXML As System.Windows.Forms.RadioButton
    Public WithEvents rbtOOods As System.Windows.Forms.RadioButton
    Public WithEvents chkStopStandard As System.Windows.Forms.CheckBox
    Public WithEvents chkShowLISMessage As System.Windows.Forms.CheckBox
End Class
