<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatchList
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBatchList))
        Me.DGV = New System.Windows.Forms.DataGridView()
        Me.cmdBeenden = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdÖffnen = New System.Windows.Forms.Button()
        Me.cmdSpeichern = New System.Windows.Forms.Button()
        Me.cmdAll = New System.Windows.Forms.Button()
        Me.txtAll = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGV
        '
        Me.DGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV.Location = New System.Drawing.Point(14, 15)
        Me.DGV.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DGV.Name = "DGV"
        Me.DGV.Size = New System.Drawing.Size(732, 530)
        Me.DGV.TabIndex = 0
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Image = CType(resources.GetObject("cmdBeenden.Image"), System.Drawing.Image)
        Me.cmdBeenden.Location = New System.Drawing.Point(788, 495)
        Me.cmdBeenden.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 2041
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Image = My.Resources.Resources.Muell
        Me.cmdDelete.Location = New System.Drawing.Point(788, 436)
        Me.cmdDelete.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(40, 40)
        Me.cmdDelete.TabIndex = 2042
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdÖffnen
        '
        Me.cmdÖffnen.Image = My.Resources.Resources.load
        Me.cmdÖffnen.Location = New System.Drawing.Point(788, 324)
        Me.cmdÖffnen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdÖffnen.Name = "cmdÖffnen"
        Me.cmdÖffnen.Size = New System.Drawing.Size(40, 40)
        Me.cmdÖffnen.TabIndex = 2043
        Me.cmdÖffnen.UseVisualStyleBackColor = True
        '
        'cmdSpeichern
        '
        Me.cmdSpeichern.Image = My.Resources.Resources.save
        Me.cmdSpeichern.Location = New System.Drawing.Point(788, 259)
        Me.cmdSpeichern.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdSpeichern.Name = "cmdSpeichern"
        Me.cmdSpeichern.Size = New System.Drawing.Size(40, 40)
        Me.cmdSpeichern.TabIndex = 2044
        Me.cmdSpeichern.UseVisualStyleBackColor = True
        '
        'cmdAll
        '
        Me.cmdAll.Image = My.Resources.Resources.selectall
        Me.cmdAll.Location = New System.Drawing.Point(788, 113)
        Me.cmdAll.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdAll.Name = "cmdAll"
        Me.cmdAll.Size = New System.Drawing.Size(40, 40)
        Me.cmdAll.TabIndex = 2045
        Me.cmdAll.UseVisualStyleBackColor = True
        '
        'txtAll
        '
        Me.txtAll.Location = New System.Drawing.Point(788, 84)
        Me.txtAll.Name = "txtAll"
        Me.txtAll.Size = New System.Drawing.Size(39, 22)
        Me.txtAll.TabIndex = 2046
        Me.txtAll.Text = "1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(769, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 16)
        Me.Label1.TabIndex = 2047
        Me.Label1.Text = "Label1"
        '
        'cmdOK
        '
        Me.cmdOK.Image = My.Resources.Resources.ok
        Me.cmdOK.Location = New System.Drawing.Point(788, 177)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(40, 40)
        Me.cmdOK.TabIndex = 2048
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmBatchList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(910, 558)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtAll)
        Me.Controls.Add(Me.cmdAll)
        Me.Controls.Add(Me.cmdSpeichern)
        Me.Controls.Add(Me.cmdÖffnen)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.DGV)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBatchList"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmBatchList"
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents DGV As System.Windows.Forms.DataGridView
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdÖffnen As System.Windows.Forms.Button
    Public WithEvents cmdSpeichern As System.Windows.Forms.Button
    Public WithEvents cmdAll As System.Windows.Forms.Button
    Public WithEvents txtAll As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cmdOK As System.Windows.Forms.Button
End Class
