<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DCRedit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.miFile = New System.Windows.Forms.ToolStripMenuItem
        Me.miLoad = New System.Windows.Forms.ToolStripMenuItem
        Me.miSFsave = New System.Windows.Forms.ToolStripMenuItem
        Me.miSFclose = New System.Windows.Forms.ToolStripMenuItem
        Me.miSFsaveM = New System.Windows.Forms.ToolStripMenuItem
        Me.miEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.miNewLang = New System.Windows.Forms.ToolStripMenuItem
        Me.miDelLang = New System.Windows.Forms.ToolStripMenuItem
        Me.miNewField = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog
        Me.dgvSprache = New System.Windows.Forms.DataGridView
        Me.miEditLang = New System.Windows.Forms.ToolStripMenuItem
        Me.miTerminate = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuStrip1.SuspendLayout()
        CType(Me.dgvSprache, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miFile, Me.miEdit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(563, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'miFile
        '
        Me.miFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miLoad, Me.miSFsave, Me.miSFclose, Me.miSFsaveM, Me.ToolStripSeparator1, Me.miTerminate})
        Me.miFile.Name = "miFile"
        Me.miFile.Size = New System.Drawing.Size(44, 20)
        Me.miFile.Text = "Datei"
        '
        'miLoad
        '
        Me.miLoad.Name = "miLoad"
        Me.miLoad.Size = New System.Drawing.Size(196, 22)
        Me.miLoad.Text = "Vorlage laden"
        '
        'miSFsave
        '
        Me.miSFsave.Enabled = False
        Me.miSFsave.Name = "miSFsave"
        Me.miSFsave.Size = New System.Drawing.Size(196, 22)
        Me.miSFsave.Text = "Sprachfile speichern"
        '
        'miSFclose
        '
        Me.miSFclose.Enabled = False
        Me.miSFclose.Name = "miSFclose"
        Me.miSFclose.Size = New System.Drawing.Size(196, 22)
        Me.miSFclose.Text = "Sprachfile schließen"
        '
        'miSFsaveM
        '
        Me.miSFsaveM.Enabled = False
        Me.miSFsaveM.Name = "miSFsaveM"
        Me.miSFsaveM.Size = New System.Drawing.Size(196, 22)
        Me.miSFsaveM.Text = "Sprachfile speichern ..."
        '
        'miEdit
        '
        Me.miEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miNewLang, Me.miDelLang, Me.miNewField, Me.miEditLang})
        Me.miEdit.Enabled = False
        Me.miEdit.Name = "miEdit"
        Me.miEdit.Size = New System.Drawing.Size(71, 20)
        Me.miEdit.Text = "Bearbeiten"
        '
        'miNewLang
        '
        Me.miNewLang.Name = "miNewLang"
        Me.miNewLang.Size = New System.Drawing.Size(203, 22)
        Me.miNewLang.Text = "Neue Sprache"
        '
        'miDelLang
        '
        Me.miDelLang.Name = "miDelLang"
        Me.miDelLang.Size = New System.Drawing.Size(203, 22)
        Me.miDelLang.Text = "Sprache löschen"
        '
        'miNewField
        '
        Me.miNewField.Name = "miNewField"
        Me.miNewField.Size = New System.Drawing.Size(203, 22)
        Me.miNewField.Text = "Neue Felder ermöglichen"
        '
        'OpenFile
        '
        Me.OpenFile.FileName = "OpenFileDialog1"
        '
        'dgvSprache
        '
        Me.dgvSprache.AllowUserToAddRows = False
        Me.dgvSprache.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSprache.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSprache.Location = New System.Drawing.Point(0, 24)
        Me.dgvSprache.Name = "dgvSprache"
        Me.dgvSprache.Size = New System.Drawing.Size(563, 502)
        Me.dgvSprache.TabIndex = 1
        '
        'miEditLang
        '
        Me.miEditLang.Name = "miEditLang"
        Me.miEditLang.Size = New System.Drawing.Size(203, 22)
        Me.miEditLang.Text = "Edit"
        '
        'miTerminate
        '
        Me.miTerminate.Name = "miTerminate"
        Me.miTerminate.Size = New System.Drawing.Size(196, 22)
        Me.miTerminate.Text = "ToolStripMenuItem1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(193, 6)
        '
        'DCRedit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(563, 526)
        Me.Controls.Add(Me.dgvSprache)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "DCRedit"
        Me.Text = "GARDADEX SprachTool"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.dgvSprache, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents miFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miLoad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miSFsave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dgvSprache As System.Windows.Forms.DataGridView
    Friend WithEvents miEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miNewLang As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDelLang As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miSFclose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miSFsaveM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miNewField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miEditLang As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miTerminate As System.Windows.Forms.ToolStripMenuItem

End Class
