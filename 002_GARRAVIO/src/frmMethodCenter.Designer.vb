Partial Class frmMethodCenter
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMethodCenter))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdCopyLeft = New System.Windows.Forms.Button
        Me.cmdPrintLeft = New System.Windows.Forms.Button
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.cmdAlle1 = New System.Windows.Forms.Button
        Me.cmdNew_1 = New System.Windows.Forms.Button
        Me.cmdEdit_1 = New System.Windows.Forms.Button
        Me.cmdDeleteDatabaseRow = New System.Windows.Forms.Button
        Me.cmdAusführen = New System.Windows.Forms.Button
        Me.cmdDatenBankLöschen = New System.Windows.Forms.Button
        Me.DataGrid1 = New System.Windows.Forms.DataGridView
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmCopyToPhotometer = New System.Windows.Forms.ToolStripMenuItem
        Me.cmEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.cmLoeschen = New System.Windows.Forms.ToolStripMenuItem
        Me.cmNew = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.cmPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.cmCopyToClipBoard = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmCopyDatabaseTo = New System.Windows.Forms.ToolStripMenuItem
        Me.cmRecover = New System.Windows.Forms.ToolStripMenuItem
        Me.cmCopyDatabaseToAndDecrypt = New System.Windows.Forms.ToolStripMenuItem
        Me.cmRestoreDeleted = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdCopyRight = New System.Windows.Forms.Button
        Me.cmdPrintRight = New System.Windows.Forms.Button
        Me.cmdAlle2 = New System.Windows.Forms.Button
        Me.cmdDeletePhotometerRow = New System.Windows.Forms.Button
        Me.cmdNew_2 = New System.Windows.Forms.Button
        Me.cmdPhotometerLöschen = New System.Windows.Forms.Button
        Me.cmdEdit_2 = New System.Windows.Forms.Button
        Me.DataGrid2 = New System.Windows.Forms.DataGridView
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cm2CopyToDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.cm2CopyAndDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.cm2Edit = New System.Windows.Forms.ToolStripMenuItem
        Me.cm2New = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.cm2CopyToClipBoard = New System.Windows.Forms.ToolStripMenuItem
        Me.cm2Print = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.cm2Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cmdReload = New System.Windows.Forms.Button
        Me.cmdCopyToDatabase = New System.Windows.Forms.Button
        Me.cmdMethodeSpeichern = New System.Windows.Forms.Button
        Me.cmdMethodeLöschen = New System.Windows.Forms.Button
        Me.cmdBeenden = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblToolTip = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdCopyLeft)
        Me.GroupBox1.Controls.Add(Me.cmdPrintLeft)
        Me.GroupBox1.Controls.Add(Me.cmdAbbrechen)
        Me.GroupBox1.Controls.Add(Me.cmdAlle1)
        Me.GroupBox1.Controls.Add(Me.cmdNew_1)
        Me.GroupBox1.Controls.Add(Me.cmdEdit_1)
        Me.GroupBox1.Controls.Add(Me.cmdDeleteDatabaseRow)
        Me.GroupBox1.Controls.Add(Me.cmdAusführen)
        Me.GroupBox1.Controls.Add(Me.cmdDatenBankLöschen)
        Me.GroupBox1.Controls.Add(Me.DataGrid1)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(14, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(410, 496)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'cmdCopyLeft
        '
        Me.cmdCopyLeft.Image = Global.GARRAVIO.My.Resources.Resources.copy
        Me.cmdCopyLeft.Location = New System.Drawing.Point(92, 440)
        Me.cmdCopyLeft.Name = "cmdCopyLeft"
        Me.cmdCopyLeft.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopyLeft.TabIndex = 1020
        Me.cmdCopyLeft.UseVisualStyleBackColor = True
        '
        'cmdPrintLeft
        '
        Me.cmdPrintLeft.Image = Global.GARRAVIO.My.Resources.Resources.drucker
        Me.cmdPrintLeft.Location = New System.Drawing.Point(49, 440)
        Me.cmdPrintLeft.Name = "cmdPrintLeft"
        Me.cmdPrintLeft.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrintLeft.TabIndex = 1010
        Me.cmdPrintLeft.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = Global.GARRAVIO.My.Resources.Resources.halt1
        Me.cmdAbbrechen.Location = New System.Drawing.Point(6, 440)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 1000
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdAlle1
        '
        Me.cmdAlle1.Image = Global.GARRAVIO.My.Resources.Resources.selectall
        Me.cmdAlle1.Location = New System.Drawing.Point(307, 440)
        Me.cmdAlle1.Name = "cmdAlle1"
        Me.cmdAlle1.Size = New System.Drawing.Size(40, 40)
        Me.cmdAlle1.TabIndex = 1070
        Me.cmdAlle1.Text = "-"
        Me.cmdAlle1.UseVisualStyleBackColor = True
        '
        'cmdNew_1
        '
        Me.cmdNew_1.Image = CType(resources.GetObject("cmdNew_1.Image"), System.Drawing.Image)
        Me.cmdNew_1.Location = New System.Drawing.Point(178, 440)
        Me.cmdNew_1.Name = "cmdNew_1"
        Me.cmdNew_1.Size = New System.Drawing.Size(40, 40)
        Me.cmdNew_1.TabIndex = 1040
        Me.cmdNew_1.UseVisualStyleBackColor = True
        '
        'cmdEdit_1
        '
        Me.cmdEdit_1.Image = Global.GARRAVIO.My.Resources.Resources.bearbeiten
        Me.cmdEdit_1.Location = New System.Drawing.Point(221, 440)
        Me.cmdEdit_1.Name = "cmdEdit_1"
        Me.cmdEdit_1.Size = New System.Drawing.Size(40, 40)
        Me.cmdEdit_1.TabIndex = 1050
        Me.cmdEdit_1.UseVisualStyleBackColor = True
        '
        'cmdDeleteDatabaseRow
        '
        Me.cmdDeleteDatabaseRow.Image = Global.GARRAVIO.My.Resources.Resources.delrow
        Me.cmdDeleteDatabaseRow.Location = New System.Drawing.Point(264, 440)
        Me.cmdDeleteDatabaseRow.Name = "cmdDeleteDatabaseRow"
        Me.cmdDeleteDatabaseRow.Size = New System.Drawing.Size(40, 40)
        Me.cmdDeleteDatabaseRow.TabIndex = 1060
        Me.cmdDeleteDatabaseRow.Text = "-"
        Me.cmdDeleteDatabaseRow.UseVisualStyleBackColor = True
        '
        'cmdAusführen
        '
        Me.cmdAusführen.Image = CType(resources.GetObject("cmdAusführen.Image"), System.Drawing.Image)
        Me.cmdAusführen.Location = New System.Drawing.Point(135, 440)
        Me.cmdAusführen.Name = "cmdAusführen"
        Me.cmdAusführen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAusführen.TabIndex = 1030
        Me.cmdAusführen.UseVisualStyleBackColor = True
        '
        'cmdDatenBankLöschen
        '
        Me.cmdDatenBankLöschen.Image = Global.GARRAVIO.My.Resources.Resources.Muell
        Me.cmdDatenBankLöschen.Location = New System.Drawing.Point(350, 440)
        Me.cmdDatenBankLöschen.Name = "cmdDatenBankLöschen"
        Me.cmdDatenBankLöschen.Size = New System.Drawing.Size(40, 40)
        Me.cmdDatenBankLöschen.TabIndex = 1080
        Me.cmdDatenBankLöschen.UseVisualStyleBackColor = True
        '
        'DataGrid1
        '
        Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGrid1.Location = New System.Drawing.Point(6, 22)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGrid1.Size = New System.Drawing.Size(388, 412)
        Me.DataGrid1.TabIndex = 90
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmCopyToPhotometer, Me.cmEdit, Me.cmLoeschen, Me.cmNew, Me.ToolStripSeparator2, Me.cmPrint, Me.cmCopyToClipBoard, Me.ToolStripSeparator1, Me.cmCopyDatabaseTo, Me.cmRecover, Me.cmCopyDatabaseToAndDecrypt, Me.cmRestoreDeleted})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(306, 236)
        '
        'cmCopyToPhotometer
        '
        Me.cmCopyToPhotometer.Name = "cmCopyToPhotometer"
        Me.cmCopyToPhotometer.Size = New System.Drawing.Size(305, 22)
        Me.cmCopyToPhotometer.Text = "ins Photometer kopieren"
        '
        'cmEdit
        '
        Me.cmEdit.Name = "cmEdit"
        Me.cmEdit.Size = New System.Drawing.Size(305, 22)
        Me.cmEdit.Text = "Editieren"
        '
        'cmLoeschen
        '
        Me.cmLoeschen.Name = "cmLoeschen"
        Me.cmLoeschen.Size = New System.Drawing.Size(305, 22)
        Me.cmLoeschen.Text = "aus Datenbank löschen"
        '
        'cmNew
        '
        Me.cmNew.Name = "cmNew"
        Me.cmNew.Size = New System.Drawing.Size(305, 22)
        Me.cmNew.Text = "neue Methode anlegen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(302, 6)
        '
        'cmPrint
        '
        Me.cmPrint.Name = "cmPrint"
        Me.cmPrint.Size = New System.Drawing.Size(305, 22)
        Me.cmPrint.Text = "Methode drucken"
        '
        'cmCopyToClipBoard
        '
        Me.cmCopyToClipBoard.Name = "cmCopyToClipBoard"
        Me.cmCopyToClipBoard.Size = New System.Drawing.Size(305, 22)
        Me.cmCopyToClipBoard.Text = "Methode in Zwischenablage kopieren"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(302, 6)
        '
        'cmCopyDatabaseTo
        '
        Me.cmCopyDatabaseTo.Name = "cmCopyDatabaseTo"
        Me.cmCopyDatabaseTo.Size = New System.Drawing.Size(305, 22)
        Me.cmCopyDatabaseTo.Text = "XML Datenbank kopieren nach"
        '
        'cmRecover
        '
        Me.cmRecover.Name = "cmRecover"
        Me.cmRecover.Size = New System.Drawing.Size(305, 22)
        Me.cmRecover.Text = "XML Datenbank wiederherstellen"
        '
        'cmCopyDatabaseToAndDecrypt
        '
        Me.cmCopyDatabaseToAndDecrypt.Name = "cmCopyDatabaseToAndDecrypt"
        Me.cmCopyDatabaseToAndDecrypt.Size = New System.Drawing.Size(305, 22)
        Me.cmCopyDatabaseToAndDecrypt.Text = "XML Datenbank kopieren und entschlüsseln"
        '
        'cmRestoreDeleted
        '
        Me.cmRestoreDeleted.Name = "cmRestoreDeleted"
        Me.cmRestoreDeleted.Size = New System.Drawing.Size(305, 22)
        Me.cmRestoreDeleted.Text = "gelöschte wiederherstellen"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdCopyRight)
        Me.GroupBox2.Controls.Add(Me.cmdPrintRight)
        Me.GroupBox2.Controls.Add(Me.cmdAlle2)
        Me.GroupBox2.Controls.Add(Me.cmdDeletePhotometerRow)
        Me.GroupBox2.Controls.Add(Me.cmdNew_2)
        Me.GroupBox2.Controls.Add(Me.cmdPhotometerLöschen)
        Me.GroupBox2.Controls.Add(Me.cmdEdit_2)
        Me.GroupBox2.Controls.Add(Me.DataGrid2)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(508, 15)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(410, 496)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'cmdCopyRight
        '
        Me.cmdCopyRight.Image = Global.GARRAVIO.My.Resources.Resources.copy
        Me.cmdCopyRight.Location = New System.Drawing.Point(140, 440)
        Me.cmdCopyRight.Name = "cmdCopyRight"
        Me.cmdCopyRight.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopyRight.TabIndex = 3010
        Me.cmdCopyRight.UseVisualStyleBackColor = True
        '
        'cmdPrintRight
        '
        Me.cmdPrintRight.Image = Global.GARRAVIO.My.Resources.Resources.drucker
        Me.cmdPrintRight.Location = New System.Drawing.Point(97, 440)
        Me.cmdPrintRight.Name = "cmdPrintRight"
        Me.cmdPrintRight.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrintRight.TabIndex = 3000
        Me.cmdPrintRight.UseVisualStyleBackColor = True
        '
        'cmdAlle2
        '
        Me.cmdAlle2.Image = Global.GARRAVIO.My.Resources.Resources.selectall
        Me.cmdAlle2.Location = New System.Drawing.Point(318, 440)
        Me.cmdAlle2.Name = "cmdAlle2"
        Me.cmdAlle2.Size = New System.Drawing.Size(41, 40)
        Me.cmdAlle2.TabIndex = 3050
        Me.cmdAlle2.Text = "-"
        Me.cmdAlle2.UseVisualStyleBackColor = True
        '
        'cmdDeletePhotometerRow
        '
        Me.cmdDeletePhotometerRow.Image = Global.GARRAVIO.My.Resources.Resources.delrow
        Me.cmdDeletePhotometerRow.Location = New System.Drawing.Point(273, 440)
        Me.cmdDeletePhotometerRow.Name = "cmdDeletePhotometerRow"
        Me.cmdDeletePhotometerRow.Size = New System.Drawing.Size(41, 40)
        Me.cmdDeletePhotometerRow.TabIndex = 3040
        Me.cmdDeletePhotometerRow.Text = "-"
        Me.cmdDeletePhotometerRow.UseVisualStyleBackColor = True
        '
        'cmdNew_2
        '
        Me.cmdNew_2.Image = Global.GARRAVIO.My.Resources.Resources.newmethod
        Me.cmdNew_2.Location = New System.Drawing.Point(183, 440)
        Me.cmdNew_2.Name = "cmdNew_2"
        Me.cmdNew_2.Size = New System.Drawing.Size(41, 40)
        Me.cmdNew_2.TabIndex = 3020
        Me.cmdNew_2.UseVisualStyleBackColor = True
        '
        'cmdPhotometerLöschen
        '
        Me.cmdPhotometerLöschen.Image = Global.GARRAVIO.My.Resources.Resources.Muell
        Me.cmdPhotometerLöschen.Location = New System.Drawing.Point(363, 440)
        Me.cmdPhotometerLöschen.Name = "cmdPhotometerLöschen"
        Me.cmdPhotometerLöschen.Size = New System.Drawing.Size(41, 40)
        Me.cmdPhotometerLöschen.TabIndex = 3060
        Me.cmdPhotometerLöschen.UseVisualStyleBackColor = True
        '
        'cmdEdit_2
        '
        Me.cmdEdit_2.Image = Global.GARRAVIO.My.Resources.Resources.bearbeiten
        Me.cmdEdit_2.Location = New System.Drawing.Point(228, 440)
        Me.cmdEdit_2.Name = "cmdEdit_2"
        Me.cmdEdit_2.Size = New System.Drawing.Size(41, 40)
        Me.cmdEdit_2.TabIndex = 3030
        Me.cmdEdit_2.UseVisualStyleBackColor = True
        '
        'DataGrid2
        '
        Me.DataGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid2.ContextMenuStrip = Me.ContextMenuStrip2
        Me.DataGrid2.Location = New System.Drawing.Point(16, 22)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGrid2.Size = New System.Drawing.Size(388, 415)
        Me.DataGrid2.TabIndex = 390
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cm2CopyToDatabase, Me.cm2CopyAndDelete, Me.ToolStripSeparator3, Me.cm2Edit, Me.cm2New, Me.ToolStripSeparator4, Me.cm2CopyToClipBoard, Me.cm2Print, Me.ToolStripSeparator5, Me.cm2Delete})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(262, 176)
        '
        'cm2CopyToDatabase
        '
        Me.cm2CopyToDatabase.Name = "cm2CopyToDatabase"
        Me.cm2CopyToDatabase.Size = New System.Drawing.Size(261, 22)
        Me.cm2CopyToDatabase.Text = "in Datenbank kopieren"
        '
        'cm2CopyAndDelete
        '
        Me.cm2CopyAndDelete.Name = "cm2CopyAndDelete"
        Me.cm2CopyAndDelete.Size = New System.Drawing.Size(261, 22)
        Me.cm2CopyAndDelete.Text = "in Datenbank kopieren und löschen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(258, 6)
        '
        'cm2Edit
        '
        Me.cm2Edit.Name = "cm2Edit"
        Me.cm2Edit.Size = New System.Drawing.Size(261, 22)
        Me.cm2Edit.Text = "Methode editieren"
        '
        'cm2New
        '
        Me.cm2New.Name = "cm2New"
        Me.cm2New.Size = New System.Drawing.Size(261, 22)
        Me.cm2New.Text = "neue Methode anlegen"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(258, 6)
        '
        'cm2CopyToClipBoard
        '
        Me.cm2CopyToClipBoard.Name = "cm2CopyToClipBoard"
        Me.cm2CopyToClipBoard.Size = New System.Drawing.Size(261, 22)
        Me.cm2CopyToClipBoard.Text = "in Zwischenablage kopieren"
        '
        'cm2Print
        '
        Me.cm2Print.Name = "cm2Print"
        Me.cm2Print.Size = New System.Drawing.Size(261, 22)
        Me.cm2Print.Text = "Druckt eine Methode"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(258, 6)
        '
        'cm2Delete
        '
        Me.cm2Delete.Name = "cm2Delete"
        Me.cm2Delete.Size = New System.Drawing.Size(261, 22)
        Me.cm2Delete.Text = "aus Photometer löschen"
        '
        'cmdReload
        '
        Me.cmdReload.Image = Global.GARRAVIO.My.Resources.Resources.readfromphotometer
        Me.cmdReload.Location = New System.Drawing.Point(443, 54)
        Me.cmdReload.Name = "cmdReload"
        Me.cmdReload.Size = New System.Drawing.Size(40, 40)
        Me.cmdReload.TabIndex = 2000
        Me.cmdReload.UseVisualStyleBackColor = True
        '
        'cmdCopyToDatabase
        '
        Me.cmdCopyToDatabase.Image = Global.GARRAVIO.My.Resources.Resources.arrow_green_left
        Me.cmdCopyToDatabase.Location = New System.Drawing.Point(443, 254)
        Me.cmdCopyToDatabase.Name = "cmdCopyToDatabase"
        Me.cmdCopyToDatabase.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopyToDatabase.TabIndex = 2020
        Me.cmdCopyToDatabase.UseVisualStyleBackColor = True
        '
        'cmdMethodeSpeichern
        '
        Me.cmdMethodeSpeichern.Image = CType(resources.GetObject("cmdMethodeSpeichern.Image"), System.Drawing.Image)
        Me.cmdMethodeSpeichern.Location = New System.Drawing.Point(443, 154)
        Me.cmdMethodeSpeichern.Name = "cmdMethodeSpeichern"
        Me.cmdMethodeSpeichern.Size = New System.Drawing.Size(40, 40)
        Me.cmdMethodeSpeichern.TabIndex = 2010
        Me.cmdMethodeSpeichern.UseVisualStyleBackColor = True
        '
        'cmdMethodeLöschen
        '
        Me.cmdMethodeLöschen.Image = CType(resources.GetObject("cmdMethodeLöschen.Image"), System.Drawing.Image)
        Me.cmdMethodeLöschen.Location = New System.Drawing.Point(443, 354)
        Me.cmdMethodeLöschen.Name = "cmdMethodeLöschen"
        Me.cmdMethodeLöschen.Size = New System.Drawing.Size(40, 40)
        Me.cmdMethodeLöschen.TabIndex = 2030
        Me.cmdMethodeLöschen.UseVisualStyleBackColor = True
        '
        'cmdBeenden
        '
        Me.cmdBeenden.Image = CType(resources.GetObject("cmdBeenden.Image"), System.Drawing.Image)
        Me.cmdBeenden.Location = New System.Drawing.Point(443, 455)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(40, 40)
        Me.cmdBeenden.TabIndex = 2040
        Me.cmdBeenden.UseVisualStyleBackColor = True
        '
        'lblToolTip
        '
        Me.lblToolTip.AutoSize = True
        Me.lblToolTip.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolTip.ForeColor = System.Drawing.Color.Navy
        Me.lblToolTip.Location = New System.Drawing.Point(16, 520)
        Me.lblToolTip.Name = "lblToolTip"
        Me.lblToolTip.Size = New System.Drawing.Size(51, 16)
        Me.lblToolTip.TabIndex = 2041
        Me.lblToolTip.Text = "Label1"
        '
        'frmMethodCenter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(930, 543)
        Me.Controls.Add(Me.lblToolTip)
        Me.Controls.Add(Me.cmdReload)
        Me.Controls.Add(Me.cmdCopyToDatabase)
        Me.Controls.Add(Me.cmdMethodeSpeichern)
        Me.Controls.Add(Me.cmdMethodeLöschen)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMethodCenter"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmMethodCenter"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
