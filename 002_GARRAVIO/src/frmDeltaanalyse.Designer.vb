<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeltaanalyse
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
        Me.lblRefName = New System.Windows.Forms.Label
        Me.dgvDelta = New System.Windows.Forms.DataGridView
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.dgvDelta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblRefName
        '
        Me.lblRefName.AutoSize = True
        Me.lblRefName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefName.ForeColor = System.Drawing.Color.Navy
        Me.lblRefName.Location = New System.Drawing.Point(12, 12)
        Me.lblRefName.Name = "lblRefName"
        Me.lblRefName.Size = New System.Drawing.Size(75, 16)
        Me.lblRefName.TabIndex = 0
        Me.lblRefName.Text = "lblRefName"
        '
        'dgvDelta
        '
        Me.dgvDelta.AllowUserToAddRows = False
        Me.dgvDelta.AllowUserToDeleteRows = False
        Me.dgvDelta.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvDelta.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvDelta.BackgroundColor = System.Drawing.SystemColors.ControlLight
        Me.dgvDelta.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDelta.Location = New System.Drawing.Point(12, 40)
        Me.dgvDelta.Name = "dgvDelta"
        Me.dgvDelta.ReadOnly = True
        Me.dgvDelta.RowHeadersVisible = False
        Me.dgvDelta.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvDelta.Size = New System.Drawing.Size(960, 440)
        Me.dgvDelta.TabIndex = 1
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBeenden.Image = My.Resources.Resources.ende
        Me.cmdBeenden.Location = New System.Drawing.Point(932, 490)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 2
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'frmDeltaanalyse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(984, 542)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.dgvDelta)
        Me.Controls.Add(Me.lblRefName)
        Me.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDeltaanalyse"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmDeltaanalyse"
        CType(Me.dgvDelta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lblRefName As System.Windows.Forms.Label
    Public WithEvents dgvDelta As System.Windows.Forms.DataGridView
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
