Partial Class frmUVIS
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel6 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnScan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnScannen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnScanoeffnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnScandrucken As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnScanmethodeoeffnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnScanExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnScanascii As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnScanexcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnMessen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnOffline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnOnline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnInfo2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnInfoUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnCDFspeichern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel7 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel8 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel9 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnAlleScansLoeschen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnSaveANDI As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnMessen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnScan As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnLesen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEnde As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOeffnen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDeletePrScan As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnPrScanLoeschen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel10 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel11 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnFenster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnFensterÖffnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnBerichtOeffnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnStatistik As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents mnMethode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnNeuScannen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnNeuNull As System.Windows.Forms.ToolStripMenuItem
End Class
