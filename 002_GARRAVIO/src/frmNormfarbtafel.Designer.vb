<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNormfarbtafel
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNormfarbtafel))
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtGY = New System.Windows.Forms.TextBox
        Me.txtX = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtY = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtB = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtA = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtL = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblYNull = New System.Windows.Forms.Label
        Me.lblxNull = New System.Windows.Forms.Label
        Me.lblkyNull = New System.Windows.Forms.Label
        Me.lblLNull = New System.Windows.Forms.Label
        Me.lblaNull = New System.Windows.Forms.Label
        Me.lblbNull = New System.Windows.Forms.Label
        Me.chkPlanck = New System.Windows.Forms.CheckBox
        Me.chkAll = New System.Windows.Forms.CheckBox
        Me.lstSamples = New System.Windows.Forms.ComboBox
        Me.rdbCIE1931 = New System.Windows.Forms.RadioButton
        Me.rdbCIE1976 = New System.Windows.Forms.RadioButton
        Me.lblLightZero = New System.Windows.Forms.Label
        Me.lblRGBZero = New System.Windows.Forms.Label
        Me.lblMeasurePoint = New System.Windows.Forms.Label
        Me.lblReferencePoint = New System.Windows.Forms.Label
        Me.CntrUpDown6 = New GARRAVIO.cntrUpDown
        Me.CntrUpDown5 = New GARRAVIO.cntrUpDown
        Me.CntrUpDown4 = New GARRAVIO.cntrUpDown
        Me.CntrUpDown3 = New GARRAVIO.cntrUpDown
        Me.CntrUpDown2 = New GARRAVIO.cntrUpDown
        Me.CntrUpDown1 = New GARRAVIO.cntrUpDown
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrintDocument1
        '
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(612, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 16)
        Me.Label1.TabIndex = 1262
        Me.Label1.Text = "Y"
        '
        'txtGY
        '
        Me.txtGY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGY.Location = New System.Drawing.Point(646, 22)
        Me.txtGY.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtGY.Name = "txtGY"
        Me.txtGY.Size = New System.Drawing.Size(54, 22)
        Me.txtGY.TabIndex = 1263
        '
        'txtX
        '
        Me.txtX.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtX.Location = New System.Drawing.Point(646, 75)
        Me.txtX.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(54, 22)
        Me.txtX.TabIndex = 1265
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(612, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(15, 16)
        Me.Label2.TabIndex = 1264
        Me.Label2.Text = "x"
        '
        'txtY
        '
        Me.txtY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtY.Location = New System.Drawing.Point(646, 131)
        Me.txtY.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(54, 22)
        Me.txtY.TabIndex = 1267
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(612, 134)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 16)
        Me.Label3.TabIndex = 1266
        Me.Label3.Text = "y"
        '
        'txtB
        '
        Me.txtB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtB.Location = New System.Drawing.Point(646, 305)
        Me.txtB.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtB.Name = "txtB"
        Me.txtB.Size = New System.Drawing.Size(54, 22)
        Me.txtB.TabIndex = 1273
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(612, 309)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(20, 16)
        Me.Label4.TabIndex = 1272
        Me.Label4.Text = "b*"
        '
        'txtA
        '
        Me.txtA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtA.Location = New System.Drawing.Point(646, 251)
        Me.txtA.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtA.Name = "txtA"
        Me.txtA.Size = New System.Drawing.Size(54, 22)
        Me.txtA.TabIndex = 1271
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(612, 255)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(20, 16)
        Me.Label5.TabIndex = 1270
        Me.Label5.Text = "a*"
        '
        'txtL
        '
        Me.txtL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtL.Location = New System.Drawing.Point(646, 195)
        Me.txtL.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtL.Name = "txtL"
        Me.txtL.Size = New System.Drawing.Size(54, 22)
        Me.txtL.TabIndex = 1269
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(612, 198)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(20, 16)
        Me.Label6.TabIndex = 1268
        Me.Label6.Text = "L*"
        '
        'cmdClose
        '
        Me.cmdClose.Image = Global.GARRAVIO.My.Resources.Resources.ende
        Me.cmdClose.Location = New System.Drawing.Point(678, 538)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(40, 40)
        Me.cmdClose.TabIndex = 1261
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(625, 538)
        Me.cmdPrint.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 1260
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 123)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblYNull
        '
        Me.lblYNull.AutoSize = True
        Me.lblYNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYNull.Location = New System.Drawing.Point(646, 47)
        Me.lblYNull.Name = "lblYNull"
        Me.lblYNull.Size = New System.Drawing.Size(15, 16)
        Me.lblYNull.TabIndex = 1287
        Me.lblYNull.Text = "y"
        '
        'lblxNull
        '
        Me.lblxNull.AutoSize = True
        Me.lblxNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblxNull.Location = New System.Drawing.Point(646, 101)
        Me.lblxNull.Name = "lblxNull"
        Me.lblxNull.Size = New System.Drawing.Size(15, 16)
        Me.lblxNull.TabIndex = 1288
        Me.lblxNull.Text = "y"
        '
        'lblkyNull
        '
        Me.lblkyNull.AutoSize = True
        Me.lblkyNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblkyNull.Location = New System.Drawing.Point(646, 158)
        Me.lblkyNull.Name = "lblkyNull"
        Me.lblkyNull.Size = New System.Drawing.Size(15, 16)
        Me.lblkyNull.TabIndex = 1289
        Me.lblkyNull.Text = "y"
        '
        'lblLNull
        '
        Me.lblLNull.AutoSize = True
        Me.lblLNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLNull.Location = New System.Drawing.Point(646, 223)
        Me.lblLNull.Name = "lblLNull"
        Me.lblLNull.Size = New System.Drawing.Size(15, 16)
        Me.lblLNull.TabIndex = 1290
        Me.lblLNull.Text = "y"
        '
        'lblaNull
        '
        Me.lblaNull.AutoSize = True
        Me.lblaNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblaNull.Location = New System.Drawing.Point(646, 277)
        Me.lblaNull.Name = "lblaNull"
        Me.lblaNull.Size = New System.Drawing.Size(15, 16)
        Me.lblaNull.TabIndex = 1291
        Me.lblaNull.Text = "y"
        '
        'lblbNull
        '
        Me.lblbNull.AutoSize = True
        Me.lblbNull.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblbNull.Location = New System.Drawing.Point(646, 334)
        Me.lblbNull.Name = "lblbNull"
        Me.lblbNull.Size = New System.Drawing.Size(15, 16)
        Me.lblbNull.TabIndex = 1292
        Me.lblbNull.Text = "y"
        '
        'chkPlanck
        '
        Me.chkPlanck.AutoSize = True
        Me.chkPlanck.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPlanck.Location = New System.Drawing.Point(610, 421)
        Me.chkPlanck.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkPlanck.Name = "chkPlanck"
        Me.chkPlanck.Size = New System.Drawing.Size(119, 20)
        Me.chkPlanck.TabIndex = 1293
        Me.chkPlanck.Text = "Planckian locus"
        Me.chkPlanck.UseVisualStyleBackColor = True
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAll.Location = New System.Drawing.Point(610, 368)
        Me.chkAll.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(95, 20)
        Me.chkAll.TabIndex = 1294
        Me.chkAll.Text = "all Samples"
        Me.chkAll.UseVisualStyleBackColor = True
        '
        'lstSamples
        '
        Me.lstSamples.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstSamples.FormattingEnabled = True
        Me.lstSamples.Location = New System.Drawing.Point(608, 393)
        Me.lstSamples.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstSamples.Name = "lstSamples"
        Me.lstSamples.Size = New System.Drawing.Size(112, 24)
        Me.lstSamples.TabIndex = 1295
        '
        'rdbCIE1931
        '
        Me.rdbCIE1931.AutoSize = True
        Me.rdbCIE1931.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbCIE1931.Location = New System.Drawing.Point(611, 441)
        Me.rdbCIE1931.Name = "rdbCIE1931"
        Me.rdbCIE1931.Size = New System.Drawing.Size(97, 20)
        Me.rdbCIE1931.TabIndex = 1296
        Me.rdbCIE1931.TabStop = True
        Me.rdbCIE1931.Text = "CIE 1931 xy"
        Me.rdbCIE1931.UseVisualStyleBackColor = True
        '
        'rdbCIE1976
        '
        Me.rdbCIE1976.AutoSize = True
        Me.rdbCIE1976.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbCIE1976.Location = New System.Drawing.Point(611, 461)
        Me.rdbCIE1976.Name = "rdbCIE1976"
        Me.rdbCIE1976.Size = New System.Drawing.Size(110, 20)
        Me.rdbCIE1976.TabIndex = 1297
        Me.rdbCIE1976.TabStop = True
        Me.rdbCIE1976.Text = "CIE 1976 UCS"
        Me.rdbCIE1976.UseVisualStyleBackColor = True
        '
        'lblLightZero
        '
        Me.lblLightZero.AutoSize = True
        Me.lblLightZero.Location = New System.Drawing.Point(22, 584)
        Me.lblLightZero.Name = "lblLightZero"
        Me.lblLightZero.Size = New System.Drawing.Size(40, 16)
        Me.lblLightZero.TabIndex = 1298
        Me.lblLightZero.Text = "Label7"
        '
        'lblRGBZero
        '
        Me.lblRGBZero.AutoSize = True
        Me.lblRGBZero.Location = New System.Drawing.Point(154, 584)
        Me.lblRGBZero.Name = "lblRGBZero"
        Me.lblRGBZero.Size = New System.Drawing.Size(40, 16)
        Me.lblRGBZero.TabIndex = 1299
        Me.lblRGBZero.Text = "Label8"
        '
        'lblMeasurePoint
        '
        Me.lblMeasurePoint.AutoSize = True
        Me.lblMeasurePoint.Location = New System.Drawing.Point(299, 584)
        Me.lblMeasurePoint.Name = "lblMeasurePoint"
        Me.lblMeasurePoint.Size = New System.Drawing.Size(40, 16)
        Me.lblMeasurePoint.TabIndex = 1300
        Me.lblMeasurePoint.Text = "Label9"
        '
        'lblReferencePoint
        '
        Me.lblReferencePoint.AutoSize = True
        Me.lblReferencePoint.Location = New System.Drawing.Point(434, 584)
        Me.lblReferencePoint.Name = "lblReferencePoint"
        Me.lblReferencePoint.Size = New System.Drawing.Size(40, 16)
        Me.lblReferencePoint.TabIndex = 1301
        Me.lblReferencePoint.Text = "Label9"
        '
        'CntrUpDown6
        '
        Me.CntrUpDown6.Location = New System.Drawing.Point(702, 303)
        Me.CntrUpDown6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CntrUpDown6.Name = "CntrUpDown6"
        Me.CntrUpDown6.Size = New System.Drawing.Size(20, 32)
        Me.CntrUpDown6.TabIndex = 1286
        '
        'CntrUpDown5
        '
        Me.CntrUpDown5.Location = New System.Drawing.Point(702, 247)
        Me.CntrUpDown5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CntrUpDown5.Name = "CntrUpDown5"
        Me.CntrUpDown5.Size = New System.Drawing.Size(20, 32)
        Me.CntrUpDown5.TabIndex = 1285
        '
        'CntrUpDown4
        '
        Me.CntrUpDown4.Location = New System.Drawing.Point(702, 192)
        Me.CntrUpDown4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CntrUpDown4.Name = "CntrUpDown4"
        Me.CntrUpDown4.Size = New System.Drawing.Size(20, 32)
        Me.CntrUpDown4.TabIndex = 1284
        '
        'CntrUpDown3
        '
        Me.CntrUpDown3.Location = New System.Drawing.Point(702, 128)
        Me.CntrUpDown3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CntrUpDown3.Name = "CntrUpDown3"
        Me.CntrUpDown3.Size = New System.Drawing.Size(20, 32)
        Me.CntrUpDown3.TabIndex = 1283
        '
        'CntrUpDown2
        '
        Me.CntrUpDown2.Location = New System.Drawing.Point(702, 73)
        Me.CntrUpDown2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CntrUpDown2.Name = "CntrUpDown2"
        Me.CntrUpDown2.Size = New System.Drawing.Size(20, 32)
        Me.CntrUpDown2.TabIndex = 1282
        '
        'CntrUpDown1
        '
        Me.CntrUpDown1.Location = New System.Drawing.Point(702, 20)
        Me.CntrUpDown1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CntrUpDown1.Name = "CntrUpDown1"
        Me.CntrUpDown1.Size = New System.Drawing.Size(20, 32)
        Me.CntrUpDown1.TabIndex = 1281
        '
        'frmNormfarbtafel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(750, 603)
        Me.Controls.Add(Me.lblReferencePoint)
        Me.Controls.Add(Me.lblMeasurePoint)
        Me.Controls.Add(Me.lblRGBZero)
        Me.Controls.Add(Me.lblLightZero)
        Me.Controls.Add(Me.rdbCIE1976)
        Me.Controls.Add(Me.rdbCIE1931)
        Me.Controls.Add(Me.lstSamples)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.chkPlanck)
        Me.Controls.Add(Me.lblbNull)
        Me.Controls.Add(Me.lblaNull)
        Me.Controls.Add(Me.lblLNull)
        Me.Controls.Add(Me.lblkyNull)
        Me.Controls.Add(Me.lblxNull)
        Me.Controls.Add(Me.lblYNull)
        Me.Controls.Add(Me.CntrUpDown6)
        Me.Controls.Add(Me.CntrUpDown5)
        Me.Controls.Add(Me.CntrUpDown4)
        Me.Controls.Add(Me.CntrUpDown3)
        Me.Controls.Add(Me.CntrUpDown2)
        Me.Controls.Add(Me.CntrUpDown1)
        Me.Controls.Add(Me.txtB)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtA)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtL)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtGY)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNormfarbtafel"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "v"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtGY As System.Windows.Forms.TextBox
    Public WithEvents txtX As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtY As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents txtB As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents txtA As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents txtL As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents CntrUpDown1 As GARRAVIO.cntrUpDown
    Public WithEvents CntrUpDown2 As GARRAVIO.cntrUpDown
    Public WithEvents CntrUpDown3 As GARRAVIO.cntrUpDown
    Public WithEvents CntrUpDown4 As GARRAVIO.cntrUpDown
    Public WithEvents CntrUpDown5 As GARRAVIO.cntrUpDown
    Public WithEvents CntrUpDown6 As GARRAVIO.cntrUpDown
    Public WithEvents lblYNull As System.Windows.Forms.Label
    Public WithEvents lblxNull As System.Windows.Forms.Label
    Public WithEvents lblkyNull As System.Windows.Forms.Label
    Public WithEvents lblLNull As System.Windows.Forms.Label
    Public WithEvents lblaNull As System.Windows.Forms.Label
    Public WithEvents lblbNull As System.Windows.Forms.Label
    Public WithEvents chkPlanck As System.Windows.Forms.CheckBox
    Public WithEvents chkAll As System.Windows.Forms.CheckBox
    Public WithEvents lstSamples As System.Windows.Forms.ComboBox
    Friend WithEvents rdbCIE1931 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbCIE1976 As System.Windows.Forms.RadioButton
    Friend WithEvents lblLightZero As System.Windows.Forms.Label
    Friend WithEvents lblRGBZero As System.Windows.Forms.Label
    Friend WithEvents lblMeasurePoint As System.Windows.Forms.Label
    Friend WithEvents lblReferencePoint As System.Windows.Forms.Label
End Class
