<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLOG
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLOG))
        Me.txtLOG = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdError = New System.Windows.Forms.Button
        Me.cmdSYS = New System.Windows.Forms.Button
        Me.cmdEnv = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdMailToMN = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdSuche = New System.Windows.Forms.Button
        Me.txtSuche = New System.Windows.Forms.TextBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.cmdnetCDF = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtLOG
        '
        Me.txtLOG.Location = New System.Drawing.Point(12, 12)
        Me.txtLOG.Multiline = True
        Me.txtLOG.Name = "txtLOG"
        Me.txtLOG.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLOG.Size = New System.Drawing.Size(571, 445)
        Me.txtLOG.TabIndex = 1040
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ende
        Me.cmdOK.Location = New System.Drawing.Point(558, 511)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 1050
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdError
        '
        Me.cmdError.Location = New System.Drawing.Point(14, 511)
        Me.cmdError.Name = "cmdError"
        Me.cmdError.Size = New System.Drawing.Size(70, 40)
        Me.cmdError.TabIndex = 1000
        Me.cmdError.Text = "ERROR"
        Me.cmdError.UseVisualStyleBackColor = True
        '
        'cmdSYS
        '
        Me.cmdSYS.Location = New System.Drawing.Point(103, 511)
        Me.cmdSYS.Name = "cmdSYS"
        Me.cmdSYS.Size = New System.Drawing.Size(70, 40)
        Me.cmdSYS.TabIndex = 1010
        Me.cmdSYS.Text = "SYSTEM"
        Me.cmdSYS.UseVisualStyleBackColor = True
        '
        'cmdEnv
        '
        Me.cmdEnv.Location = New System.Drawing.Point(191, 511)
        Me.cmdEnv.Name = "cmdEnv"
        Me.cmdEnv.Size = New System.Drawing.Size(70, 40)
        Me.cmdEnv.TabIndex = 1020
        Me.cmdEnv.Text = "PC"
        Me.cmdEnv.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(349, 511)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(51, 40)
        Me.cmdCopy.TabIndex = 1030
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdMailToMN
        '
        Me.cmdMailToMN.Image = My.Resources.Resources.mail
        Me.cmdMailToMN.Location = New System.Drawing.Point(474, 511)
        Me.cmdMailToMN.Name = "cmdMailToMN"
        Me.cmdMailToMN.Size = New System.Drawing.Size(40, 40)
        Me.cmdMailToMN.TabIndex = 3001
        Me.cmdMailToMN.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(416, 511)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 3002
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdSuche
        '
        Me.cmdSuche.Image = My.Resources.Resources.lupeohne
        Me.cmdSuche.Location = New System.Drawing.Point(474, 463)
        Me.cmdSuche.Name = "cmdSuche"
        Me.cmdSuche.Size = New System.Drawing.Size(40, 40)
        Me.cmdSuche.TabIndex = 3003
        Me.cmdSuche.UseVisualStyleBackColor = True
        '
        'txtSuche
        '
        Me.txtSuche.Location = New System.Drawing.Point(14, 472)
        Me.txtSuche.Name = "txtSuche"
        Me.txtSuche.Size = New System.Drawing.Size(454, 22)
        Me.txtSuche.TabIndex = 3004
        '
        'Timer1
        '
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(14, 559)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(584, 21)
        Me.ProgressBar1.TabIndex = 3005
        '
        'cmdnetCDF
        '
        Me.cmdnetCDF.Location = New System.Drawing.Point(273, 511)
        Me.cmdnetCDF.Name = "cmdnetCDF"
        Me.cmdnetCDF.Size = New System.Drawing.Size(70, 40)
        Me.cmdnetCDF.TabIndex = 3006
        Me.cmdnetCDF.Text = "netCDF"
        Me.cmdnetCDF.UseVisualStyleBackColor = True
        '
        'frmLOG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(610, 588)
        Me.Controls.Add(Me.cmdnetCDF)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.txtSuche)
        Me.Controls.Add(Me.cmdSuche)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdMailToMN)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdEnv)
        Me.Controls.Add(Me.cmdSYS)
        Me.Controls.Add(Me.cmdError)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtLOG)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLOG"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmLOG"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtLOG As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdError As System.Windows.Forms.Button
    Public WithEvents cmdSYS As System.Windows.Forms.Button
    Public WithEvents cmdEnv As System.Windows.Forms.Button
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdMailToMN As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdSuche As System.Windows.Forms.Button
    Public WithEvents txtSuche As System.Windows.Forms.TextBox
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents cmdnetCDF As System.Windows.Forms.Button
End Class
