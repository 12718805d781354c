<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdressverwaltung
     Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                Cleanup()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdressverwaltung))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Pic = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtImage = New System.Windows.Forms.TextBox()
        Me.chkNoLogo = New System.Windows.Forms.CheckBox()
        Me.cmdOpenImage = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdRepairDatabase = New System.Windows.Forms.Button()
        Me.cmdTestPrint = New System.Windows.Forms.Button()
        Me.txtZ3 = New System.Windows.Forms.TextBox()
        Me.txtZ2 = New System.Windows.Forms.TextBox()
        Me.txtZ1R = New System.Windows.Forms.TextBox()
        Me.cmdBearbeiten = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstZ1L = New System.Windows.Forms.ComboBox()
        Me.cmdNewAddress = New System.Windows.Forms.Button()
        Me.cmdDeleteAddress = New System.Windows.Forms.Button()
        Me.cmdSaveAddress = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.lstLanguage = New System.Windows.Forms.ComboBox()
        Me.chkLeft = New System.Windows.Forms.RadioButton()
        Me.chkCenter = New System.Windows.Forms.RadioButton()
        Me.chkRight = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.lblProzent = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.rbtImgPage = New System.Windows.Forms.RadioButton()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.rbtImgRight = New System.Windows.Forms.RadioButton()
        Me.rbtImgCenter = New System.Windows.Forms.RadioButton()
        Me.rbtImgLeft = New System.Windows.Forms.RadioButton()
        Me.lblPixel = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Pic)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(12, 282)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(533, 255)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Beispiel"
        '
        'Pic
        '
        Me.Pic.BackColor = System.Drawing.Color.White
        Me.Pic.Location = New System.Drawing.Point(5, 19)
        Me.Pic.Name = "Pic"
        Me.Pic.Size = New System.Drawing.Size(522, 230)
        Me.Pic.TabIndex = 0
        Me.Pic.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtImage)
        Me.GroupBox2.Controls.Add(Me.chkNoLogo)
        Me.GroupBox2.Controls.Add(Me.cmdOpenImage)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(12, 203)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(715, 70)
        Me.GroupBox2.TabIndex = 1274
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Logo"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(694, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 19)
        Me.Label5.TabIndex = 3051
        Me.Label5.Text = "*"
        '
        'txtImage
        '
        Me.txtImage.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImage.Location = New System.Drawing.Point(143, 17)
        Me.txtImage.Name = "txtImage"
        Me.txtImage.Size = New System.Drawing.Size(545, 22)
        Me.txtImage.TabIndex = 1290
        '
        'chkNoLogo
        '
        Me.chkNoLogo.AutoSize = True
        Me.chkNoLogo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoLogo.ForeColor = System.Drawing.Color.Black
        Me.chkNoLogo.Location = New System.Drawing.Point(143, 44)
        Me.chkNoLogo.Name = "chkNoLogo"
        Me.chkNoLogo.Size = New System.Drawing.Size(94, 20)
        Me.chkNoLogo.TabIndex = 3050
        Me.chkNoLogo.Text = "CheckBox1"
        Me.chkNoLogo.UseVisualStyleBackColor = True
        '
        'cmdOpenImage
        '
        Me.cmdOpenImage.Image = My.Resources.Resources.oeffnen
        Me.cmdOpenImage.Location = New System.Drawing.Point(61, 12)
        Me.cmdOpenImage.Name = "cmdOpenImage"
        Me.cmdOpenImage.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenImage.TabIndex = 3040
        Me.cmdOpenImage.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdRepairDatabase)
        Me.GroupBox3.Controls.Add(Me.cmdTestPrint)
        Me.GroupBox3.Controls.Add(Me.txtZ3)
        Me.GroupBox3.Controls.Add(Me.txtZ2)
        Me.GroupBox3.Controls.Add(Me.txtZ1R)
        Me.GroupBox3.Controls.Add(Me.cmdBearbeiten)
        Me.GroupBox3.Controls.Add(Me.cmdOK)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.lstZ1L)
        Me.GroupBox3.Controls.Add(Me.cmdNewAddress)
        Me.GroupBox3.Controls.Add(Me.cmdDeleteAddress)
        Me.GroupBox3.Controls.Add(Me.cmdSaveAddress)
        Me.GroupBox3.Controls.Add(Me.cmdClose)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(12, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(715, 190)
        Me.GroupBox3.TabIndex = 1275
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Adresse"
        '
        'cmdRepairDatabase
        '
        Me.cmdRepairDatabase.Image = My.Resources.Resources.werkzeug
        Me.cmdRepairDatabase.Location = New System.Drawing.Point(386, 116)
        Me.cmdRepairDatabase.Name = "cmdRepairDatabase"
        Me.cmdRepairDatabase.Size = New System.Drawing.Size(40, 40)
        Me.cmdRepairDatabase.TabIndex = 3072
        Me.cmdRepairDatabase.UseVisualStyleBackColor = True
        '
        'cmdTestPrint
        '
        Me.cmdTestPrint.Image = My.Resources.Resources.drucker
        Me.cmdTestPrint.Location = New System.Drawing.Point(568, 116)
        Me.cmdTestPrint.Name = "cmdTestPrint"
        Me.cmdTestPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdTestPrint.TabIndex = 3071
        Me.cmdTestPrint.UseVisualStyleBackColor = True
        '
        'txtZ3
        '
        Me.txtZ3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZ3.Location = New System.Drawing.Point(143, 91)
        Me.txtZ3.Name = "txtZ3"
        Me.txtZ3.Size = New System.Drawing.Size(557, 22)
        Me.txtZ3.TabIndex = 3030
        '
        'txtZ2
        '
        Me.txtZ2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZ2.Location = New System.Drawing.Point(143, 66)
        Me.txtZ2.Name = "txtZ2"
        Me.txtZ2.Size = New System.Drawing.Size(557, 22)
        Me.txtZ2.TabIndex = 3020
        '
        'txtZ1R
        '
        Me.txtZ1R.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZ1R.Location = New System.Drawing.Point(143, 41)
        Me.txtZ1R.Name = "txtZ1R"
        Me.txtZ1R.Size = New System.Drawing.Size(557, 22)
        Me.txtZ1R.TabIndex = 3010
        '
        'cmdBearbeiten
        '
        Me.cmdBearbeiten.Image = My.Resources.Resources.korrektur1
        Me.cmdBearbeiten.Location = New System.Drawing.Point(203, 116)
        Me.cmdBearbeiten.Name = "cmdBearbeiten"
        Me.cmdBearbeiten.Size = New System.Drawing.Size(40, 40)
        Me.cmdBearbeiten.TabIndex = 1287
        Me.cmdBearbeiten.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(614, 116)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 3070
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(24, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 16)
        Me.Label4.TabIndex = 1285
        Me.Label4.Text = "Zeile 3"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(24, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 16)
        Me.Label3.TabIndex = 1283
        Me.Label3.Text = "Zeile 2"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(24, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 16)
        Me.Label2.TabIndex = 1281
        Me.Label2.Text = "Zeile 1 rechts"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(24, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 16)
        Me.Label1.TabIndex = 1279
        Me.Label1.Text = "Zeile 1 links"
        '
        'lstZ1L
        '
        Me.lstZ1L.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstZ1L.FormattingEnabled = True
        Me.lstZ1L.Location = New System.Drawing.Point(143, 14)
        Me.lstZ1L.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstZ1L.Name = "lstZ1L"
        Me.lstZ1L.Size = New System.Drawing.Size(557, 24)
        Me.lstZ1L.TabIndex = 3000
        '
        'cmdNewAddress
        '
        Me.cmdNewAddress.Image = My.Resources.Resources.bearbeiten
        Me.cmdNewAddress.Location = New System.Drawing.Point(143, 116)
        Me.cmdNewAddress.Name = "cmdNewAddress"
        Me.cmdNewAddress.Size = New System.Drawing.Size(40, 40)
        Me.cmdNewAddress.TabIndex = 1277
        Me.cmdNewAddress.UseVisualStyleBackColor = True
        '
        'cmdDeleteAddress
        '
        Me.cmdDeleteAddress.Image = My.Resources.Resources.Muell
        Me.cmdDeleteAddress.Location = New System.Drawing.Point(327, 116)
        Me.cmdDeleteAddress.Name = "cmdDeleteAddress"
        Me.cmdDeleteAddress.Size = New System.Drawing.Size(40, 40)
        Me.cmdDeleteAddress.TabIndex = 1276
        Me.cmdDeleteAddress.UseVisualStyleBackColor = True
        '
        'cmdSaveAddress
        '
        Me.cmdSaveAddress.Image = My.Resources.Resources.save
        Me.cmdSaveAddress.Location = New System.Drawing.Point(265, 116)
        Me.cmdSaveAddress.Name = "cmdSaveAddress"
        Me.cmdSaveAddress.Size = New System.Drawing.Size(40, 40)
        Me.cmdSaveAddress.TabIndex = 3060
        Me.cmdSaveAddress.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Image = My.Resources.Resources.ende
        Me.cmdClose.Location = New System.Drawing.Point(660, 116)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(40, 40)
        Me.cmdClose.TabIndex = 1274
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'lstLanguage
        '
        Me.lstLanguage.FormattingEnabled = True
        Me.lstLanguage.Location = New System.Drawing.Point(558, 507)
        Me.lstLanguage.Name = "lstLanguage"
        Me.lstLanguage.Size = New System.Drawing.Size(169, 24)
        Me.lstLanguage.TabIndex = 1276
        '
        'chkLeft
        '
        Me.chkLeft.AutoSize = True
        Me.chkLeft.Location = New System.Drawing.Point(17, 541)
        Me.chkLeft.Name = "chkLeft"
        Me.chkLeft.Size = New System.Drawing.Size(14, 13)
        Me.chkLeft.TabIndex = 1277
        Me.chkLeft.TabStop = True
        Me.chkLeft.UseVisualStyleBackColor = True
        '
        'chkCenter
        '
        Me.chkCenter.AutoSize = True
        Me.chkCenter.Location = New System.Drawing.Point(258, 541)
        Me.chkCenter.Name = "chkCenter"
        Me.chkCenter.Size = New System.Drawing.Size(14, 13)
        Me.chkCenter.TabIndex = 1278
        Me.chkCenter.TabStop = True
        Me.chkCenter.UseVisualStyleBackColor = True
        '
        'chkRight
        '
        Me.chkRight.AutoSize = True
        Me.chkRight.Location = New System.Drawing.Point(525, 541)
        Me.chkRight.Name = "chkRight"
        Me.chkRight.Size = New System.Drawing.Size(14, 13)
        Me.chkRight.TabIndex = 1279
        Me.chkRight.TabStop = True
        Me.chkRight.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TrackBar1)
        Me.GroupBox4.Controls.Add(Me.lblProzent)
        Me.GroupBox4.Controls.Add(Me.PictureBox4)
        Me.GroupBox4.Controls.Add(Me.rbtImgPage)
        Me.GroupBox4.Controls.Add(Me.PictureBox3)
        Me.GroupBox4.Controls.Add(Me.PictureBox2)
        Me.GroupBox4.Controls.Add(Me.PictureBox1)
        Me.GroupBox4.Controls.Add(Me.rbtImgRight)
        Me.GroupBox4.Controls.Add(Me.rbtImgCenter)
        Me.GroupBox4.Controls.Add(Me.rbtImgLeft)
        Me.GroupBox4.Controls.Add(Me.lblPixel)
        Me.GroupBox4.Location = New System.Drawing.Point(558, 282)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(169, 215)
        Me.GroupBox4.TabIndex = 1287
        Me.GroupBox4.TabStop = False
        '
        'TrackBar1
        '
        Me.TrackBar1.LargeChange = 10
        Me.TrackBar1.Location = New System.Drawing.Point(6, 166)
        Me.TrackBar1.Maximum = 100
        Me.TrackBar1.Minimum = 10
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(157, 45)
        Me.TrackBar1.TabIndex = 1298
        Me.TrackBar1.TickFrequency = 10
        Me.TrackBar1.Value = 100
        '
        'lblProzent
        '
        Me.lblProzent.AutoSize = True
        Me.lblProzent.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProzent.Location = New System.Drawing.Point(90, 136)
        Me.lblProzent.Name = "lblProzent"
        Me.lblProzent.Size = New System.Drawing.Size(44, 15)
        Me.lblProzent.TabIndex = 1297
        Me.lblProzent.Text = "Zeile 3"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(29, 126)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(25, 25)
        Me.PictureBox4.TabIndex = 1296
        Me.PictureBox4.TabStop = False
        '
        'rbtImgPage
        '
        Me.rbtImgPage.AutoSize = True
        Me.rbtImgPage.Location = New System.Drawing.Point(9, 129)
        Me.rbtImgPage.Name = "rbtImgPage"
        Me.rbtImgPage.Size = New System.Drawing.Size(14, 13)
        Me.rbtImgPage.TabIndex = 1295
        Me.rbtImgPage.TabStop = True
        Me.rbtImgPage.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(29, 98)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(25, 25)
        Me.PictureBox3.TabIndex = 1294
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(29, 70)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(25, 25)
        Me.PictureBox2.TabIndex = 1293
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(29, 41)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(25, 25)
        Me.PictureBox1.TabIndex = 1292
        Me.PictureBox1.TabStop = False
        '
        'rbtImgRight
        '
        Me.rbtImgRight.AutoSize = True
        Me.rbtImgRight.Location = New System.Drawing.Point(9, 102)
        Me.rbtImgRight.Name = "rbtImgRight"
        Me.rbtImgRight.Size = New System.Drawing.Size(14, 13)
        Me.rbtImgRight.TabIndex = 1290
        Me.rbtImgRight.TabStop = True
        Me.rbtImgRight.UseVisualStyleBackColor = True
        '
        'rbtImgCenter
        '
        Me.rbtImgCenter.AutoSize = True
        Me.rbtImgCenter.Location = New System.Drawing.Point(9, 75)
        Me.rbtImgCenter.Name = "rbtImgCenter"
        Me.rbtImgCenter.Size = New System.Drawing.Size(14, 13)
        Me.rbtImgCenter.TabIndex = 1289
        Me.rbtImgCenter.TabStop = True
        Me.rbtImgCenter.UseVisualStyleBackColor = True
        '
        'rbtImgLeft
        '
        Me.rbtImgLeft.AutoSize = True
        Me.rbtImgLeft.Location = New System.Drawing.Point(9, 47)
        Me.rbtImgLeft.Name = "rbtImgLeft"
        Me.rbtImgLeft.Size = New System.Drawing.Size(14, 13)
        Me.rbtImgLeft.TabIndex = 1288
        Me.rbtImgLeft.TabStop = True
        Me.rbtImgLeft.UseVisualStyleBackColor = True
        '
        'lblPixel
        '
        Me.lblPixel.AutoSize = True
        Me.lblPixel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPixel.Location = New System.Drawing.Point(6, 19)
        Me.lblPixel.Name = "lblPixel"
        Me.lblPixel.Size = New System.Drawing.Size(44, 15)
        Me.lblPixel.TabIndex = 1287
        Me.lblPixel.Text = "Zeile 3"
        '
        'frmAdressverwaltung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(740, 573)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.chkRight)
        Me.Controls.Add(Me.chkCenter)
        Me.Controls.Add(Me.chkLeft)
        Me.Controls.Add(Me.lstLanguage)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdressverwaltung"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmAdressverwaltung"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents cmdOpenImage As System.Windows.Forms.Button
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lstZ1L As System.Windows.Forms.ComboBox
    Public WithEvents cmdNewAddress As System.Windows.Forms.Button
    Public WithEvents cmdDeleteAddress As System.Windows.Forms.Button
    Public WithEvents cmdSaveAddress As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lstLanguage As System.Windows.Forms.ComboBox
    Public WithEvents Pic As System.Windows.Forms.PictureBox
    Public WithEvents chkLeft As System.Windows.Forms.RadioButton
    Public WithEvents chkCenter As System.Windows.Forms.RadioButton
    Public WithEvents chkRight As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents lblPixel As System.Windows.Forms.Label
    Public WithEvents rbtImgRight As System.Windows.Forms.RadioButton
    Public WithEvents rbtImgCenter As System.Windows.Forms.RadioButton
    Public WithEvents rbtImgLeft As System.Windows.Forms.RadioButton
    Public WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Public WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Public WithEvents rbtImgPage As System.Windows.Forms.RadioButton
    Public WithEvents lblProzent As System.Windows.Forms.Label
    Public WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Public WithEvents cmdBearbeiten As System.Windows.Forms.Button
    Public WithEvents chkNoLogo As System.Windows.Forms.CheckBox
    Public WithEvents txtImage As System.Windows.Forms.TextBox
    Public WithEvents txtZ3 As System.Windows.Forms.TextBox
    Public WithEvents txtZ2 As System.Windows.Forms.TextBox
    Public WithEvents txtZ1R As System.Windows.Forms.TextBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdTestPrint As System.Windows.Forms.Button
    Public WithEvents cmdRepairDatabase As System.Windows.Forms.Button
    Public WithEvents Label5 As System.Windows.Forms.Label
End Class
