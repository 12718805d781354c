<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCola_Faktor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCola_Faktor))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkAlleMethoden = New System.Windows.Forms.CheckBox
        Me.chkDoppel = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmdSpeichern = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.chkAlle = New System.Windows.Forms.CheckBox
        Me.cmdLöschen = New System.Windows.Forms.Button
        Me.cmdFaktorMessen = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdNeu = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.lblFaktor = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txt3 = New System.Windows.Forms.TextBox
        Me.txt4 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txt2a = New System.Windows.Forms.TextBox
        Me.txt2b = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lstLOTs = New System.Windows.Forms.ComboBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.chkAlleMethoden)
        Me.GroupBox2.Controls.Add(Me.chkDoppel)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cmdSpeichern)
        Me.GroupBox2.Controls.Add(Me.ProgressBar1)
        Me.GroupBox2.Controls.Add(Me.chkAlle)
        Me.GroupBox2.Controls.Add(Me.cmdLöschen)
        Me.GroupBox2.Controls.Add(Me.cmdFaktorMessen)
        Me.GroupBox2.Controls.Add(Me.cmdSave)
        Me.GroupBox2.Controls.Add(Me.cmdNeu)
        Me.GroupBox2.Controls.Add(Me.cmdPrint)
        Me.GroupBox2.Controls.Add(Me.cmdCopy)
        Me.GroupBox2.Controls.Add(Me.lblFaktor)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txt3)
        Me.GroupBox2.Controls.Add(Me.txt4)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txt2a)
        Me.GroupBox2.Controls.Add(Me.txt2b)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtName)
        Me.GroupBox2.Controls.Add(Me.lstLOTs)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(14, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(537, 252)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Charge / LOT Lösungen"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(513, 102)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(17, 22)
        Me.Label11.TabIndex = 7092
        Me.Label11.Text = "*"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(513, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 22)
        Me.Label10.TabIndex = 7091
        Me.Label10.Text = "*"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(513, 47)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(17, 22)
        Me.Label9.TabIndex = 7090
        Me.Label9.Text = "*"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(513, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 22)
        Me.Label7.TabIndex = 7089
        Me.Label7.Text = "*"
        '
        'chkAlleMethoden
        '
        Me.chkAlleMethoden.AutoSize = True
        Me.chkAlleMethoden.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlleMethoden.ForeColor = System.Drawing.Color.Black
        Me.chkAlleMethoden.Location = New System.Drawing.Point(17, 75)
        Me.chkAlleMethoden.Name = "chkAlleMethoden"
        Me.chkAlleMethoden.Size = New System.Drawing.Size(47, 20)
        Me.chkAlleMethoden.TabIndex = 7088
        Me.chkAlleMethoden.Text = "alle"
        Me.chkAlleMethoden.UseVisualStyleBackColor = True
        '
        'chkDoppel
        '
        Me.chkDoppel.AutoSize = True
        Me.chkDoppel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDoppel.ForeColor = System.Drawing.Color.Black
        Me.chkDoppel.Location = New System.Drawing.Point(21, 179)
        Me.chkDoppel.Name = "chkDoppel"
        Me.chkDoppel.Size = New System.Drawing.Size(138, 20)
        Me.chkDoppel.TabIndex = 7087
        Me.chkDoppel.Text = "Doppelbestimmung"
        Me.chkDoppel.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(316, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(17, 22)
        Me.Label8.TabIndex = 7084
        Me.Label8.Text = "*"
        '
        'cmdSpeichern
        '
        Me.cmdSpeichern.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSpeichern.ForeColor = System.Drawing.Color.Black
        Me.cmdSpeichern.Image = My.Resources.Resources.saveinphotometer
        Me.cmdSpeichern.Location = New System.Drawing.Point(283, 168)
        Me.cmdSpeichern.Name = "cmdSpeichern"
        Me.cmdSpeichern.Size = New System.Drawing.Size(40, 40)
        Me.cmdSpeichern.TabIndex = 560
        Me.cmdSpeichern.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(14, 214)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(493, 23)
        Me.ProgressBar1.TabIndex = 7083
        '
        'chkAlle
        '
        Me.chkAlle.AutoSize = True
        Me.chkAlle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlle.ForeColor = System.Drawing.Color.Black
        Me.chkAlle.Location = New System.Drawing.Point(17, 98)
        Me.chkAlle.Name = "chkAlle"
        Me.chkAlle.Size = New System.Drawing.Size(47, 20)
        Me.chkAlle.TabIndex = 7082
        Me.chkAlle.Text = "alle"
        Me.chkAlle.UseVisualStyleBackColor = True
        '
        'cmdLöschen
        '
        Me.cmdLöschen.Enabled = False
        Me.cmdLöschen.Image = My.Resources.Resources.Muell
        Me.cmdLöschen.Location = New System.Drawing.Point(17, 121)
        Me.cmdLöschen.Name = "cmdLöschen"
        Me.cmdLöschen.Size = New System.Drawing.Size(40, 40)
        Me.cmdLöschen.TabIndex = 500
        Me.cmdLöschen.UseVisualStyleBackColor = True
        '
        'cmdFaktorMessen
        '
        Me.cmdFaktorMessen.Image = My.Resources.Resources.ok
        Me.cmdFaktorMessen.Location = New System.Drawing.Point(283, 121)
        Me.cmdFaktorMessen.Name = "cmdFaktorMessen"
        Me.cmdFaktorMessen.Size = New System.Drawing.Size(40, 40)
        Me.cmdFaktorMessen.TabIndex = 550
        Me.cmdFaktorMessen.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Image = My.Resources.Resources.save
        Me.cmdSave.Location = New System.Drawing.Point(221, 121)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(40, 40)
        Me.cmdSave.TabIndex = 540
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdNeu
        '
        Me.cmdNeu.Image = My.Resources.Resources.newmethod
        Me.cmdNeu.Location = New System.Drawing.Point(175, 121)
        Me.cmdNeu.Name = "cmdNeu"
        Me.cmdNeu.Size = New System.Drawing.Size(40, 40)
        Me.cmdNeu.TabIndex = 530
        Me.cmdNeu.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(73, 121)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 510
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(119, 121)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 520
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'lblFaktor
        '
        Me.lblFaktor.AutoSize = True
        Me.lblFaktor.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFaktor.ForeColor = System.Drawing.Color.Navy
        Me.lblFaktor.Location = New System.Drawing.Point(337, 180)
        Me.lblFaktor.Name = "lblFaktor"
        Me.lblFaktor.Size = New System.Drawing.Size(68, 19)
        Me.lblFaktor.TabIndex = 21
        Me.lblFaktor.Text = "Faktor :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(347, 108)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 16)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "LOT 4 :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(348, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 16)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "LOT 3 :"
        '
        'txt3
        '
        Me.txt3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt3.ForeColor = System.Drawing.Color.Black
        Me.txt3.Location = New System.Drawing.Point(419, 77)
        Me.txt3.Name = "txt3"
        Me.txt3.Size = New System.Drawing.Size(91, 22)
        Me.txt3.TabIndex = 1030
        '
        'txt4
        '
        Me.txt4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt4.ForeColor = System.Drawing.Color.Black
        Me.txt4.Location = New System.Drawing.Point(418, 105)
        Me.txt4.Name = "txt4"
        Me.txt4.Size = New System.Drawing.Size(91, 22)
        Me.txt4.TabIndex = 1050
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(347, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 16)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "LOT 2b :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(347, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 16)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "LOT 2a :"
        '
        'txt2a
        '
        Me.txt2a.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt2a.ForeColor = System.Drawing.Color.Black
        Me.txt2a.Location = New System.Drawing.Point(418, 20)
        Me.txt2a.Name = "txt2a"
        Me.txt2a.Size = New System.Drawing.Size(91, 22)
        Me.txt2a.TabIndex = 1010
        '
        'txt2b
        '
        Me.txt2b.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt2b.ForeColor = System.Drawing.Color.Black
        Me.txt2b.Location = New System.Drawing.Point(418, 49)
        Me.txt2b.Name = "txt2b"
        Me.txt2b.Size = New System.Drawing.Size(91, 22)
        Me.txt2b.TabIndex = 1020
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(14, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Name :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(14, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "alte LOTs :"
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.ForeColor = System.Drawing.Color.Black
        Me.txtName.Location = New System.Drawing.Point(97, 49)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(219, 22)
        Me.txtName.TabIndex = 1000
        '
        'lstLOTs
        '
        Me.lstLOTs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLOTs.ForeColor = System.Drawing.Color.Black
        Me.lstLOTs.FormattingEnabled = True
        Me.lstLOTs.Location = New System.Drawing.Point(97, 19)
        Me.lstLOTs.Name = "lstLOTs"
        Me.lstLOTs.Size = New System.Drawing.Size(219, 24)
        Me.lstLOTs.TabIndex = 8
        '
        'frmCola_Faktor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(564, 282)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximumSize = New System.Drawing.Size(580, 320)
        Me.Name = "frmCola_Faktor"
        Me.ShowIcon = False
        Me.Text = "frmCola_Faktor"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents cmdSpeichern As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents chkAlle As System.Windows.Forms.CheckBox
    Public WithEvents cmdLöschen As System.Windows.Forms.Button
    Public WithEvents cmdFaktorMessen As System.Windows.Forms.Button
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdNeu As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents lblFaktor As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents txt3 As System.Windows.Forms.TextBox
    Public WithEvents txt4 As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents txt2a As System.Windows.Forms.TextBox
    Public WithEvents txt2b As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents lstLOTs As System.Windows.Forms.ComboBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents chkDoppel As System.Windows.Forms.CheckBox
    Public WithEvents chkAlleMethoden As System.Windows.Forms.CheckBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
End Class
