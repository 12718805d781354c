<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHash
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                Call CleanUp()
                If components IsNot Nothing Then components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHash))
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtEingabe = New System.Windows.Forms.TextBox
        Me.txtHash = New System.Windows.Forms.TextBox
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(497, 18)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 101
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'txtEingabe
        '
        Me.txtEingabe.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEingabe.Location = New System.Drawing.Point(14, 27)
        Me.txtEingabe.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtEingabe.Multiline = True
        Me.txtEingabe.Name = "txtEingabe"
        Me.txtEingabe.Size = New System.Drawing.Size(465, 42)
        Me.txtEingabe.TabIndex = 103
        '
        'txtHash
        '
        Me.txtHash.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHash.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHash.Location = New System.Drawing.Point(14, 96)
        Me.txtHash.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtHash.Multiline = True
        Me.txtHash.Name = "txtHash"
        Me.txtHash.Size = New System.Drawing.Size(465, 66)
        Me.txtHash.TabIndex = 104
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Image = CType(resources.GetObject("cmdBeenden.Image"), System.Drawing.Image)
        Me.cmdBeenden.Location = New System.Drawing.Point(497, 122)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 4202
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(497, 70)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 4203
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'frmHash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(555, 183)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.txtHash)
        Me.Controls.Add(Me.txtEingabe)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHash"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "v"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents txtEingabe As System.Windows.Forms.TextBox
    Public WithEvents txtHash As System.Windows.Forms.TextBox
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents cmdCopy As System.Windows.Forms.Button
End Class
