<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScanEinstellungen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                CleanUP()
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScanEinstellungen))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkAutoX = New System.Windows.Forms.CheckBox()
        Me.txtIntX = New System.Windows.Forms.TextBox()
        Me.txtEndX = New System.Windows.Forms.TextBox()
        Me.txtStartX = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkAutoY = New System.Windows.Forms.CheckBox()
        Me.txtIntY = New System.Windows.Forms.TextBox()
        Me.txtEndY = New System.Windows.Forms.TextBox()
        Me.txtStartY = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.chkExportAll = New System.Windows.Forms.CheckBox()
        Me.chkDickerZeichnen = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TrackMinWidth = New System.Windows.Forms.TrackBar()
        Me.chkPeakReport = New System.Windows.Forms.CheckBox()
        Me.optUseCursor = New System.Windows.Forms.RadioButton()
        Me.optUseCross = New System.Windows.Forms.RadioButton()
        Me.chkInfo = New System.Windows.Forms.CheckBox()
        Me.cmdColor = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.optExtinktion = New System.Windows.Forms.RadioButton()
        Me.optTransmission = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtScanfarbe = New System.Windows.Forms.TextBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.lstFavoriten = New System.Windows.Forms.ComboBox()
        Me.lblFavoriten = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.TrackMinWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(388, 375)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 4102
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = CType(resources.GetObject("cmdAbbrechen.Image"), System.Drawing.Image)
        Me.cmdAbbrechen.Location = New System.Drawing.Point(326, 375)
        Me.cmdAbbrechen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 4101
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkAutoX)
        Me.GroupBox1.Controls.Add(Me.txtIntX)
        Me.GroupBox1.Controls.Add(Me.txtEndX)
        Me.GroupBox1.Controls.Add(Me.txtStartX)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(6, 9)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(188, 178)
        Me.GroupBox1.TabIndex = 4103
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Skalierung X-Achse"
        '
        'chkAutoX
        '
        Me.chkAutoX.AutoSize = True
        Me.chkAutoX.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoX.ForeColor = System.Drawing.Color.Black
        Me.chkAutoX.Location = New System.Drawing.Point(11, 32)
        Me.chkAutoX.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkAutoX.Name = "chkAutoX"
        Me.chkAutoX.Size = New System.Drawing.Size(52, 20)
        Me.chkAutoX.TabIndex = 4105
        Me.chkAutoX.Text = "auto"
        Me.chkAutoX.UseVisualStyleBackColor = True
        '
        'txtIntX
        '
        Me.txtIntX.Location = New System.Drawing.Point(92, 144)
        Me.txtIntX.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtIntX.Name = "txtIntX"
        Me.txtIntX.Size = New System.Drawing.Size(80, 22)
        Me.txtIntX.TabIndex = 400
        '
        'txtEndX
        '
        Me.txtEndX.Location = New System.Drawing.Point(92, 106)
        Me.txtEndX.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtEndX.Name = "txtEndX"
        Me.txtEndX.Size = New System.Drawing.Size(80, 22)
        Me.txtEndX.TabIndex = 300
        '
        'txtStartX
        '
        Me.txtStartX.Location = New System.Drawing.Point(92, 64)
        Me.txtStartX.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtStartX.Name = "txtStartX"
        Me.txtStartX.Size = New System.Drawing.Size(80, 22)
        Me.txtStartX.TabIndex = 200
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(8, 144)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Schrittweite :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(8, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Endwert :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(8, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Startwert :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkAutoY)
        Me.GroupBox2.Controls.Add(Me.txtIntY)
        Me.GroupBox2.Controls.Add(Me.txtEndY)
        Me.GroupBox2.Controls.Add(Me.txtStartY)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(9, 194)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(185, 215)
        Me.GroupBox2.TabIndex = 4106
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Skalierung Y-Achse"
        '
        'chkAutoY
        '
        Me.chkAutoY.AutoSize = True
        Me.chkAutoY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoY.ForeColor = System.Drawing.Color.Black
        Me.chkAutoY.Location = New System.Drawing.Point(11, 41)
        Me.chkAutoY.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkAutoY.Name = "chkAutoY"
        Me.chkAutoY.Size = New System.Drawing.Size(52, 20)
        Me.chkAutoY.TabIndex = 4106
        Me.chkAutoY.Text = "auto"
        Me.chkAutoY.UseVisualStyleBackColor = True
        '
        'txtIntY
        '
        Me.txtIntY.Location = New System.Drawing.Point(92, 166)
        Me.txtIntY.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtIntY.Name = "txtIntY"
        Me.txtIntY.Size = New System.Drawing.Size(80, 22)
        Me.txtIntY.TabIndex = 800
        '
        'txtEndY
        '
        Me.txtEndY.Location = New System.Drawing.Point(92, 128)
        Me.txtEndY.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtEndY.Name = "txtEndY"
        Me.txtEndY.Size = New System.Drawing.Size(80, 22)
        Me.txtEndY.TabIndex = 700
        '
        'txtStartY
        '
        Me.txtStartY.Location = New System.Drawing.Point(92, 86)
        Me.txtStartY.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtStartY.Name = "txtStartY"
        Me.txtStartY.Size = New System.Drawing.Size(80, 22)
        Me.txtStartY.TabIndex = 600
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(7, 166)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Schrittweite :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(7, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Endwert :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(7, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Startwert :"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkExportAll)
        Me.GroupBox5.Controls.Add(Me.chkDickerZeichnen)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.TrackMinWidth)
        Me.GroupBox5.Controls.Add(Me.chkPeakReport)
        Me.GroupBox5.Controls.Add(Me.optUseCursor)
        Me.GroupBox5.Controls.Add(Me.optUseCross)
        Me.GroupBox5.Controls.Add(Me.chkInfo)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox5.Location = New System.Drawing.Point(205, 9)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(360, 246)
        Me.GroupBox5.TabIndex = 4107
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Allgemeine Einstellungen"
        '
        'chkExportAll
        '
        Me.chkExportAll.AutoSize = True
        Me.chkExportAll.Checked = True
        Me.chkExportAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExportAll.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExportAll.ForeColor = System.Drawing.Color.Black
        Me.chkExportAll.Location = New System.Drawing.Point(20, 130)
        Me.chkExportAll.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkExportAll.Name = "chkExportAll"
        Me.chkExportAll.Size = New System.Drawing.Size(158, 20)
        Me.chkExportAll.TabIndex = 1404
        Me.chkExportAll.Text = "alle Scans Exportieren"
        Me.chkExportAll.UseVisualStyleBackColor = True
        '
        'chkDickerZeichnen
        '
        Me.chkDickerZeichnen.AutoSize = True
        Me.chkDickerZeichnen.Checked = True
        Me.chkDickerZeichnen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDickerZeichnen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDickerZeichnen.ForeColor = System.Drawing.Color.Black
        Me.chkDickerZeichnen.Location = New System.Drawing.Point(20, 108)
        Me.chkDickerZeichnen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkDickerZeichnen.Name = "chkDickerZeichnen"
        Me.chkDickerZeichnen.Size = New System.Drawing.Size(203, 20)
        Me.chkDickerZeichnen.TabIndex = 1403
        Me.chkDickerZeichnen.Text = "Aktuelle Scan dicker zeichnen"
        Me.chkDickerZeichnen.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(17, 174)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 16)
        Me.Label7.TabIndex = 1401
        Me.Label7.Text = "min. Breite (nm)"
        '
        'TrackMinWidth
        '
        Me.TrackMinWidth.LargeChange = 10
        Me.TrackMinWidth.Location = New System.Drawing.Point(13, 198)
        Me.TrackMinWidth.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TrackMinWidth.Maximum = 200
        Me.TrackMinWidth.Minimum = 10
        Me.TrackMinWidth.Name = "TrackMinWidth"
        Me.TrackMinWidth.Size = New System.Drawing.Size(131, 45)
        Me.TrackMinWidth.SmallChange = 5
        Me.TrackMinWidth.TabIndex = 1402
        Me.TrackMinWidth.TickFrequency = 25
        Me.TrackMinWidth.Value = 10
        '
        'chkPeakReport
        '
        Me.chkPeakReport.AutoSize = True
        Me.chkPeakReport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPeakReport.ForeColor = System.Drawing.Color.Black
        Me.chkPeakReport.Location = New System.Drawing.Point(20, 88)
        Me.chkPeakReport.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkPeakReport.Name = "chkPeakReport"
        Me.chkPeakReport.Size = New System.Drawing.Size(141, 20)
        Me.chkPeakReport.TabIndex = 1400
        Me.chkPeakReport.Text = "Peak Report zeigen"
        Me.chkPeakReport.UseVisualStyleBackColor = True
        '
        'optUseCursor
        '
        Me.optUseCursor.AutoSize = True
        Me.optUseCursor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseCursor.ForeColor = System.Drawing.Color.Black
        Me.optUseCursor.Location = New System.Drawing.Point(21, 44)
        Me.optUseCursor.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optUseCursor.Name = "optUseCursor"
        Me.optUseCursor.Size = New System.Drawing.Size(147, 20)
        Me.optUseCursor.TabIndex = 1100
        Me.optUseCursor.Text = "normaler Mauszeiger"
        Me.optUseCursor.UseVisualStyleBackColor = True
        '
        'optUseCross
        '
        Me.optUseCross.AutoSize = True
        Me.optUseCross.Checked = True
        Me.optUseCross.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseCross.ForeColor = System.Drawing.Color.Black
        Me.optUseCross.Location = New System.Drawing.Point(20, 21)
        Me.optUseCross.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optUseCross.Name = "optUseCross"
        Me.optUseCross.Size = New System.Drawing.Size(144, 20)
        Me.optUseCross.TabIndex = 1000
        Me.optUseCross.TabStop = True
        Me.optUseCross.Text = "grosses Fadenkreuz"
        Me.optUseCross.UseVisualStyleBackColor = True
        '
        'chkInfo
        '
        Me.chkInfo.AutoSize = True
        Me.chkInfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInfo.ForeColor = System.Drawing.Color.Black
        Me.chkInfo.Location = New System.Drawing.Point(20, 67)
        Me.chkInfo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkInfo.Name = "chkInfo"
        Me.chkInfo.Size = New System.Drawing.Size(161, 20)
        Me.chkInfo.TabIndex = 1200
        Me.chkInfo.Text = "Mauszeiger beschriften"
        Me.chkInfo.UseVisualStyleBackColor = True
        '
        'cmdColor
        '
        Me.cmdColor.Image = My.Resources.Resources.color2
        Me.cmdColor.Location = New System.Drawing.Point(267, 375)
        Me.cmdColor.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdColor.Name = "cmdColor"
        Me.cmdColor.Size = New System.Drawing.Size(40, 40)
        Me.cmdColor.TabIndex = 4108
        Me.cmdColor.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblFavoriten)
        Me.GroupBox3.Controls.Add(Me.lstFavoriten)
        Me.GroupBox3.Controls.Add(Me.optExtinktion)
        Me.GroupBox3.Controls.Add(Me.optTransmission)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(205, 260)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(360, 106)
        Me.GroupBox3.TabIndex = 4111
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Allgemeine Einstellungen"
        '
        'optExtinktion
        '
        Me.optExtinktion.AutoSize = True
        Me.optExtinktion.Checked = True
        Me.optExtinktion.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExtinktion.ForeColor = System.Drawing.Color.Black
        Me.optExtinktion.Location = New System.Drawing.Point(20, 22)
        Me.optExtinktion.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optExtinktion.Name = "optExtinktion"
        Me.optExtinktion.Size = New System.Drawing.Size(84, 20)
        Me.optExtinktion.TabIndex = 4111
        Me.optExtinktion.TabStop = True
        Me.optExtinktion.Text = "Extinktion"
        Me.optExtinktion.UseVisualStyleBackColor = True
        '
        'optTransmission
        '
        Me.optTransmission.AutoSize = True
        Me.optTransmission.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTransmission.ForeColor = System.Drawing.Color.Black
        Me.optTransmission.Location = New System.Drawing.Point(167, 22)
        Me.optTransmission.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optTransmission.Name = "optTransmission"
        Me.optTransmission.Size = New System.Drawing.Size(103, 20)
        Me.optTransmission.TabIndex = 4112
        Me.optTransmission.Text = "Transmission"
        Me.optTransmission.UseVisualStyleBackColor = True
        '
        'txtScanfarbe
        '
        Me.txtScanfarbe.Location = New System.Drawing.Point(233, 382)
        Me.txtScanfarbe.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtScanfarbe.Name = "txtScanfarbe"
        Me.txtScanfarbe.Size = New System.Drawing.Size(28, 22)
        Me.txtScanfarbe.TabIndex = 4112
        '
        'cmdSave
        '
        Me.cmdSave.Image = My.Resources.Resources.save
        Me.cmdSave.Location = New System.Drawing.Point(456, 375)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(40, 40)
        Me.cmdSave.TabIndex = 4113
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Image = My.Resources.Resources.Muell
        Me.cmdDelete.Location = New System.Drawing.Point(513, 375)
        Me.cmdDelete.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(40, 40)
        Me.cmdDelete.TabIndex = 4114
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'lstFavoriten
        '
        Me.lstFavoriten.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFavoriten.FormattingEnabled = True
        Me.lstFavoriten.Location = New System.Drawing.Point(28, 75)
        Me.lstFavoriten.Name = "lstFavoriten"
        Me.lstFavoriten.Size = New System.Drawing.Size(308, 24)
        Me.lstFavoriten.TabIndex = 4113
        '
        'lblFavoriten
        '
        Me.lblFavoriten.AutoSize = True
        Me.lblFavoriten.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFavoriten.ForeColor = System.Drawing.Color.Black
        Me.lblFavoriten.Location = New System.Drawing.Point(25, 56)
        Me.lblFavoriten.Name = "lblFavoriten"
        Me.lblFavoriten.Size = New System.Drawing.Size(100, 16)
        Me.lblFavoriten.TabIndex = 4114
        Me.lblFavoriten.Text = "Favoriten-Liste :"
        '
        'frmScanEinstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(579, 422)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.txtScanfarbe)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cmdColor)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmScanEinstellungen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmScanEinstellungen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.TrackMinWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents txtIntX As System.Windows.Forms.TextBox
    Public WithEvents txtEndX As System.Windows.Forms.TextBox
    Public WithEvents txtStartX As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents txtIntY As System.Windows.Forms.TextBox
    Public WithEvents txtEndY As System.Windows.Forms.TextBox
    Public WithEvents txtStartY As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents chkAutoX As System.Windows.Forms.CheckBox
    Public WithEvents chkAutoY As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents TrackMinWidth As System.Windows.Forms.TrackBar
    Public WithEvents chkPeakReport As System.Windows.Forms.CheckBox
    Public WithEvents optUseCursor As System.Windows.Forms.RadioButton
    Public WithEvents optUseCross As System.Windows.Forms.RadioButton
    Public WithEvents chkInfo As System.Windows.Forms.CheckBox
    Public WithEvents cmdColor As System.Windows.Forms.Button
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents optExtinktion As System.Windows.Forms.RadioButton
    Public WithEvents optTransmission As System.Windows.Forms.RadioButton
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtScanfarbe As System.Windows.Forms.TextBox
    Public WithEvents chkDickerZeichnen As System.Windows.Forms.CheckBox
    Public WithEvents chkExportAll As System.Windows.Forms.CheckBox
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents lblFavoriten As System.Windows.Forms.Label
    Public WithEvents lstFavoriten As System.Windows.Forms.ComboBox
End Class
