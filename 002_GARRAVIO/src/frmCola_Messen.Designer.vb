<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCola_Messen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                Me.CleanUp()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCola_Messen))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkDoppel = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblLOT = New System.Windows.Forms.Label
        Me.lstLOTs = New System.Windows.Forms.ComboBox
        Me.cmdStop = New System.Windows.Forms.Button
        Me.chkUseList = New System.Windows.Forms.CheckBox
        Me.chkNeuNull = New System.Windows.Forms.CheckBox
        Me.cmdProbeMessen = New System.Windows.Forms.Button
        Me.cmdPrint2 = New System.Windows.Forms.Button
        Me.cmdCopy2 = New System.Windows.Forms.Button
        Me.lblMischung = New System.Windows.Forms.Label
        Me.lstMischung = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtBezeichnung = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtEinwaage = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblErgebnis = New System.Windows.Forms.Label
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.chkDoppel)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblLOT)
        Me.GroupBox1.Controls.Add(Me.lstLOTs)
        Me.GroupBox1.Controls.Add(Me.cmdStop)
        Me.GroupBox1.Controls.Add(Me.chkUseList)
        Me.GroupBox1.Controls.Add(Me.chkNeuNull)
        Me.GroupBox1.Controls.Add(Me.cmdProbeMessen)
        Me.GroupBox1.Controls.Add(Me.cmdPrint2)
        Me.GroupBox1.Controls.Add(Me.cmdCopy2)
        Me.GroupBox1.Controls.Add(Me.lblMischung)
        Me.GroupBox1.Controls.Add(Me.lstMischung)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.txtBezeichnung)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtEinwaage)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(11, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(531, 224)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Messung"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(182, 133)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 22)
        Me.Label2.TabIndex = 7087
        Me.Label2.Text = "*"
        '
        'chkDoppel
        '
        Me.chkDoppel.AutoSize = True
        Me.chkDoppel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDoppel.ForeColor = System.Drawing.Color.Black
        Me.chkDoppel.Location = New System.Drawing.Point(284, 139)
        Me.chkDoppel.Name = "chkDoppel"
        Me.chkDoppel.Size = New System.Drawing.Size(138, 20)
        Me.chkDoppel.TabIndex = 7086
        Me.chkDoppel.Text = "Doppelbestimmung"
        Me.chkDoppel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(498, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 22)
        Me.Label1.TabIndex = 7085
        Me.Label1.Text = "*"
        '
        'lblLOT
        '
        Me.lblLOT.AutoSize = True
        Me.lblLOT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLOT.ForeColor = System.Drawing.Color.Black
        Me.lblLOT.Location = New System.Drawing.Point(14, 27)
        Me.lblLOT.Name = "lblLOT"
        Me.lblLOT.Size = New System.Drawing.Size(113, 16)
        Me.lblLOT.TabIndex = 7058
        Me.lblLOT.Text = "LOT des Faktors :"
        '
        'lstLOTs
        '
        Me.lstLOTs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstLOTs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLOTs.ForeColor = System.Drawing.Color.Black
        Me.lstLOTs.FormattingEnabled = True
        Me.lstLOTs.Location = New System.Drawing.Point(147, 21)
        Me.lstLOTs.Name = "lstLOTs"
        Me.lstLOTs.Size = New System.Drawing.Size(354, 24)
        Me.lstLOTs.TabIndex = 7059
        '
        'cmdStop
        '
        Me.cmdStop.Image = My.Resources.Resources.halt1
        Me.cmdStop.Location = New System.Drawing.Point(421, 173)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(40, 40)
        Me.cmdStop.TabIndex = 7057
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'chkUseList
        '
        Me.chkUseList.AutoSize = True
        Me.chkUseList.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseList.ForeColor = System.Drawing.Color.Black
        Me.chkUseList.Location = New System.Drawing.Point(30, 198)
        Me.chkUseList.Name = "chkUseList"
        Me.chkUseList.Size = New System.Drawing.Size(117, 20)
        Me.chkUseList.TabIndex = 7056
        Me.chkUseList.Text = "Use sample list"
        Me.chkUseList.UseVisualStyleBackColor = True
        '
        'chkNeuNull
        '
        Me.chkNeuNull.AutoSize = True
        Me.chkNeuNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNeuNull.ForeColor = System.Drawing.Color.Black
        Me.chkNeuNull.Location = New System.Drawing.Point(30, 173)
        Me.chkNeuNull.Name = "chkNeuNull"
        Me.chkNeuNull.Size = New System.Drawing.Size(134, 20)
        Me.chkNeuNull.TabIndex = 7054
        Me.chkNeuNull.Text = "neu NULL messen"
        Me.chkNeuNull.UseVisualStyleBackColor = True
        '
        'cmdProbeMessen
        '
        Me.cmdProbeMessen.Image = My.Resources.Resources.ok
        Me.cmdProbeMessen.Location = New System.Drawing.Point(467, 173)
        Me.cmdProbeMessen.Name = "cmdProbeMessen"
        Me.cmdProbeMessen.Size = New System.Drawing.Size(40, 40)
        Me.cmdProbeMessen.TabIndex = 3040
        Me.cmdProbeMessen.UseVisualStyleBackColor = True
        '
        'cmdPrint2
        '
        Me.cmdPrint2.Image = CType(resources.GetObject("cmdPrint2.Image"), System.Drawing.Image)
        Me.cmdPrint2.Location = New System.Drawing.Point(284, 173)
        Me.cmdPrint2.Name = "cmdPrint2"
        Me.cmdPrint2.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint2.TabIndex = 3070
        Me.cmdPrint2.UseVisualStyleBackColor = True
        '
        'cmdCopy2
        '
        Me.cmdCopy2.Image = My.Resources.Resources.copy
        Me.cmdCopy2.Location = New System.Drawing.Point(330, 173)
        Me.cmdCopy2.Name = "cmdCopy2"
        Me.cmdCopy2.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy2.TabIndex = 3050
        Me.cmdCopy2.UseVisualStyleBackColor = True
        '
        'lblMischung
        '
        Me.lblMischung.AutoSize = True
        Me.lblMischung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMischung.ForeColor = System.Drawing.Color.Black
        Me.lblMischung.Location = New System.Drawing.Point(14, 105)
        Me.lblMischung.Name = "lblMischung"
        Me.lblMischung.Size = New System.Drawing.Size(46, 16)
        Me.lblMischung.TabIndex = 27
        Me.lblMischung.Text = "Sirup :"
        '
        'lstMischung
        '
        Me.lstMischung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstMischung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstMischung.ForeColor = System.Drawing.Color.Black
        Me.lstMischung.FormattingEnabled = True
        Me.lstMischung.Location = New System.Drawing.Point(147, 97)
        Me.lstMischung.Name = "lstMischung"
        Me.lstMischung.Size = New System.Drawing.Size(354, 24)
        Me.lstMischung.TabIndex = 3010
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(172, 139)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(15, 16)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "g"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(14, 62)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(81, 16)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "Probe/Bez. :"
        '
        'txtBezeichnung
        '
        Me.txtBezeichnung.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBezeichnung.ForeColor = System.Drawing.Color.Black
        Me.txtBezeichnung.Location = New System.Drawing.Point(95, 59)
        Me.txtBezeichnung.Name = "txtBezeichnung"
        Me.txtBezeichnung.Size = New System.Drawing.Size(406, 22)
        Me.txtBezeichnung.TabIndex = 3000
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(15, 139)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Einwaage :"
        '
        'txtEinwaage
        '
        Me.txtEinwaage.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEinwaage.ForeColor = System.Drawing.Color.Black
        Me.txtEinwaage.Location = New System.Drawing.Point(101, 136)
        Me.txtEinwaage.Name = "txtEinwaage"
        Me.txtEinwaage.Size = New System.Drawing.Size(58, 22)
        Me.txtEinwaage.TabIndex = 3020
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblErgebnis)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(55, 266)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(487, 58)
        Me.GroupBox3.TabIndex = 4004
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Ergebnis"
        '
        'lblErgebnis
        '
        Me.lblErgebnis.AutoSize = True
        Me.lblErgebnis.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErgebnis.Location = New System.Drawing.Point(20, 28)
        Me.lblErgebnis.Name = "lblErgebnis"
        Me.lblErgebnis.Size = New System.Drawing.Size(72, 22)
        Me.lblErgebnis.TabIndex = 0
        Me.lblErgebnis.Text = "Label9"
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(9, 276)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 4003
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 242)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(530, 18)
        Me.ProgressBar1.TabIndex = 4005
        '
        'frmCola_Messen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 342)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximumSize = New System.Drawing.Size(570, 380)
        Me.Name = "frmCola_Messen"
        Me.ShowIcon = False
        Me.Text = "frmCola_Messen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdStop As System.Windows.Forms.Button
    Public WithEvents chkUseList As System.Windows.Forms.CheckBox
    Public WithEvents chkNeuNull As System.Windows.Forms.CheckBox
    Public WithEvents cmdProbeMessen As System.Windows.Forms.Button
    Public WithEvents cmdPrint2 As System.Windows.Forms.Button
    Public WithEvents cmdCopy2 As System.Windows.Forms.Button
    Public WithEvents lblMischung As System.Windows.Forms.Label
    Public WithEvents lstMischung As System.Windows.Forms.ComboBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents txtBezeichnung As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents txtEinwaage As System.Windows.Forms.TextBox
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents lblErgebnis As System.Windows.Forms.Label
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents lblLOT As System.Windows.Forms.Label
    Public WithEvents lstLOTs As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents chkDoppel As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
End Class
