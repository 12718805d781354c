<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBericht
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBericht))
        Me.txtBericht = New System.Windows.Forms.TextBox()
        Me.cmdSaveReport = New System.Windows.Forms.Button()
        Me.cmdDrucken = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DGV1 = New System.Windows.Forms.DataGridView()
        Me.rdbPeaks = New System.Windows.Forms.RadioButton()
        Me.rdbValleys = New System.Windows.Forms.RadioButton()
        Me.cmdUndelete = New System.Windows.Forms.Button()
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtBericht
        '
        Me.txtBericht.Location = New System.Drawing.Point(12, 12)
        Me.txtBericht.Multiline = True
        Me.txtBericht.Name = "txtBericht"
        Me.txtBericht.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBericht.Size = New System.Drawing.Size(555, 448)
        Me.txtBericht.TabIndex = 1030
        '
        'cmdSaveReport
        '
        Me.cmdSaveReport.Image = Global.GARRAVIO.My.Resources.Resources.saveprotokoll
        Me.cmdSaveReport.Location = New System.Drawing.Point(70, 466)
        Me.cmdSaveReport.Name = "cmdSaveReport"
        Me.cmdSaveReport.Size = New System.Drawing.Size(40, 40)
        Me.cmdSaveReport.TabIndex = 1020
        Me.cmdSaveReport.UseVisualStyleBackColor = True
        '
        'cmdDrucken
        '
        Me.cmdDrucken.Image = CType(resources.GetObject("cmdDrucken.Image"), System.Drawing.Image)
        Me.cmdDrucken.Location = New System.Drawing.Point(186, 466)
        Me.cmdDrucken.Name = "cmdDrucken"
        Me.cmdDrucken.Size = New System.Drawing.Size(40, 40)
        Me.cmdDrucken.TabIndex = 1000
        Me.cmdDrucken.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = Global.GARRAVIO.My.Resources.Resources.ende
        Me.cmdOK.Location = New System.Drawing.Point(12, 466)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 1040
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = Global.GARRAVIO.My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(128, 466)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 1010
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'DGV1
        '
        Me.DGV1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV1.Location = New System.Drawing.Point(573, 40)
        Me.DGV1.Name = "DGV1"
        Me.DGV1.Size = New System.Drawing.Size(169, 420)
        Me.DGV1.TabIndex = 1041
        '
        'rdbPeaks
        '
        Me.rdbPeaks.AutoSize = True
        Me.rdbPeaks.Checked = True
        Me.rdbPeaks.Location = New System.Drawing.Point(577, 14)
        Me.rdbPeaks.Name = "rdbPeaks"
        Me.rdbPeaks.Size = New System.Drawing.Size(63, 20)
        Me.rdbPeaks.TabIndex = 1042
        Me.rdbPeaks.TabStop = True
        Me.rdbPeaks.Text = "Peaks"
        Me.rdbPeaks.UseVisualStyleBackColor = True
        '
        'rdbValleys
        '
        Me.rdbValleys.AutoSize = True
        Me.rdbValleys.Location = New System.Drawing.Point(646, 14)
        Me.rdbValleys.Name = "rdbValleys"
        Me.rdbValleys.Size = New System.Drawing.Size(68, 20)
        Me.rdbValleys.TabIndex = 1043
        Me.rdbValleys.Text = "Valleys"
        Me.rdbValleys.UseVisualStyleBackColor = True
        '
        'cmdUndelete
        '
        Me.cmdUndelete.Location = New System.Drawing.Point(573, 467)
        Me.cmdUndelete.Name = "cmdUndelete"
        Me.cmdUndelete.Size = New System.Drawing.Size(169, 25)
        Me.cmdUndelete.TabIndex = 1044
        Me.cmdUndelete.Text = "Wiederherstellen"
        Me.cmdUndelete.UseVisualStyleBackColor = True
        '
        'frmBericht
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(750, 508)
        Me.Controls.Add(Me.cmdUndelete)
        Me.Controls.Add(Me.rdbValleys)
        Me.Controls.Add(Me.rdbPeaks)
        Me.Controls.Add(Me.DGV1)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdSaveReport)
        Me.Controls.Add(Me.cmdDrucken)
        Me.Controls.Add(Me.txtBericht)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBericht"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents txtBericht As System.Windows.Forms.TextBox
    Public WithEvents cmdDrucken As System.Windows.Forms.Button
    Public WithEvents cmdSaveReport As System.Windows.Forms.Button
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents DGV1 As System.Windows.Forms.DataGridView
    Public WithEvents rdbPeaks As System.Windows.Forms.RadioButton
    Public WithEvents rdbValleys As System.Windows.Forms.RadioButton
    Public WithEvents cmdUndelete As System.Windows.Forms.Button
End Class
