<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBioScan
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                CleanUp()
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBioScan))
        Me.Grid1 = New System.Windows.Forms.DataGridView()
        Me.cmdNeuLaden = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.lstProbe = New System.Windows.Forms.ComboBox()
        Me.cmdOpenOffice = New System.Windows.Forms.Button()
        Me.cmdExcel = New System.Windows.Forms.Button()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.lstFactor = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkZero320 = New System.Windows.Forms.CheckBox()
        Me.chkRaw = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid1
        '
        Me.Grid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid1.Location = New System.Drawing.Point(12, 75)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.Size = New System.Drawing.Size(880, 321)
        Me.Grid1.TabIndex = 0
        '
        'cmdNeuLaden
        '
        Me.cmdNeuLaden.Image = My.Resources.Resources.arrow_green_left
        Me.cmdNeuLaden.Location = New System.Drawing.Point(456, 13)
        Me.cmdNeuLaden.Name = "cmdNeuLaden"
        Me.cmdNeuLaden.Size = New System.Drawing.Size(40, 40)
        Me.cmdNeuLaden.TabIndex = 1020
        Me.cmdNeuLaden.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(703, 13)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 1050
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(773, 14)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 1060
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(851, 14)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 1070
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'lstProbe
        '
        Me.lstProbe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstProbe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstProbe.FormattingEnabled = True
        Me.lstProbe.Location = New System.Drawing.Point(12, 26)
        Me.lstProbe.Name = "lstProbe"
        Me.lstProbe.Size = New System.Drawing.Size(86, 24)
        Me.lstProbe.TabIndex = 1000
        '
        'cmdOpenOffice
        '
        Me.cmdOpenOffice.Image = My.Resources.Resources.ods
        Me.cmdOpenOffice.Location = New System.Drawing.Point(618, 13)
        Me.cmdOpenOffice.Name = "cmdOpenOffice"
        Me.cmdOpenOffice.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenOffice.TabIndex = 1040
        Me.cmdOpenOffice.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Image = My.Resources.Resources.excel3
        Me.cmdExcel.Location = New System.Drawing.Point(533, 13)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(40, 40)
        Me.cmdExcel.TabIndex = 1030
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'PrintDocument1
        '
        '
        'lstFactor
        '
        Me.lstFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFactor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFactor.FormattingEnabled = True
        Me.lstFactor.Location = New System.Drawing.Point(118, 26)
        Me.lstFactor.Name = "lstFactor"
        Me.lstFactor.Size = New System.Drawing.Size(67, 24)
        Me.lstFactor.TabIndex = 1010
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(12, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 16)
        Me.Label1.TabIndex = 1306
        Me.Label1.Text = "Sample type"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Location = New System.Drawing.Point(116, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 16)
        Me.Label2.TabIndex = 1307
        Me.Label2.Text = "Lid factor"
        '
        'chkZero320
        '
        Me.chkZero320.AutoSize = True
        Me.chkZero320.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkZero320.ForeColor = System.Drawing.Color.Navy
        Me.chkZero320.Location = New System.Drawing.Point(232, 14)
        Me.chkZero320.Name = "chkZero320"
        Me.chkZero320.Size = New System.Drawing.Size(132, 20)
        Me.chkZero320.TabIndex = 1308
        Me.chkZero320.Text = "subtract 320 value"
        Me.chkZero320.UseVisualStyleBackColor = True
        '
        'chkRaw
        '
        Me.chkRaw.AutoSize = True
        Me.chkRaw.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRaw.ForeColor = System.Drawing.Color.Navy
        Me.chkRaw.Location = New System.Drawing.Point(232, 43)
        Me.chkRaw.Name = "chkRaw"
        Me.chkRaw.Size = New System.Drawing.Size(101, 20)
        Me.chkRaw.TabIndex = 1309
        Me.chkRaw.Text = "use raw data"
        Me.chkRaw.UseVisualStyleBackColor = True
        '
        'frmBioScan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(905, 408)
        Me.Controls.Add(Me.chkRaw)
        Me.Controls.Add(Me.chkZero320)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstFactor)
        Me.Controls.Add(Me.cmdOpenOffice)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.lstProbe)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdNeuLaden)
        Me.Controls.Add(Me.Grid1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBioScan"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmBioScan"
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Grid1 As System.Windows.Forms.DataGridView
    Public WithEvents cmdNeuLaden As System.Windows.Forms.Button
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents lstProbe As System.Windows.Forms.ComboBox
    Public WithEvents cmdOpenOffice As System.Windows.Forms.Button
    Public WithEvents cmdExcel As System.Windows.Forms.Button
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Public WithEvents lstFactor As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents chkZero320 As System.Windows.Forms.CheckBox
    Public WithEvents chkRaw As System.Windows.Forms.CheckBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
