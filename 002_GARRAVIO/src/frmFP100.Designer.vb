<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFP100
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. 
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblPumpRunTime = New System.Windows.Forms.Label
        Me.lblDeviceRunTime = New System.Windows.Forms.Label
        Me.lblVoltage = New System.Windows.Forms.Label
        Me.lblIntern = New System.Windows.Forms.Label
        Me.lblExtern = New System.Windows.Forms.Label
        Me.lblRinseTime = New System.Windows.Forms.Label
        Me.lblPumpSpeed = New System.Windows.Forms.Label
        Me.lblInterval = New System.Windows.Forms.Label
        Me.lblLimit = New System.Windows.Forms.Label
        Me.txtRinseTime = New System.Windows.Forms.TextBox
        Me.txtPumpSpeed = New System.Windows.Forms.TextBox
        Me.txtRequestInterval = New System.Windows.Forms.TextBox
        Me.txtRequestLimit = New System.Windows.Forms.TextBox
        Me.txtPumpTime = New System.Windows.Forms.TextBox
        Me.lblPumpTime = New System.Windows.Forms.Label
        Me.cmdStandard = New System.Windows.Forms.Button
        Me.cmdSuchen = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(390, 359)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 3072
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Image = My.Resources.Resources.save
        Me.cmdSave.Location = New System.Drawing.Point(48, 359)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(40, 40)
        Me.cmdSave.TabIndex = 3071
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.lblPumpRunTime)
        Me.GroupBox1.Controls.Add(Me.lblDeviceRunTime)
        Me.GroupBox1.Controls.Add(Me.lblVoltage)
        Me.GroupBox1.Controls.Add(Me.lblIntern)
        Me.GroupBox1.Controls.Add(Me.lblExtern)
        Me.GroupBox1.Controls.Add(Me.lblRinseTime)
        Me.GroupBox1.Controls.Add(Me.lblPumpSpeed)
        Me.GroupBox1.Controls.Add(Me.lblInterval)
        Me.GroupBox1.Controls.Add(Me.lblLimit)
        Me.GroupBox1.Controls.Add(Me.txtRinseTime)
        Me.GroupBox1.Controls.Add(Me.txtPumpSpeed)
        Me.GroupBox1.Controls.Add(Me.txtRequestInterval)
        Me.GroupBox1.Controls.Add(Me.txtRequestLimit)
        Me.GroupBox1.Controls.Add(Me.txtPumpTime)
        Me.GroupBox1.Controls.Add(Me.lblPumpTime)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(442, 330)
        Me.GroupBox1.TabIndex = 3073
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(303, 62)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 16)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "[s]"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(303, 35)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(23, 16)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "[s]"
        '
        'lblPumpRunTime
        '
        Me.lblPumpRunTime.AutoSize = True
        Me.lblPumpRunTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPumpRunTime.ForeColor = System.Drawing.Color.Black
        Me.lblPumpRunTime.Location = New System.Drawing.Point(15, 305)
        Me.lblPumpRunTime.Name = "lblPumpRunTime"
        Me.lblPumpRunTime.Size = New System.Drawing.Size(82, 16)
        Me.lblPumpRunTime.TabIndex = 14
        Me.lblPumpRunTime.Text = "Pump Time :"
        '
        'lblDeviceRunTime
        '
        Me.lblDeviceRunTime.AutoSize = True
        Me.lblDeviceRunTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeviceRunTime.ForeColor = System.Drawing.Color.Black
        Me.lblDeviceRunTime.Location = New System.Drawing.Point(15, 275)
        Me.lblDeviceRunTime.Name = "lblDeviceRunTime"
        Me.lblDeviceRunTime.Size = New System.Drawing.Size(71, 16)
        Me.lblDeviceRunTime.TabIndex = 13
        Me.lblDeviceRunTime.Text = "Run Time :"
        '
        'lblVoltage
        '
        Me.lblVoltage.AutoSize = True
        Me.lblVoltage.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVoltage.ForeColor = System.Drawing.Color.Black
        Me.lblVoltage.Location = New System.Drawing.Point(15, 245)
        Me.lblVoltage.Name = "lblVoltage"
        Me.lblVoltage.Size = New System.Drawing.Size(97, 16)
        Me.lblVoltage.TabIndex = 12
        Me.lblVoltage.Text = "Pump Valtage :"
        '
        'lblIntern
        '
        Me.lblIntern.AutoSize = True
        Me.lblIntern.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIntern.ForeColor = System.Drawing.Color.Black
        Me.lblIntern.Location = New System.Drawing.Point(15, 215)
        Me.lblIntern.Name = "lblIntern"
        Me.lblIntern.Size = New System.Drawing.Size(98, 16)
        Me.lblIntern.TabIndex = 11
        Me.lblIntern.Text = "PS (9V) Intern :"
        '
        'lblExtern
        '
        Me.lblExtern.AutoSize = True
        Me.lblExtern.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExtern.ForeColor = System.Drawing.Color.Black
        Me.lblExtern.Location = New System.Drawing.Point(15, 185)
        Me.lblExtern.Name = "lblExtern"
        Me.lblExtern.Size = New System.Drawing.Size(104, 16)
        Me.lblExtern.TabIndex = 10
        Me.lblExtern.Text = "PS (9V) Extern :"
        '
        'lblRinseTime
        '
        Me.lblRinseTime.AutoSize = True
        Me.lblRinseTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRinseTime.ForeColor = System.Drawing.Color.Black
        Me.lblRinseTime.Location = New System.Drawing.Point(15, 65)
        Me.lblRinseTime.Name = "lblRinseTime"
        Me.lblRinseTime.Size = New System.Drawing.Size(81, 16)
        Me.lblRinseTime.TabIndex = 9
        Me.lblRinseTime.Text = "Rinse Time :"
        '
        'lblPumpSpeed
        '
        Me.lblPumpSpeed.AutoSize = True
        Me.lblPumpSpeed.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPumpSpeed.ForeColor = System.Drawing.Color.Black
        Me.lblPumpSpeed.Location = New System.Drawing.Point(15, 95)
        Me.lblPumpSpeed.Name = "lblPumpSpeed"
        Me.lblPumpSpeed.Size = New System.Drawing.Size(89, 16)
        Me.lblPumpSpeed.TabIndex = 8
        Me.lblPumpSpeed.Text = "Pump speed :"
        '
        'lblInterval
        '
        Me.lblInterval.AutoSize = True
        Me.lblInterval.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInterval.ForeColor = System.Drawing.Color.Black
        Me.lblInterval.Location = New System.Drawing.Point(15, 125)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Size = New System.Drawing.Size(108, 16)
        Me.lblInterval.TabIndex = 7
        Me.lblInterval.Text = "Request Interval :"
        '
        'lblLimit
        '
        Me.lblLimit.AutoSize = True
        Me.lblLimit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLimit.ForeColor = System.Drawing.Color.Black
        Me.lblLimit.Location = New System.Drawing.Point(15, 155)
        Me.lblLimit.Name = "lblLimit"
        Me.lblLimit.Size = New System.Drawing.Size(96, 16)
        Me.lblLimit.TabIndex = 6
        Me.lblLimit.Text = "Request Limit :"
        '
        'txtRinseTime
        '
        Me.txtRinseTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRinseTime.ForeColor = System.Drawing.Color.Black
        Me.txtRinseTime.Location = New System.Drawing.Point(262, 59)
        Me.txtRinseTime.Name = "txtRinseTime"
        Me.txtRinseTime.Size = New System.Drawing.Size(35, 22)
        Me.txtRinseTime.TabIndex = 5
        '
        'txtPumpSpeed
        '
        Me.txtPumpSpeed.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPumpSpeed.ForeColor = System.Drawing.Color.Black
        Me.txtPumpSpeed.Location = New System.Drawing.Point(262, 89)
        Me.txtPumpSpeed.Name = "txtPumpSpeed"
        Me.txtPumpSpeed.Size = New System.Drawing.Size(35, 22)
        Me.txtPumpSpeed.TabIndex = 4
        '
        'txtRequestInterval
        '
        Me.txtRequestInterval.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestInterval.ForeColor = System.Drawing.Color.Black
        Me.txtRequestInterval.Location = New System.Drawing.Point(262, 119)
        Me.txtRequestInterval.Name = "txtRequestInterval"
        Me.txtRequestInterval.Size = New System.Drawing.Size(35, 22)
        Me.txtRequestInterval.TabIndex = 3
        '
        'txtRequestLimit
        '
        Me.txtRequestLimit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestLimit.ForeColor = System.Drawing.Color.Black
        Me.txtRequestLimit.Location = New System.Drawing.Point(262, 149)
        Me.txtRequestLimit.Name = "txtRequestLimit"
        Me.txtRequestLimit.Size = New System.Drawing.Size(35, 22)
        Me.txtRequestLimit.TabIndex = 2
        '
        'txtPumpTime
        '
        Me.txtPumpTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPumpTime.ForeColor = System.Drawing.Color.Black
        Me.txtPumpTime.Location = New System.Drawing.Point(262, 29)
        Me.txtPumpTime.Name = "txtPumpTime"
        Me.txtPumpTime.Size = New System.Drawing.Size(35, 22)
        Me.txtPumpTime.TabIndex = 1
        '
        'lblPumpTime
        '
        Me.lblPumpTime.AutoSize = True
        Me.lblPumpTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPumpTime.ForeColor = System.Drawing.Color.Black
        Me.lblPumpTime.Location = New System.Drawing.Point(15, 35)
        Me.lblPumpTime.Name = "lblPumpTime"
        Me.lblPumpTime.Size = New System.Drawing.Size(82, 16)
        Me.lblPumpTime.TabIndex = 0
        Me.lblPumpTime.Text = "Pump Time :"
        '
        'cmdStandard
        '
        Me.cmdStandard.Location = New System.Drawing.Point(112, 359)
        Me.cmdStandard.Name = "cmdStandard"
        Me.cmdStandard.Size = New System.Drawing.Size(40, 40)
        Me.cmdStandard.TabIndex = 3074
        Me.cmdStandard.Text = "STD"
        Me.cmdStandard.UseVisualStyleBackColor = True
        '
        'cmdSuchen
        '
        Me.cmdSuchen.Image = My.Resources.Resources.lupeohne
        Me.cmdSuchen.Location = New System.Drawing.Point(185, 359)
        Me.cmdSuchen.Name = "cmdSuchen"
        Me.cmdSuchen.Size = New System.Drawing.Size(40, 40)
        Me.cmdSuchen.TabIndex = 3075
        Me.cmdSuchen.UseVisualStyleBackColor = True
        '
        'frmFP100
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 412)
        Me.Controls.Add(Me.cmdSuchen)
        Me.Controls.Add(Me.cmdStandard)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdSave)
        Me.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFP100"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmFP100"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents lblPumpRunTime As System.Windows.Forms.Label
    Public WithEvents lblDeviceRunTime As System.Windows.Forms.Label
    Public WithEvents lblVoltage As System.Windows.Forms.Label
    Public WithEvents lblIntern As System.Windows.Forms.Label
    Public WithEvents lblExtern As System.Windows.Forms.Label
    Public WithEvents lblRinseTime As System.Windows.Forms.Label
    Public WithEvents lblPumpSpeed As System.Windows.Forms.Label
    Public WithEvents lblInterval As System.Windows.Forms.Label
    Public WithEvents lblLimit As System.Windows.Forms.Label
    Public WithEvents txtRinseTime As System.Windows.Forms.TextBox
    Public WithEvents txtPumpSpeed As System.Windows.Forms.TextBox
    Public WithEvents txtRequestInterval As System.Windows.Forms.TextBox
    Public WithEvents txtRequestLimit As System.Windows.Forms.TextBox
    Public WithEvents txtPumpTime As System.Windows.Forms.TextBox
    Public WithEvents lblPumpTime As System.Windows.Forms.Label
    Public WithEvents cmdStandard As System.Windows.Forms.Button
    Public WithEvents cmdSuchen As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
