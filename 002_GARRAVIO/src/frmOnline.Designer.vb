<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOnline
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            CleanUp()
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOnline))
        Me.Grid1 = New System.Windows.Forms.DataGridView
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lstFillUserName = New System.Windows.Forms.ComboBox
        Me.chkAnwender = New System.Windows.Forms.CheckBox
        Me.chkDatum = New System.Windows.Forms.CheckBox
        Me.chkTestnummer = New System.Windows.Forms.CheckBox
        Me.chkProbenort = New System.Windows.Forms.CheckBox
        Me.chkNichtTrennen = New System.Windows.Forms.CheckBox
        Me.chkInverse = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.chkRallavikFormat = New System.Windows.Forms.CheckBox
        Me.chkRallavikOverwrite = New System.Windows.Forms.CheckBox
        Me.chkUseEstimatedValues = New System.Windows.Forms.CheckBox
        Me.cmdLIS = New System.Windows.Forms.Button
        Me.cmdOpenOffice = New System.Windows.Forms.Button
        Me.cmdExcel = New System.Windows.Forms.Button
        Me.cmdXML = New System.Windows.Forms.Button
        Me.cmdText = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.cmdBericht = New System.Windows.Forms.Button
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grid1
        '
        Me.Grid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid1.Location = New System.Drawing.Point(12, 7)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Grid1.Size = New System.Drawing.Size(956, 465)
        Me.Grid1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdAbbrechen)
        Me.GroupBox1.Controls.Add(Me.cmdBeenden)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(9, 478)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(100, 102)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.halt
        Me.cmdAbbrechen.Location = New System.Drawing.Point(54, 19)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 3010
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Image = My.Resources.Resources.ende
        Me.cmdBeenden.Location = New System.Drawing.Point(8, 19)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 3000
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lstFillUserName)
        Me.GroupBox2.Controls.Add(Me.chkAnwender)
        Me.GroupBox2.Controls.Add(Me.chkDatum)
        Me.GroupBox2.Controls.Add(Me.chkTestnummer)
        Me.GroupBox2.Controls.Add(Me.chkProbenort)
        Me.GroupBox2.Controls.Add(Me.chkNichtTrennen)
        Me.GroupBox2.Controls.Add(Me.chkInverse)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(493, 478)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(325, 102)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'lstFillUserName
        '
        Me.lstFillUserName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFillUserName.FormattingEnabled = True
        Me.lstFillUserName.Location = New System.Drawing.Point(163, 66)
        Me.lstFillUserName.Name = "lstFillUserName"
        Me.lstFillUserName.Size = New System.Drawing.Size(141, 24)
        Me.lstFillUserName.TabIndex = 4056
        '
        'chkAnwender
        '
        Me.chkAnwender.AutoSize = True
        Me.chkAnwender.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAnwender.ForeColor = System.Drawing.Color.Black
        Me.chkAnwender.Location = New System.Drawing.Point(163, 20)
        Me.chkAnwender.Name = "chkAnwender"
        Me.chkAnwender.Size = New System.Drawing.Size(101, 17)
        Me.chkAnwender.TabIndex = 4055
        Me.chkAnwender.Text = "nach Anwender"
        Me.chkAnwender.UseVisualStyleBackColor = True
        '
        'chkDatum
        '
        Me.chkDatum.AutoSize = True
        Me.chkDatum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDatum.ForeColor = System.Drawing.Color.Black
        Me.chkDatum.Location = New System.Drawing.Point(16, 80)
        Me.chkDatum.Name = "chkDatum"
        Me.chkDatum.Size = New System.Drawing.Size(84, 17)
        Me.chkDatum.TabIndex = 4054
        Me.chkDatum.Text = "nach Datum"
        Me.chkDatum.UseVisualStyleBackColor = True
        '
        'chkTestnummer
        '
        Me.chkTestnummer.AutoSize = True
        Me.chkTestnummer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTestnummer.ForeColor = System.Drawing.Color.Black
        Me.chkTestnummer.Location = New System.Drawing.Point(16, 60)
        Me.chkTestnummer.Name = "chkTestnummer"
        Me.chkTestnummer.Size = New System.Drawing.Size(111, 17)
        Me.chkTestnummer.TabIndex = 4053
        Me.chkTestnummer.Text = "nach Testnummer"
        Me.chkTestnummer.UseVisualStyleBackColor = True
        '
        'chkProbenort
        '
        Me.chkProbenort.AutoSize = True
        Me.chkProbenort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProbenort.ForeColor = System.Drawing.Color.Black
        Me.chkProbenort.Location = New System.Drawing.Point(16, 40)
        Me.chkProbenort.Name = "chkProbenort"
        Me.chkProbenort.Size = New System.Drawing.Size(99, 17)
        Me.chkProbenort.TabIndex = 4052
        Me.chkProbenort.Text = "nach Probenort"
        Me.chkProbenort.UseVisualStyleBackColor = True
        '
        'chkNichtTrennen
        '
        Me.chkNichtTrennen.AutoSize = True
        Me.chkNichtTrennen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNichtTrennen.ForeColor = System.Drawing.Color.Black
        Me.chkNichtTrennen.Location = New System.Drawing.Point(16, 20)
        Me.chkNichtTrennen.Name = "chkNichtTrennen"
        Me.chkNichtTrennen.Size = New System.Drawing.Size(92, 17)
        Me.chkNichtTrennen.TabIndex = 4051
        Me.chkNichtTrennen.Text = "nicht Trennen"
        Me.chkNichtTrennen.UseVisualStyleBackColor = True
        '
        'chkInverse
        '
        Me.chkInverse.AutoSize = True
        Me.chkInverse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInverse.ForeColor = System.Drawing.Color.Black
        Me.chkInverse.Location = New System.Drawing.Point(163, 40)
        Me.chkInverse.Name = "chkInverse"
        Me.chkInverse.Size = New System.Drawing.Size(61, 17)
        Me.chkInverse.TabIndex = 4050
        Me.chkInverse.Text = "Inverse"
        Me.chkInverse.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkRallavikFormat)
        Me.GroupBox3.Controls.Add(Me.chkRallavikOverwrite)
        Me.GroupBox3.Controls.Add(Me.chkUseEstimatedValues)
        Me.GroupBox3.Controls.Add(Me.cmdLIS)
        Me.GroupBox3.Controls.Add(Me.cmdOpenOffice)
        Me.GroupBox3.Controls.Add(Me.cmdExcel)
        Me.GroupBox3.Controls.Add(Me.cmdXML)
        Me.GroupBox3.Controls.Add(Me.cmdText)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(113, 478)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(293, 102)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "GroupBox3"
        '
        'chkRallavikFormat
        '
        Me.chkRallavikFormat.AutoSize = True
        Me.chkRallavikFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRallavikFormat.ForeColor = System.Drawing.Color.Black
        Me.chkRallavikFormat.Location = New System.Drawing.Point(17, 60)
        Me.chkRallavikFormat.Name = "chkRallavikFormat"
        Me.chkRallavikFormat.Size = New System.Drawing.Size(95, 17)
        Me.chkRallavikFormat.TabIndex = 4057
        Me.chkRallavikFormat.Text = "RALLAVIK XLSX"
        Me.chkRallavikFormat.UseVisualStyleBackColor = True
        '
        'chkRallavikOverwrite
        '
        Me.chkRallavikOverwrite.AutoSize = True
        Me.chkRallavikOverwrite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRallavikOverwrite.ForeColor = System.Drawing.Color.Black
        Me.chkRallavikOverwrite.Location = New System.Drawing.Point(17, 79)
        Me.chkRallavikOverwrite.Name = "chkRallavikOverwrite"
        Me.chkRallavikOverwrite.Size = New System.Drawing.Size(125, 17)
        Me.chkRallavikOverwrite.TabIndex = 4055
        Me.chkRallavikOverwrite.Text = "Werte überschreiben"
        Me.chkRallavikOverwrite.UseVisualStyleBackColor = True
        '
        'chkUseEstimatedValues
        '
        Me.chkUseEstimatedValues.AutoSize = True
        Me.chkUseEstimatedValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseEstimatedValues.ForeColor = System.Drawing.Color.Black
        Me.chkUseEstimatedValues.Location = New System.Drawing.Point(128, 60)
        Me.chkUseEstimatedValues.Name = "chkUseEstimatedValues"
        Me.chkUseEstimatedValues.Size = New System.Drawing.Size(141, 17)
        Me.chkUseEstimatedValues.TabIndex = 4054
        Me.chkUseEstimatedValues.Text = "Schätzwerte verwenden"
        Me.chkUseEstimatedValues.UseVisualStyleBackColor = True
        '
        'cmdLIS
        '
        Me.cmdLIS.Image = My.Resources.Resources.lis
        Me.cmdLIS.Location = New System.Drawing.Point(229, 19)
        Me.cmdLIS.Name = "cmdLIS"
        Me.cmdLIS.Size = New System.Drawing.Size(40, 40)
        Me.cmdLIS.TabIndex = 3060
        Me.cmdLIS.UseVisualStyleBackColor = True
        '
        'cmdOpenOffice
        '
        Me.cmdOpenOffice.Image = My.Resources.Resources.ods
        Me.cmdOpenOffice.Location = New System.Drawing.Point(176, 19)
        Me.cmdOpenOffice.Name = "cmdOpenOffice"
        Me.cmdOpenOffice.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenOffice.TabIndex = 3050
        Me.cmdOpenOffice.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Image = My.Resources.Resources.excel3
        Me.cmdExcel.Location = New System.Drawing.Point(17, 19)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(40, 40)
        Me.cmdExcel.TabIndex = 3020
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'cmdXML
        '
        Me.cmdXML.Image = My.Resources.Resources.xml
        Me.cmdXML.Location = New System.Drawing.Point(70, 19)
        Me.cmdXML.Name = "cmdXML"
        Me.cmdXML.Size = New System.Drawing.Size(40, 40)
        Me.cmdXML.TabIndex = 3030
        Me.cmdXML.UseVisualStyleBackColor = True
        '
        'cmdText
        '
        Me.cmdText.Image = My.Resources.Resources.text
        Me.cmdText.Location = New System.Drawing.Point(123, 19)
        Me.cmdText.Name = "cmdText"
        Me.cmdText.Size = New System.Drawing.Size(40, 40)
        Me.cmdText.TabIndex = 3040
        Me.cmdText.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdDelete)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(824, 478)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(145, 102)
        Me.GroupBox4.TabIndex = 22
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "GroupBox4"
        '
        'cmdDelete
        '
        Me.cmdDelete.Image = My.Resources.Resources.Muell
        Me.cmdDelete.Location = New System.Drawing.Point(41, 19)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(40, 40)
        Me.cmdDelete.TabIndex = 5000
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmdBericht)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox5.Location = New System.Drawing.Point(412, 478)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(76, 102)
        Me.GroupBox5.TabIndex = 23
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Bericht"
        '
        'cmdBericht
        '
        Me.cmdBericht.Image = My.Resources.Resources.bericht
        Me.cmdBericht.Location = New System.Drawing.Point(19, 19)
        Me.cmdBericht.Name = "cmdBericht"
        Me.cmdBericht.Size = New System.Drawing.Size(40, 40)
        Me.cmdBericht.TabIndex = 3012
        Me.cmdBericht.UseVisualStyleBackColor = True
        '
        'frmOnline
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(980, 588)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Grid1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOnline"
        Me.ShowInTaskbar = False
        Me.Text = "frmOnline"
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Grid1 As System.Windows.Forms.DataGridView
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents chkInverse As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents cmdExcel As System.Windows.Forms.Button
    Public WithEvents cmdXML As System.Windows.Forms.Button
    Public WithEvents cmdText As System.Windows.Forms.Button
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdOpenOffice As System.Windows.Forms.Button
    Public WithEvents cmdLIS As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents chkAnwender As System.Windows.Forms.CheckBox
    Public WithEvents chkDatum As System.Windows.Forms.CheckBox
    Public WithEvents chkTestnummer As System.Windows.Forms.CheckBox
    Public WithEvents chkProbenort As System.Windows.Forms.CheckBox
    Public WithEvents chkNichtTrennen As System.Windows.Forms.CheckBox
    Public WithEvents lstFillUserName As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents cmdBericht As System.Windows.Forms.Button
    Public WithEvents chkUseEstimatedValues As System.Windows.Forms.CheckBox
    Public WithEvents chkRallavikOverwrite As System.Windows.Forms.CheckBox
    Public WithEvents chkRallavikFormat As System.Windows.Forms.CheckBox
End Class
