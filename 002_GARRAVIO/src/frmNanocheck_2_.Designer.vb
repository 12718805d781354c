<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNanocheck_2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNanocheck_2))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblLösung2 = New System.Windows.Forms.Label
        Me.lblMessung2 = New System.Windows.Forms.Label
        Me.lblLambda = New System.Windows.Forms.Label
        Me.lblM28 = New System.Windows.Forms.Label
        Me.lblM27 = New System.Windows.Forms.Label
        Me.lblM26 = New System.Windows.Forms.Label
        Me.lblM25 = New System.Windows.Forms.Label
        Me.lblM24 = New System.Windows.Forms.Label
        Me.lblM23 = New System.Windows.Forms.Label
        Me.lblM22 = New System.Windows.Forms.Label
        Me.lblM21 = New System.Windows.Forms.Label
        Me.lblL28 = New System.Windows.Forms.Label
        Me.lblL27 = New System.Windows.Forms.Label
        Me.lblL26 = New System.Windows.Forms.Label
        Me.lblL25 = New System.Windows.Forms.Label
        Me.lblL24 = New System.Windows.Forms.Label
        Me.lblL23 = New System.Windows.Forms.Label
        Me.lblL22 = New System.Windows.Forms.Label
        Me.lblL21 = New System.Windows.Forms.Label
        Me.lblM18 = New System.Windows.Forms.Label
        Me.lblM17 = New System.Windows.Forms.Label
        Me.lblM16 = New System.Windows.Forms.Label
        Me.lblM15 = New System.Windows.Forms.Label
        Me.lblM14 = New System.Windows.Forms.Label
        Me.lblM13 = New System.Windows.Forms.Label
        Me.lblM12 = New System.Windows.Forms.Label
        Me.lblM11 = New System.Windows.Forms.Label
        Me.lblL18 = New System.Windows.Forms.Label
        Me.lblL17 = New System.Windows.Forms.Label
        Me.lblL16 = New System.Windows.Forms.Label
        Me.lblL15 = New System.Windows.Forms.Label
        Me.lblL14 = New System.Windows.Forms.Label
        Me.lblL13 = New System.Windows.Forms.Label
        Me.lblL12 = New System.Windows.Forms.Label
        Me.lblL11 = New System.Windows.Forms.Label
        Me.lblWL8 = New System.Windows.Forms.Label
        Me.lblWL7 = New System.Windows.Forms.Label
        Me.lblWL6 = New System.Windows.Forms.Label
        Me.lblWL5 = New System.Windows.Forms.Label
        Me.lblWL4 = New System.Windows.Forms.Label
        Me.lblWL3 = New System.Windows.Forms.Label
        Me.lblWL2 = New System.Windows.Forms.Label
        Me.lblWL1 = New System.Windows.Forms.Label
        Me.lblMessung1 = New System.Windows.Forms.Label
        Me.lblLösung1 = New System.Windows.Forms.Label
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblLösung2)
        Me.GroupBox2.Controls.Add(Me.lblMessung2)
        Me.GroupBox2.Controls.Add(Me.lblLambda)
        Me.GroupBox2.Controls.Add(Me.lblM28)
        Me.GroupBox2.Controls.Add(Me.lblM27)
        Me.GroupBox2.Controls.Add(Me.lblM26)
        Me.GroupBox2.Controls.Add(Me.lblM25)
        Me.GroupBox2.Controls.Add(Me.lblM24)
        Me.GroupBox2.Controls.Add(Me.lblM23)
        Me.GroupBox2.Controls.Add(Me.lblM22)
        Me.GroupBox2.Controls.Add(Me.lblM21)
        Me.GroupBox2.Controls.Add(Me.lblL28)
        Me.GroupBox2.Controls.Add(Me.lblL27)
        Me.GroupBox2.Controls.Add(Me.lblL26)
        Me.GroupBox2.Controls.Add(Me.lblL25)
        Me.GroupBox2.Controls.Add(Me.lblL24)
        Me.GroupBox2.Controls.Add(Me.lblL23)
        Me.GroupBox2.Controls.Add(Me.lblL22)
        Me.GroupBox2.Controls.Add(Me.lblL21)
        Me.GroupBox2.Controls.Add(Me.lblM18)
        Me.GroupBox2.Controls.Add(Me.lblM17)
        Me.GroupBox2.Controls.Add(Me.lblM16)
        Me.GroupBox2.Controls.Add(Me.lblM15)
        Me.GroupBox2.Controls.Add(Me.lblM14)
        Me.GroupBox2.Controls.Add(Me.lblM13)
        Me.GroupBox2.Controls.Add(Me.lblM12)
        Me.GroupBox2.Controls.Add(Me.lblM11)
        Me.GroupBox2.Controls.Add(Me.lblL18)
        Me.GroupBox2.Controls.Add(Me.lblL17)
        Me.GroupBox2.Controls.Add(Me.lblL16)
        Me.GroupBox2.Controls.Add(Me.lblL15)
        Me.GroupBox2.Controls.Add(Me.lblL14)
        Me.GroupBox2.Controls.Add(Me.lblL13)
        Me.GroupBox2.Controls.Add(Me.lblL12)
        Me.GroupBox2.Controls.Add(Me.lblL11)
        Me.GroupBox2.Controls.Add(Me.lblWL8)
        Me.GroupBox2.Controls.Add(Me.lblWL7)
        Me.GroupBox2.Controls.Add(Me.lblWL6)
        Me.GroupBox2.Controls.Add(Me.lblWL5)
        Me.GroupBox2.Controls.Add(Me.lblWL4)
        Me.GroupBox2.Controls.Add(Me.lblWL3)
        Me.GroupBox2.Controls.Add(Me.lblWL2)
        Me.GroupBox2.Controls.Add(Me.lblWL1)
        Me.GroupBox2.Controls.Add(Me.lblMessung1)
        Me.GroupBox2.Controls.Add(Me.lblLösung1)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(545, 285)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'lblLösung2
        '
        Me.lblLösung2.AutoSize = True
        Me.lblLösung2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLösung2.ForeColor = System.Drawing.Color.Navy
        Me.lblLösung2.Location = New System.Drawing.Point(312, 28)
        Me.lblLösung2.Name = "lblLösung2"
        Me.lblLösung2.Size = New System.Drawing.Size(28, 15)
        Me.lblLösung2.TabIndex = 80
        Me.lblLösung2.Text = "Soll"
        '
        'lblMessung2
        '
        Me.lblMessung2.AutoSize = True
        Me.lblMessung2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessung2.ForeColor = System.Drawing.Color.Red
        Me.lblMessung2.Location = New System.Drawing.Point(411, 28)
        Me.lblMessung2.Name = "lblMessung2"
        Me.lblMessung2.Size = New System.Drawing.Size(64, 15)
        Me.lblMessung2.TabIndex = 79
        Me.lblMessung2.Text = "Messwert"
        '
        'lblLambda
        '
        Me.lblLambda.AutoSize = True
        Me.lblLambda.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblLambda.ForeColor = System.Drawing.Color.Navy
        Me.lblLambda.Location = New System.Drawing.Point(23, 28)
        Me.lblLambda.Name = "lblLambda"
        Me.lblLambda.Size = New System.Drawing.Size(18, 19)
        Me.lblLambda.TabIndex = 78
        Me.lblLambda.Text = "l"
        '
        'lblM28
        '
        Me.lblM28.AutoSize = True
        Me.lblM28.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM28.ForeColor = System.Drawing.Color.Navy
        Me.lblM28.Location = New System.Drawing.Point(411, 256)
        Me.lblM28.Name = "lblM28"
        Me.lblM28.Size = New System.Drawing.Size(52, 15)
        Me.lblM28.TabIndex = 77
        Me.lblM28.Text = "Label35"
        '
        'lblM27
        '
        Me.lblM27.AutoSize = True
        Me.lblM27.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM27.ForeColor = System.Drawing.Color.Navy
        Me.lblM27.Location = New System.Drawing.Point(411, 228)
        Me.lblM27.Name = "lblM27"
        Me.lblM27.Size = New System.Drawing.Size(52, 15)
        Me.lblM27.TabIndex = 76
        Me.lblM27.Text = "Label36"
        '
        'lblM26
        '
        Me.lblM26.AutoSize = True
        Me.lblM26.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM26.ForeColor = System.Drawing.Color.Navy
        Me.lblM26.Location = New System.Drawing.Point(411, 200)
        Me.lblM26.Name = "lblM26"
        Me.lblM26.Size = New System.Drawing.Size(52, 15)
        Me.lblM26.TabIndex = 75
        Me.lblM26.Text = "Label37"
        '
        'lblM25
        '
        Me.lblM25.AutoSize = True
        Me.lblM25.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM25.ForeColor = System.Drawing.Color.Navy
        Me.lblM25.Location = New System.Drawing.Point(411, 172)
        Me.lblM25.Name = "lblM25"
        Me.lblM25.Size = New System.Drawing.Size(52, 15)
        Me.lblM25.TabIndex = 74
        Me.lblM25.Text = "Label38"
        '
        'lblM24
        '
        Me.lblM24.AutoSize = True
        Me.lblM24.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM24.ForeColor = System.Drawing.Color.Navy
        Me.lblM24.Location = New System.Drawing.Point(411, 144)
        Me.lblM24.Name = "lblM24"
        Me.lblM24.Size = New System.Drawing.Size(52, 15)
        Me.lblM24.TabIndex = 73
        Me.lblM24.Text = "Label39"
        '
        'lblM23
        '
        Me.lblM23.AutoSize = True
        Me.lblM23.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM23.ForeColor = System.Drawing.Color.Navy
        Me.lblM23.Location = New System.Drawing.Point(411, 116)
        Me.lblM23.Name = "lblM23"
        Me.lblM23.Size = New System.Drawing.Size(52, 15)
        Me.lblM23.TabIndex = 72
        Me.lblM23.Text = "Label40"
        '
        'lblM22
        '
        Me.lblM22.AutoSize = True
        Me.lblM22.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM22.ForeColor = System.Drawing.Color.Navy
        Me.lblM22.Location = New System.Drawing.Point(411, 88)
        Me.lblM22.Name = "lblM22"
        Me.lblM22.Size = New System.Drawing.Size(52, 15)
        Me.lblM22.TabIndex = 71
        Me.lblM22.Text = "Label41"
        '
        'lblM21
        '
        Me.lblM21.AutoSize = True
        Me.lblM21.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM21.ForeColor = System.Drawing.Color.Navy
        Me.lblM21.Location = New System.Drawing.Point(411, 60)
        Me.lblM21.Name = "lblM21"
        Me.lblM21.Size = New System.Drawing.Size(52, 15)
        Me.lblM21.TabIndex = 70
        Me.lblM21.Text = "Label42"
        '
        'lblL28
        '
        Me.lblL28.AutoSize = True
        Me.lblL28.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL28.ForeColor = System.Drawing.Color.Navy
        Me.lblL28.Location = New System.Drawing.Point(312, 256)
        Me.lblL28.Name = "lblL28"
        Me.lblL28.Size = New System.Drawing.Size(52, 15)
        Me.lblL28.TabIndex = 69
        Me.lblL28.Text = "Label27"
        '
        'lblL27
        '
        Me.lblL27.AutoSize = True
        Me.lblL27.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL27.ForeColor = System.Drawing.Color.Navy
        Me.lblL27.Location = New System.Drawing.Point(312, 228)
        Me.lblL27.Name = "lblL27"
        Me.lblL27.Size = New System.Drawing.Size(52, 15)
        Me.lblL27.TabIndex = 68
        Me.lblL27.Text = "Label28"
        '
        'lblL26
        '
        Me.lblL26.AutoSize = True
        Me.lblL26.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL26.ForeColor = System.Drawing.Color.Navy
        Me.lblL26.Location = New System.Drawing.Point(312, 200)
        Me.lblL26.Name = "lblL26"
        Me.lblL26.Size = New System.Drawing.Size(52, 15)
        Me.lblL26.TabIndex = 67
        Me.lblL26.Text = "Label29"
        '
        'lblL25
        '
        Me.lblL25.AutoSize = True
        Me.lblL25.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL25.ForeColor = System.Drawing.Color.Navy
        Me.lblL25.Location = New System.Drawing.Point(312, 172)
        Me.lblL25.Name = "lblL25"
        Me.lblL25.Size = New System.Drawing.Size(52, 15)
        Me.lblL25.TabIndex = 66
        Me.lblL25.Text = "Label30"
        '
        'lblL24
        '
        Me.lblL24.AutoSize = True
        Me.lblL24.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL24.ForeColor = System.Drawing.Color.Navy
        Me.lblL24.Location = New System.Drawing.Point(312, 144)
        Me.lblL24.Name = "lblL24"
        Me.lblL24.Size = New System.Drawing.Size(52, 15)
        Me.lblL24.TabIndex = 65
        Me.lblL24.Text = "Label31"
        '
        'lblL23
        '
        Me.lblL23.AutoSize = True
        Me.lblL23.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL23.ForeColor = System.Drawing.Color.Navy
        Me.lblL23.Location = New System.Drawing.Point(312, 116)
        Me.lblL23.Name = "lblL23"
        Me.lblL23.Size = New System.Drawing.Size(52, 15)
        Me.lblL23.TabIndex = 64
        Me.lblL23.Text = "Label32"
        '
        'lblL22
        '
        Me.lblL22.AutoSize = True
        Me.lblL22.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL22.ForeColor = System.Drawing.Color.Navy
        Me.lblL22.Location = New System.Drawing.Point(312, 88)
        Me.lblL22.Name = "lblL22"
        Me.lblL22.Size = New System.Drawing.Size(52, 15)
        Me.lblL22.TabIndex = 63
        Me.lblL22.Text = "Label33"
        '
        'lblL21
        '
        Me.lblL21.AutoSize = True
        Me.lblL21.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL21.ForeColor = System.Drawing.Color.Navy
        Me.lblL21.Location = New System.Drawing.Point(312, 60)
        Me.lblL21.Name = "lblL21"
        Me.lblL21.Size = New System.Drawing.Size(52, 15)
        Me.lblL21.TabIndex = 62
        Me.lblL21.Text = "Label34"
        '
        'lblM18
        '
        Me.lblM18.AutoSize = True
        Me.lblM18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM18.ForeColor = System.Drawing.Color.Navy
        Me.lblM18.Location = New System.Drawing.Point(198, 256)
        Me.lblM18.Name = "lblM18"
        Me.lblM18.Size = New System.Drawing.Size(52, 15)
        Me.lblM18.TabIndex = 61
        Me.lblM18.Text = "Label19"
        '
        'lblM17
        '
        Me.lblM17.AutoSize = True
        Me.lblM17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM17.ForeColor = System.Drawing.Color.Navy
        Me.lblM17.Location = New System.Drawing.Point(198, 228)
        Me.lblM17.Name = "lblM17"
        Me.lblM17.Size = New System.Drawing.Size(52, 15)
        Me.lblM17.TabIndex = 60
        Me.lblM17.Text = "Label20"
        '
        'lblM16
        '
        Me.lblM16.AutoSize = True
        Me.lblM16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM16.ForeColor = System.Drawing.Color.Navy
        Me.lblM16.Location = New System.Drawing.Point(198, 200)
        Me.lblM16.Name = "lblM16"
        Me.lblM16.Size = New System.Drawing.Size(52, 15)
        Me.lblM16.TabIndex = 59
        Me.lblM16.Text = "Label21"
        '
        'lblM15
        '
        Me.lblM15.AutoSize = True
        Me.lblM15.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM15.ForeColor = System.Drawing.Color.Navy
        Me.lblM15.Location = New System.Drawing.Point(198, 172)
        Me.lblM15.Name = "lblM15"
        Me.lblM15.Size = New System.Drawing.Size(52, 15)
        Me.lblM15.TabIndex = 58
        Me.lblM15.Text = "Label22"
        '
        'lblM14
        '
        Me.lblM14.AutoSize = True
        Me.lblM14.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM14.ForeColor = System.Drawing.Color.Navy
        Me.lblM14.Location = New System.Drawing.Point(198, 144)
        Me.lblM14.Name = "lblM14"
        Me.lblM14.Size = New System.Drawing.Size(52, 15)
        Me.lblM14.TabIndex = 57
        Me.lblM14.Text = "Label23"
        '
        'lblM13
        '
        Me.lblM13.AutoSize = True
        Me.lblM13.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM13.ForeColor = System.Drawing.Color.Navy
        Me.lblM13.Location = New System.Drawing.Point(198, 116)
        Me.lblM13.Name = "lblM13"
        Me.lblM13.Size = New System.Drawing.Size(52, 15)
        Me.lblM13.TabIndex = 56
        Me.lblM13.Text = "Label24"
        '
        'lblM12
        '
        Me.lblM12.AutoSize = True
        Me.lblM12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM12.ForeColor = System.Drawing.Color.Navy
        Me.lblM12.Location = New System.Drawing.Point(198, 88)
        Me.lblM12.Name = "lblM12"
        Me.lblM12.Size = New System.Drawing.Size(52, 15)
        Me.lblM12.TabIndex = 55
        Me.lblM12.Text = "Label25"
        '
        'lblM11
        '
        Me.lblM11.AutoSize = True
        Me.lblM11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM11.ForeColor = System.Drawing.Color.Navy
        Me.lblM11.Location = New System.Drawing.Point(198, 60)
        Me.lblM11.Name = "lblM11"
        Me.lblM11.Size = New System.Drawing.Size(52, 15)
        Me.lblM11.TabIndex = 54
        Me.lblM11.Text = "Label26"
        '
        'lblL18
        '
        Me.lblL18.AutoSize = True
        Me.lblL18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL18.ForeColor = System.Drawing.Color.Navy
        Me.lblL18.Location = New System.Drawing.Point(107, 256)
        Me.lblL18.Name = "lblL18"
        Me.lblL18.Size = New System.Drawing.Size(51, 15)
        Me.lblL18.TabIndex = 53
        Me.lblL18.Text = "Label11"
        '
        'lblL17
        '
        Me.lblL17.AutoSize = True
        Me.lblL17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL17.ForeColor = System.Drawing.Color.Navy
        Me.lblL17.Location = New System.Drawing.Point(107, 228)
        Me.lblL17.Name = "lblL17"
        Me.lblL17.Size = New System.Drawing.Size(52, 15)
        Me.lblL17.TabIndex = 52
        Me.lblL17.Text = "Label12"
        '
        'lblL16
        '
        Me.lblL16.AutoSize = True
        Me.lblL16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL16.ForeColor = System.Drawing.Color.Navy
        Me.lblL16.Location = New System.Drawing.Point(107, 200)
        Me.lblL16.Name = "lblL16"
        Me.lblL16.Size = New System.Drawing.Size(52, 15)
        Me.lblL16.TabIndex = 51
        Me.lblL16.Text = "Label13"
        '
        'lblL15
        '
        Me.lblL15.AutoSize = True
        Me.lblL15.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL15.ForeColor = System.Drawing.Color.Navy
        Me.lblL15.Location = New System.Drawing.Point(107, 172)
        Me.lblL15.Name = "lblL15"
        Me.lblL15.Size = New System.Drawing.Size(52, 15)
        Me.lblL15.TabIndex = 50
        Me.lblL15.Text = "Label14"
        '
        'lblL14
        '
        Me.lblL14.AutoSize = True
        Me.lblL14.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL14.ForeColor = System.Drawing.Color.Navy
        Me.lblL14.Location = New System.Drawing.Point(107, 144)
        Me.lblL14.Name = "lblL14"
        Me.lblL14.Size = New System.Drawing.Size(52, 15)
        Me.lblL14.TabIndex = 49
        Me.lblL14.Text = "Label15"
        '
        'lblL13
        '
        Me.lblL13.AutoSize = True
        Me.lblL13.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL13.ForeColor = System.Drawing.Color.Navy
        Me.lblL13.Location = New System.Drawing.Point(107, 116)
        Me.lblL13.Name = "lblL13"
        Me.lblL13.Size = New System.Drawing.Size(52, 15)
        Me.lblL13.TabIndex = 48
        Me.lblL13.Text = "Label16"
        '
        'lblL12
        '
        Me.lblL12.AutoSize = True
        Me.lblL12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL12.ForeColor = System.Drawing.Color.Navy
        Me.lblL12.Location = New System.Drawing.Point(107, 88)
        Me.lblL12.Name = "lblL12"
        Me.lblL12.Size = New System.Drawing.Size(41, 15)
        Me.lblL12.TabIndex = 47
        Me.lblL12.Text = "lblL12"
        '
        'lblL11
        '
        Me.lblL11.AutoSize = True
        Me.lblL11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblL11.ForeColor = System.Drawing.Color.Navy
        Me.lblL11.Location = New System.Drawing.Point(107, 60)
        Me.lblL11.Name = "lblL11"
        Me.lblL11.Size = New System.Drawing.Size(40, 15)
        Me.lblL11.TabIndex = 46
        Me.lblL11.Text = "lblL11"
        '
        'lblWL8
        '
        Me.lblWL8.AutoSize = True
        Me.lblWL8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL8.ForeColor = System.Drawing.Color.Navy
        Me.lblWL8.Location = New System.Drawing.Point(23, 256)
        Me.lblWL8.Name = "lblWL8"
        Me.lblWL8.Size = New System.Drawing.Size(45, 15)
        Me.lblWL8.TabIndex = 45
        Me.lblWL8.Text = "Label8"
        '
        'lblWL7
        '
        Me.lblWL7.AutoSize = True
        Me.lblWL7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL7.ForeColor = System.Drawing.Color.Navy
        Me.lblWL7.Location = New System.Drawing.Point(23, 228)
        Me.lblWL7.Name = "lblWL7"
        Me.lblWL7.Size = New System.Drawing.Size(45, 15)
        Me.lblWL7.TabIndex = 44
        Me.lblWL7.Text = "Label7"
        '
        'lblWL6
        '
        Me.lblWL6.AutoSize = True
        Me.lblWL6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL6.ForeColor = System.Drawing.Color.Navy
        Me.lblWL6.Location = New System.Drawing.Point(23, 200)
        Me.lblWL6.Name = "lblWL6"
        Me.lblWL6.Size = New System.Drawing.Size(45, 15)
        Me.lblWL6.TabIndex = 43
        Me.lblWL6.Text = "Label6"
        '
        'lblWL5
        '
        Me.lblWL5.AutoSize = True
        Me.lblWL5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL5.ForeColor = System.Drawing.Color.Navy
        Me.lblWL5.Location = New System.Drawing.Point(23, 172)
        Me.lblWL5.Name = "lblWL5"
        Me.lblWL5.Size = New System.Drawing.Size(45, 15)
        Me.lblWL5.TabIndex = 42
        Me.lblWL5.Text = "Label5"
        '
        'lblWL4
        '
        Me.lblWL4.AutoSize = True
        Me.lblWL4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL4.ForeColor = System.Drawing.Color.Navy
        Me.lblWL4.Location = New System.Drawing.Point(23, 144)
        Me.lblWL4.Name = "lblWL4"
        Me.lblWL4.Size = New System.Drawing.Size(45, 15)
        Me.lblWL4.TabIndex = 41
        Me.lblWL4.Text = "Label4"
        '
        'lblWL3
        '
        Me.lblWL3.AutoSize = True
        Me.lblWL3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL3.ForeColor = System.Drawing.Color.Navy
        Me.lblWL3.Location = New System.Drawing.Point(23, 116)
        Me.lblWL3.Name = "lblWL3"
        Me.lblWL3.Size = New System.Drawing.Size(45, 15)
        Me.lblWL3.TabIndex = 40
        Me.lblWL3.Text = "Label2"
        '
        'lblWL2
        '
        Me.lblWL2.AutoSize = True
        Me.lblWL2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL2.ForeColor = System.Drawing.Color.Navy
        Me.lblWL2.Location = New System.Drawing.Point(23, 88)
        Me.lblWL2.Name = "lblWL2"
        Me.lblWL2.Size = New System.Drawing.Size(45, 15)
        Me.lblWL2.TabIndex = 39
        Me.lblWL2.Text = "Label1"
        '
        'lblWL1
        '
        Me.lblWL1.AutoSize = True
        Me.lblWL1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWL1.ForeColor = System.Drawing.Color.Navy
        Me.lblWL1.Location = New System.Drawing.Point(23, 60)
        Me.lblWL1.Name = "lblWL1"
        Me.lblWL1.Size = New System.Drawing.Size(45, 15)
        Me.lblWL1.TabIndex = 38
        Me.lblWL1.Text = "Label3"
        '
        'lblMessung1
        '
        Me.lblMessung1.AutoSize = True
        Me.lblMessung1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessung1.ForeColor = System.Drawing.Color.Red
        Me.lblMessung1.Location = New System.Drawing.Point(198, 28)
        Me.lblMessung1.Name = "lblMessung1"
        Me.lblMessung1.Size = New System.Drawing.Size(64, 15)
        Me.lblMessung1.TabIndex = 9
        Me.lblMessung1.Text = "Messwert"
        '
        'lblLösung1
        '
        Me.lblLösung1.AutoSize = True
        Me.lblLösung1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLösung1.ForeColor = System.Drawing.Color.Navy
        Me.lblLösung1.Location = New System.Drawing.Point(107, 28)
        Me.lblLösung1.Name = "lblLösung1"
        Me.lblLösung1.Size = New System.Drawing.Size(28, 15)
        Me.lblLösung1.TabIndex = 8
        Me.lblLösung1.Text = "Soll"
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Image = CType(resources.GetObject("cmdBeenden.Image"), System.Drawing.Image)
        Me.cmdBeenden.Location = New System.Drawing.Point(457, 304)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 881
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(385, 304)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 7031
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 350)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(545, 12)
        Me.ProgressBar1.TabIndex = 7032
        '
        'frmNanocheck_2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(570, 378)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNanocheck_2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmNanocheck_2"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents lblWL1 As System.Windows.Forms.Label
    Public WithEvents lblMessung1 As System.Windows.Forms.Label
    Public WithEvents lblLösung1 As System.Windows.Forms.Label
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents lblLösung2 As System.Windows.Forms.Label
    Public WithEvents lblMessung2 As System.Windows.Forms.Label
    Public WithEvents lblLambda As System.Windows.Forms.Label
    Public WithEvents lblM28 As System.Windows.Forms.Label
    Public WithEvents lblM27 As System.Windows.Forms.Label
    Public WithEvents lblM26 As System.Windows.Forms.Label
    Public WithEvents lblM25 As System.Windows.Forms.Label
    Public WithEvents lblM24 As System.Windows.Forms.Label
    Public WithEvents lblM23 As System.Windows.Forms.Label
    Public WithEvents lblM22 As System.Windows.Forms.Label
    Public WithEvents lblM21 As System.Windows.Forms.Label
    Public WithEvents lblL28 As System.Windows.Forms.Label
    Public WithEvents lblL27 As System.Windows.Forms.Label
    Public WithEvents lblL26 As System.Windows.Forms.Label
    Public WithEvents lblL25 As System.Windows.Forms.Label
    Public WithEvents lblL24 As System.Windows.Forms.Label
    Public WithEvents lblL23 As System.Windows.Forms.Label
    Public WithEvents lblL22 As System.Windows.Forms.Label
    Public WithEvents lblL21 As System.Windows.Forms.Label
    Public WithEvents lblM18 As System.Windows.Forms.Label
    Public WithEvents lblM17 As System.Windows.Forms.Label
    Public WithEvents lblM16 As System.Windows.Forms.Label
    Public WithEvents lblM15 As System.Windows.Forms.Label
    Public WithEvents lblM14 As System.Windows.Forms.Label
    Public WithEvents lblM13 As System.Windows.Forms.Label
    Public WithEvents lblM12 As System.Windows.Forms.Label
    Public WithEvents lblM11 As System.Windows.Forms.Label
    Public WithEvents lblL18 As System.Windows.Forms.Label
    Public WithEvents lblL17 As System.Windows.Forms.Label
    Public WithEvents lblL16 As System.Windows.Forms.Label
    Public WithEvents lblL15 As System.Windows.Forms.Label
    Public WithEvents lblL14 As System.Windows.Forms.Label
    Public WithEvents lblL13 As System.Windows.Forms.Label
    Public WithEvents lblL12 As System.Windows.Forms.Label
    Public WithEvents lblL11 As System.Windows.Forms.Label
    Public WithEvents lblWL8 As System.Windows.Forms.Label
    Public WithEvents lblWL7 As System.Windows.Forms.Label
    Public WithEvents lblWL6 As System.Windows.Forms.Label
    Public WithEvents lblWL5 As System.Windows.Forms.Label
    Public WithEvents lblWL4 As System.Windows.Forms.Label
    Public WithEvents lblWL3 As System.Windows.Forms.Label
    Public WithEvents lblWL2 As System.Windows.Forms.Label
    Public WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
