#Region "Namensraum"
#End Region
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFarbrechner
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.sbGZ = New System.Windows.Forms.TrackBar
        Me.sbGY = New System.Windows.Forms.TrackBar
        Me.sbGX = New System.Windows.Forms.TrackBar
        Me.txtGZ = New System.Windows.Forms.TextBox
        Me.txtGY = New System.Windows.Forms.TextBox
        Me.txtGX = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.sbkz = New System.Windows.Forms.TrackBar
        Me.sbky = New System.Windows.Forms.TrackBar
        Me.sbkx = New System.Windows.Forms.TrackBar
        Me.txtkz = New System.Windows.Forms.TextBox
        Me.txtky = New System.Windows.Forms.TextBox
        Me.txtkx = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.sbbs = New System.Windows.Forms.TrackBar
        Me.sbas = New System.Windows.Forms.TrackBar
        Me.sbL1 = New System.Windows.Forms.TrackBar
        Me.txtbs = New System.Windows.Forms.TextBox
        Me.txtas = New System.Windows.Forms.TextBox
        Me.txtL1 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.sbvs = New System.Windows.Forms.TrackBar
        Me.sbus = New System.Windows.Forms.TrackBar
        Me.sbL2 = New System.Windows.Forms.TrackBar
        Me.txtvs = New System.Windows.Forms.TextBox
        Me.txtus = New System.Windows.Forms.TextBox
        Me.txtL2 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.sbB = New System.Windows.Forms.TrackBar
        Me.sbG = New System.Windows.Forms.TrackBar
        Me.sbR = New System.Windows.Forms.TrackBar
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.txtB = New System.Windows.Forms.TextBox
        Me.txtG = New System.Windows.Forms.TextBox
        Me.txtR = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.sbK = New System.Windows.Forms.TrackBar
        Me.sbY = New System.Windows.Forms.TrackBar
        Me.sbM = New System.Windows.Forms.TrackBar
        Me.sbC = New System.Windows.Forms.TrackBar
        Me.txtK = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtY = New System.Windows.Forms.TextBox
        Me.txtM = New System.Windows.Forms.TextBox
        Me.txtC = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.sbGZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbGY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbGX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.sbkz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbky, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbkx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.sbbs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbL1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.sbvs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbL2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.sbB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.sbK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.sbGZ)
        Me.GroupBox1.Controls.Add(Me.sbGY)
        Me.GroupBox1.Controls.Add(Me.sbGX)
        Me.GroupBox1.Controls.Add(Me.txtGZ)
        Me.GroupBox1.Controls.Add(Me.txtGY)
        Me.GroupBox1.Controls.Add(Me.txtGX)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(12, 287)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(182, 259)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "XYZ"
        '
        'sbGZ
        '
        Me.sbGZ.Location = New System.Drawing.Point(117, 38)
        Me.sbGZ.Maximum = 120
        Me.sbGZ.Name = "sbGZ"
        Me.sbGZ.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbGZ.Size = New System.Drawing.Size(45, 185)
        Me.sbGZ.TabIndex = 29
        Me.sbGZ.TickFrequency = 100
        '
        'sbGY
        '
        Me.sbGY.Location = New System.Drawing.Point(57, 38)
        Me.sbGY.Maximum = 120
        Me.sbGY.Name = "sbGY"
        Me.sbGY.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbGY.Size = New System.Drawing.Size(45, 185)
        Me.sbGY.TabIndex = 28
        Me.sbGY.TickFrequency = 100
        '
        'sbGX
        '
        Me.sbGX.Location = New System.Drawing.Point(6, 38)
        Me.sbGX.Maximum = 120
        Me.sbGX.Name = "sbGX"
        Me.sbGX.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbGX.Size = New System.Drawing.Size(45, 185)
        Me.sbGX.TabIndex = 27
        Me.sbGX.TickFrequency = 100
        '
        'txtGZ
        '
        Me.txtGZ.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGZ.Location = New System.Drawing.Point(125, 227)
        Me.txtGZ.Name = "txtGZ"
        Me.txtGZ.Size = New System.Drawing.Size(43, 22)
        Me.txtGZ.TabIndex = 5
        '
        'txtGY
        '
        Me.txtGY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGY.Location = New System.Drawing.Point(64, 227)
        Me.txtGY.Name = "txtGY"
        Me.txtGY.Size = New System.Drawing.Size(43, 22)
        Me.txtGY.TabIndex = 4
        '
        'txtGX
        '
        Me.txtGX.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGX.Location = New System.Drawing.Point(12, 227)
        Me.txtGX.Name = "txtGX"
        Me.txtGX.Size = New System.Drawing.Size(43, 22)
        Me.txtGX.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(122, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Z"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(61, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Y"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(9, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(15, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "X"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.sbkz)
        Me.GroupBox2.Controls.Add(Me.sbky)
        Me.GroupBox2.Controls.Add(Me.sbkx)
        Me.GroupBox2.Controls.Add(Me.txtkz)
        Me.GroupBox2.Controls.Add(Me.txtky)
        Me.GroupBox2.Controls.Add(Me.txtkx)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(213, 287)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(182, 259)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "xyz"
        '
        'sbkz
        '
        Me.sbkz.Location = New System.Drawing.Point(115, 36)
        Me.sbkz.Maximum = 100
        Me.sbkz.Name = "sbkz"
        Me.sbkz.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbkz.Size = New System.Drawing.Size(45, 185)
        Me.sbkz.TabIndex = 29
        Me.sbkz.TickFrequency = 100
        '
        'sbky
        '
        Me.sbky.Location = New System.Drawing.Point(54, 36)
        Me.sbky.Maximum = 100
        Me.sbky.Name = "sbky"
        Me.sbky.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbky.Size = New System.Drawing.Size(45, 185)
        Me.sbky.TabIndex = 28
        Me.sbky.TickFrequency = 100
        '
        'sbkx
        '
        Me.sbkx.Location = New System.Drawing.Point(3, 36)
        Me.sbkx.Maximum = 100
        Me.sbkx.Name = "sbkx"
        Me.sbkx.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbkx.Size = New System.Drawing.Size(45, 185)
        Me.sbkx.TabIndex = 27
        Me.sbkx.TickFrequency = 100
        '
        'txtkz
        '
        Me.txtkz.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtkz.Location = New System.Drawing.Point(125, 227)
        Me.txtkz.Name = "txtkz"
        Me.txtkz.Size = New System.Drawing.Size(43, 22)
        Me.txtkz.TabIndex = 5
        '
        'txtky
        '
        Me.txtky.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtky.Location = New System.Drawing.Point(64, 227)
        Me.txtky.Name = "txtky"
        Me.txtky.Size = New System.Drawing.Size(43, 22)
        Me.txtky.TabIndex = 4
        '
        'txtkx
        '
        Me.txtkx.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtkx.Location = New System.Drawing.Point(12, 227)
        Me.txtkx.Name = "txtkx"
        Me.txtkx.Size = New System.Drawing.Size(43, 22)
        Me.txtkx.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(122, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(15, 16)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "z"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(61, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 16)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "y"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(9, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(15, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "x"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.sbbs)
        Me.GroupBox3.Controls.Add(Me.sbas)
        Me.GroupBox3.Controls.Add(Me.sbL1)
        Me.GroupBox3.Controls.Add(Me.txtbs)
        Me.GroupBox3.Controls.Add(Me.txtas)
        Me.GroupBox3.Controls.Add(Me.txtL1)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(416, 287)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(182, 259)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "L*a*b*"
        '
        'sbbs
        '
        Me.sbbs.LargeChange = 10
        Me.sbbs.Location = New System.Drawing.Point(117, 38)
        Me.sbbs.Maximum = 120
        Me.sbbs.Minimum = -120
        Me.sbbs.Name = "sbbs"
        Me.sbbs.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbbs.Size = New System.Drawing.Size(45, 185)
        Me.sbbs.TabIndex = 28
        Me.sbbs.TickFrequency = 100
        '
        'sbas
        '
        Me.sbas.LargeChange = 10
        Me.sbas.Location = New System.Drawing.Point(55, 38)
        Me.sbas.Maximum = 120
        Me.sbas.Minimum = -120
        Me.sbas.Name = "sbas"
        Me.sbas.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbas.Size = New System.Drawing.Size(45, 185)
        Me.sbas.TabIndex = 27
        Me.sbas.TickFrequency = 100
        '
        'sbL1
        '
        Me.sbL1.Location = New System.Drawing.Point(6, 38)
        Me.sbL1.Maximum = 100
        Me.sbL1.Name = "sbL1"
        Me.sbL1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbL1.Size = New System.Drawing.Size(45, 185)
        Me.sbL1.TabIndex = 26
        Me.sbL1.TickFrequency = 100
        '
        'txtbs
        '
        Me.txtbs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtbs.Location = New System.Drawing.Point(125, 227)
        Me.txtbs.Name = "txtbs"
        Me.txtbs.Size = New System.Drawing.Size(43, 22)
        Me.txtbs.TabIndex = 5
        '
        'txtas
        '
        Me.txtas.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtas.Location = New System.Drawing.Point(64, 227)
        Me.txtas.Name = "txtas"
        Me.txtas.Size = New System.Drawing.Size(43, 22)
        Me.txtas.TabIndex = 4
        '
        'txtL1
        '
        Me.txtL1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtL1.Location = New System.Drawing.Point(12, 227)
        Me.txtL1.Name = "txtL1"
        Me.txtL1.Size = New System.Drawing.Size(43, 22)
        Me.txtL1.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(122, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(20, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "b*"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(61, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(20, 16)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "a*"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(9, 23)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(20, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "L*"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.sbvs)
        Me.GroupBox4.Controls.Add(Me.sbus)
        Me.GroupBox4.Controls.Add(Me.sbL2)
        Me.GroupBox4.Controls.Add(Me.txtvs)
        Me.GroupBox4.Controls.Add(Me.txtus)
        Me.GroupBox4.Controls.Add(Me.txtL2)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(628, 287)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(182, 259)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "L*u*v*"
        '
        'sbvs
        '
        Me.sbvs.LargeChange = 10
        Me.sbvs.Location = New System.Drawing.Point(120, 36)
        Me.sbvs.Maximum = 120
        Me.sbvs.Minimum = -120
        Me.sbvs.Name = "sbvs"
        Me.sbvs.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbvs.Size = New System.Drawing.Size(45, 185)
        Me.sbvs.TabIndex = 27
        Me.sbvs.TickFrequency = 100
        '
        'sbus
        '
        Me.sbus.LargeChange = 10
        Me.sbus.Location = New System.Drawing.Point(58, 36)
        Me.sbus.Maximum = 120
        Me.sbus.Minimum = -120
        Me.sbus.Name = "sbus"
        Me.sbus.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbus.Size = New System.Drawing.Size(45, 185)
        Me.sbus.TabIndex = 26
        Me.sbus.TickFrequency = 100
        '
        'sbL2
        '
        Me.sbL2.Location = New System.Drawing.Point(7, 36)
        Me.sbL2.Maximum = 100
        Me.sbL2.Name = "sbL2"
        Me.sbL2.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbL2.Size = New System.Drawing.Size(45, 185)
        Me.sbL2.TabIndex = 25
        Me.sbL2.TickFrequency = 100
        '
        'txtvs
        '
        Me.txtvs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtvs.Location = New System.Drawing.Point(125, 227)
        Me.txtvs.Name = "txtvs"
        Me.txtvs.Size = New System.Drawing.Size(43, 22)
        Me.txtvs.TabIndex = 5
        '
        'txtus
        '
        Me.txtus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtus.Location = New System.Drawing.Point(64, 227)
        Me.txtus.Name = "txtus"
        Me.txtus.Size = New System.Drawing.Size(43, 22)
        Me.txtus.TabIndex = 4
        '
        'txtL2
        '
        Me.txtL2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtL2.Location = New System.Drawing.Point(12, 227)
        Me.txtL2.Name = "txtL2"
        Me.txtL2.Size = New System.Drawing.Size(43, 22)
        Me.txtL2.TabIndex = 3
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(122, 23)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 16)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "v*"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(61, 23)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(20, 16)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "u*"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(9, 23)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(20, 16)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "L*"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.sbB)
        Me.GroupBox5.Controls.Add(Me.sbG)
        Me.GroupBox5.Controls.Add(Me.sbR)
        Me.GroupBox5.Controls.Add(Me.Label34)
        Me.GroupBox5.Controls.Add(Me.Label33)
        Me.GroupBox5.Controls.Add(Me.txtB)
        Me.GroupBox5.Controls.Add(Me.txtG)
        Me.GroupBox5.Controls.Add(Me.txtR)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox5.Location = New System.Drawing.Point(416, 13)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(182, 259)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "RGB"
        '
        'sbB
        '
        Me.sbB.Location = New System.Drawing.Point(117, 39)
        Me.sbB.Maximum = 255
        Me.sbB.Name = "sbB"
        Me.sbB.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbB.Size = New System.Drawing.Size(45, 185)
        Me.sbB.TabIndex = 23
        Me.sbB.TickFrequency = 10
        '
        'sbG
        '
        Me.sbG.Location = New System.Drawing.Point(56, 39)
        Me.sbG.Maximum = 255
        Me.sbG.Name = "sbG"
        Me.sbG.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbG.Size = New System.Drawing.Size(45, 185)
        Me.sbG.TabIndex = 22
        Me.sbG.TickFrequency = 10
        '
        'sbR
        '
        Me.sbR.Location = New System.Drawing.Point(10, 39)
        Me.sbR.Maximum = 255
        Me.sbR.Name = "sbR"
        Me.sbR.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbR.Size = New System.Drawing.Size(45, 185)
        Me.sbR.TabIndex = 21
        Me.sbR.TickFrequency = 10
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.Black
        Me.Label34.Location = New System.Drawing.Point(85, 39)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(15, 16)
        Me.Label34.TabIndex = 19
        Me.Label34.Text = "0"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.Black
        Me.Label33.Location = New System.Drawing.Point(35, 39)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(15, 16)
        Me.Label33.TabIndex = 18
        Me.Label33.Text = "0"
        '
        'txtB
        '
        Me.txtB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtB.ForeColor = System.Drawing.Color.Black
        Me.txtB.Location = New System.Drawing.Point(125, 227)
        Me.txtB.Name = "txtB"
        Me.txtB.Size = New System.Drawing.Size(43, 22)
        Me.txtB.TabIndex = 5
        '
        'txtG
        '
        Me.txtG.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtG.ForeColor = System.Drawing.Color.Black
        Me.txtG.Location = New System.Drawing.Point(64, 227)
        Me.txtG.Name = "txtG"
        Me.txtG.Size = New System.Drawing.Size(43, 22)
        Me.txtG.TabIndex = 4
        '
        'txtR
        '
        Me.txtR.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtR.ForeColor = System.Drawing.Color.Black
        Me.txtR.Location = New System.Drawing.Point(12, 227)
        Me.txtR.Name = "txtR"
        Me.txtR.Size = New System.Drawing.Size(43, 22)
        Me.txtR.TabIndex = 3
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(122, 23)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(17, 16)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "B"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(61, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(18, 16)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "G"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(9, 23)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(17, 16)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "R"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.sbK)
        Me.GroupBox6.Controls.Add(Me.sbY)
        Me.GroupBox6.Controls.Add(Me.sbM)
        Me.GroupBox6.Controls.Add(Me.sbC)
        Me.GroupBox6.Controls.Add(Me.txtK)
        Me.GroupBox6.Controls.Add(Me.Label19)
        Me.GroupBox6.Controls.Add(Me.txtY)
        Me.GroupBox6.Controls.Add(Me.txtM)
        Me.GroupBox6.Controls.Add(Me.txtC)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.Label18)
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox6.Location = New System.Drawing.Point(628, 13)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(249, 259)
        Me.GroupBox6.TabIndex = 6
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "CMYK"
        '
        'sbK
        '
        Me.sbK.Location = New System.Drawing.Point(179, 39)
        Me.sbK.Maximum = 100
        Me.sbK.Name = "sbK"
        Me.sbK.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbK.Size = New System.Drawing.Size(45, 185)
        Me.sbK.TabIndex = 27
        Me.sbK.TickFrequency = 100
        '
        'sbY
        '
        Me.sbY.Location = New System.Drawing.Point(114, 39)
        Me.sbY.Maximum = 100
        Me.sbY.Name = "sbY"
        Me.sbY.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbY.Size = New System.Drawing.Size(45, 185)
        Me.sbY.TabIndex = 26
        Me.sbY.TickFrequency = 100
        '
        'sbM
        '
        Me.sbM.Location = New System.Drawing.Point(57, 39)
        Me.sbM.Maximum = 100
        Me.sbM.Name = "sbM"
        Me.sbM.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbM.Size = New System.Drawing.Size(45, 185)
        Me.sbM.TabIndex = 25
        Me.sbM.TickFrequency = 100
        '
        'sbC
        '
        Me.sbC.Location = New System.Drawing.Point(6, 39)
        Me.sbC.Maximum = 100
        Me.sbC.Name = "sbC"
        Me.sbC.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sbC.Size = New System.Drawing.Size(45, 185)
        Me.sbC.TabIndex = 24
        Me.sbC.TickFrequency = 100
        '
        'txtK
        '
        Me.txtK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtK.ForeColor = System.Drawing.Color.Black
        Me.txtK.Location = New System.Drawing.Point(188, 227)
        Me.txtK.Name = "txtK"
        Me.txtK.Size = New System.Drawing.Size(43, 22)
        Me.txtK.TabIndex = 10
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(185, 23)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(17, 16)
        Me.Label19.TabIndex = 9
        Me.Label19.Text = "K"
        '
        'txtY
        '
        Me.txtY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtY.ForeColor = System.Drawing.Color.Black
        Me.txtY.Location = New System.Drawing.Point(125, 227)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(43, 22)
        Me.txtY.TabIndex = 5
        '
        'txtM
        '
        Me.txtM.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtM.ForeColor = System.Drawing.Color.Black
        Me.txtM.Location = New System.Drawing.Point(64, 227)
        Me.txtM.Name = "txtM"
        Me.txtM.Size = New System.Drawing.Size(43, 22)
        Me.txtM.TabIndex = 4
        '
        'txtC
        '
        Me.txtC.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtC.ForeColor = System.Drawing.Color.Black
        Me.txtC.Location = New System.Drawing.Point(12, 227)
        Me.txtC.Name = "txtC"
        Me.txtC.Size = New System.Drawing.Size(43, 22)
        Me.txtC.TabIndex = 3
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(122, 23)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(17, 16)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Y"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(61, 23)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(19, 16)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "M"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(9, 23)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(17, 16)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "C"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(12, 13)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(367, 249)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Image = My.Resources.Resources.ende
        Me.cmdBeenden.Location = New System.Drawing.Point(856, 496)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 1151
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.ende
        Me.Button1.Location = New System.Drawing.Point(856, 383)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 40)
        Me.Button1.TabIndex = 1153
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmFarbrechner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(905, 553)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFarbrechner"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmFarbrechner"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.sbGZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbGY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbGX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.sbkz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbky, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbkx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.sbbs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbL1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.sbvs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbL2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.sbB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.sbK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents txtGZ As System.Windows.Forms.TextBox
    Public WithEvents txtGY As System.Windows.Forms.TextBox
    Public WithEvents txtGX As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents txtkz As System.Windows.Forms.TextBox
    Public WithEvents txtky As System.Windows.Forms.TextBox
    Public WithEvents txtkx As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents txtbs As System.Windows.Forms.TextBox
    Public WithEvents txtas As System.Windows.Forms.TextBox
    Public WithEvents txtL1 As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents txtvs As System.Windows.Forms.TextBox
    Public WithEvents txtus As System.Windows.Forms.TextBox
    Public WithEvents txtL2 As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents txtB As System.Windows.Forms.TextBox
    Public WithEvents txtG As System.Windows.Forms.TextBox
    Public WithEvents txtR As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents txtK As System.Windows.Forms.TextBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents txtY As System.Windows.Forms.TextBox
    Public WithEvents txtM As System.Windows.Forms.TextBox
    Public WithEvents txtC As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents sbB As System.Windows.Forms.TrackBar
    Public WithEvents sbG As System.Windows.Forms.TrackBar
    Public WithEvents sbR As System.Windows.Forms.TrackBar
    Public WithEvents sbM As System.Windows.Forms.TrackBar
    Public WithEvents sbC As System.Windows.Forms.TrackBar
    Public WithEvents sbK As System.Windows.Forms.TrackBar
    Public WithEvents sbY As System.Windows.Forms.TrackBar
    Public WithEvents sbvs As System.Windows.Forms.TrackBar
    Public WithEvents sbus As System.Windows.Forms.TrackBar
    Public WithEvents sbL2 As System.Windows.Forms.TrackBar
    Public WithEvents sbkx As System.Windows.Forms.TrackBar
    Public WithEvents sbbs As System.Windows.Forms.TrackBar
    Public WithEvents sbas As System.Windows.Forms.TrackBar
    Public WithEvents sbL1 As System.Windows.Forms.TrackBar
    Public WithEvents sbkz As System.Windows.Forms.TrackBar
    Public WithEvents sbky As System.Windows.Forms.TrackBar
    Public WithEvents sbGZ As System.Windows.Forms.TrackBar
    Public WithEvents sbGY As System.Windows.Forms.TrackBar
    Public WithEvents sbGX As System.Windows.Forms.TrackBar
End Class
