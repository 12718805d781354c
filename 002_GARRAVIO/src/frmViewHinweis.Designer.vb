Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmViewHinweis
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
                CleanUp()
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.lblWL1 = New System.Windows.Forms.Label
        Me.lblWL2 = New System.Windows.Forms.Label
        Me.lblWL3 = New System.Windows.Forms.Label
        Me.lblWL4 = New System.Windows.Forms.Label
        Me.lblNo = New System.Windows.Forms.Label
        Me.lblInt = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblForm = New System.Windows.Forms.Label
        Me.lblUnit = New System.Windows.Forms.Label
        Me.lblB4 = New System.Windows.Forms.Label
        Me.lblB3 = New System.Windows.Forms.Label
        Me.lblB2 = New System.Windows.Forms.Label
        Me.lblB1 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblIndex = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.Navy
        Me.lblName.Location = New System.Drawing.Point(84, 5)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(43, 14)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Label1"
        '
        'lblWL1
        '
        Me.lblWL1.AutoSize = True
        Me.lblWL1.ForeColor = System.Drawing.Color.Navy
        Me.lblWL1.Location = New System.Drawing.Point(84, 28)
        Me.lblWL1.Name = "lblWL1"
        Me.lblWL1.Size = New System.Drawing.Size(39, 14)
        Me.lblWL1.TabIndex = 1
        Me.lblWL1.Text = "Label2"
        '
        'lblWL2
        '
        Me.lblWL2.AutoSize = True
        Me.lblWL2.ForeColor = System.Drawing.Color.Navy
        Me.lblWL2.Location = New System.Drawing.Point(84, 48)
        Me.lblWL2.Name = "lblWL2"
        Me.lblWL2.Size = New System.Drawing.Size(39, 14)
        Me.lblWL2.TabIndex = 2
        Me.lblWL2.Text = "Label3"
        '
        'lblWL3
        '
        Me.lblWL3.AutoSize = True
        Me.lblWL3.ForeColor = System.Drawing.Color.Navy
        Me.lblWL3.Location = New System.Drawing.Point(84, 66)
        Me.lblWL3.Name = "lblWL3"
        Me.lblWL3.Size = New System.Drawing.Size(39, 14)
        Me.lblWL3.TabIndex = 3
        Me.lblWL3.Text = "Label4"
        '
        'lblWL4
        '
        Me.lblWL4.AutoSize = True
        Me.lblWL4.ForeColor = System.Drawing.Color.Navy
        Me.lblWL4.Location = New System.Drawing.Point(84, 87)
        Me.lblWL4.Name = "lblWL4"
        Me.lblWL4.Size = New System.Drawing.Size(39, 14)
        Me.lblWL4.TabIndex = 4
        Me.lblWL4.Text = "Label5"
        '
        'lblNo
        '
        Me.lblNo.AutoSize = True
        Me.lblNo.ForeColor = System.Drawing.Color.Navy
        Me.lblNo.Location = New System.Drawing.Point(84, 131)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(39, 14)
        Me.lblNo.TabIndex = 5
        Me.lblNo.Text = "Label6"
        '
        'lblInt
        '
        Me.lblInt.AutoSize = True
        Me.lblInt.ForeColor = System.Drawing.Color.Navy
        Me.lblInt.Location = New System.Drawing.Point(84, 154)
        Me.lblInt.Name = "lblInt"
        Me.lblInt.Size = New System.Drawing.Size(39, 14)
        Me.lblInt.TabIndex = 6
        Me.lblInt.Text = "Label7"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Location = New System.Drawing.Point(154, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(21, 14)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "nm"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Navy
        Me.Label9.Location = New System.Drawing.Point(154, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(21, 14)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "nm"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(154, 66)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(21, 14)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "nm"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(154, 87)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(21, 14)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "nm"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Navy
        Me.Label12.Location = New System.Drawing.Point(154, 154)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(26, 14)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "min."
        '
        'lblForm
        '
        Me.lblForm.AutoSize = True
        Me.lblForm.ForeColor = System.Drawing.Color.Navy
        Me.lblForm.Location = New System.Drawing.Point(183, 110)
        Me.lblForm.Name = "lblForm"
        Me.lblForm.Size = New System.Drawing.Size(39, 14)
        Me.lblForm.TabIndex = 12
        Me.lblForm.Text = "Label5"
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.ForeColor = System.Drawing.Color.Navy
        Me.lblUnit.Location = New System.Drawing.Point(84, 110)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(39, 14)
        Me.lblUnit.TabIndex = 13
        Me.lblUnit.Text = "Label5"
        '
        'lblB4
        '
        Me.lblB4.AutoSize = True
        Me.lblB4.ForeColor = System.Drawing.Color.Navy
        Me.lblB4.Location = New System.Drawing.Point(12, 154)
        Me.lblB4.Name = "lblB4"
        Me.lblB4.Size = New System.Drawing.Size(39, 14)
        Me.lblB4.TabIndex = 14
        Me.lblB4.Text = "Label7"
        '
        'lblB3
        '
        Me.lblB3.AutoSize = True
        Me.lblB3.ForeColor = System.Drawing.Color.Navy
        Me.lblB3.Location = New System.Drawing.Point(12, 131)
        Me.lblB3.Name = "lblB3"
        Me.lblB3.Size = New System.Drawing.Size(39, 14)
        Me.lblB3.TabIndex = 15
        Me.lblB3.Text = "Label7"
        '
        'lblB2
        '
        Me.lblB2.AutoSize = True
        Me.lblB2.ForeColor = System.Drawing.Color.Navy
        Me.lblB2.Location = New System.Drawing.Point(12, 110)
        Me.lblB2.Name = "lblB2"
        Me.lblB2.Size = New System.Drawing.Size(39, 14)
        Me.lblB2.TabIndex = 16
        Me.lblB2.Text = "Label7"
        '
        'lblB1
        '
        Me.lblB1.AutoSize = True
        Me.lblB1.ForeColor = System.Drawing.Color.Navy
        Me.lblB1.Location = New System.Drawing.Point(12, 5)
        Me.lblB1.Name = "lblB1"
        Me.lblB1.Size = New System.Drawing.Size(39, 14)
        Me.lblB1.TabIndex = 17
        Me.lblB1.Text = "Label7"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(12, 182)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 14)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Label7"
        '
        'lblIndex
        '
        Me.lblIndex.AutoSize = True
        Me.lblIndex.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIndex.ForeColor = System.Drawing.Color.Navy
        Me.lblIndex.Location = New System.Drawing.Point(84, 182)
        Me.lblIndex.Name = "lblIndex"
        Me.lblIndex.Size = New System.Drawing.Size(43, 14)
        Me.lblIndex.TabIndex = 18
        Me.lblIndex.Text = "Label7"
        '
        'frmViewHinweis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(225, 208)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblIndex)
        Me.Controls.Add(Me.lblB1)
        Me.Controls.Add(Me.lblB2)
        Me.Controls.Add(Me.lblB3)
        Me.Controls.Add(Me.lblB4)
        Me.Controls.Add(Me.lblUnit)
        Me.Controls.Add(Me.lblForm)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblInt)
        Me.Controls.Add(Me.lblNo)
        Me.Controls.Add(Me.lblWL4)
        Me.Controls.Add(Me.lblWL3)
        Me.Controls.Add(Me.lblWL2)
        Me.Controls.Add(Me.lblWL1)
        Me.Controls.Add(Me.lblName)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmViewHinweis"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmViewHinweis"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Public WithEvents lblName As System.Windows.Forms.Label
	Public WithEvents lblWL1 As System.Windows.Forms.Label
	Public WithEvents lblWL2 As System.Windows.Forms.Label
	Public WithEvents lblWL3 As System.Windows.Forms.Label
	Public WithEvents lblWL4 As System.Windows.Forms.Label
	Public WithEvents lblNo As System.Windows.Forms.Label
	Public WithEvents lblInt As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents lblForm As System.Windows.Forms.Label
	Public WithEvents lblUnit As System.Windows.Forms.Label
	Public WithEvents lblB4 As System.Windows.Forms.Label
	Public WithEvents lblB3 As System.Windows.Forms.Label
	Public WithEvents lblB2 As System.Windows.Forms.Label
	Public WithEvents lblB1 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblIndex As System.Windows.Forms.Label
#End Region 
End Class
