Partial Class frmUVIS
    Inherits System.Windows.Forms.Form

    Friend WithEvents mn_Ocolour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mn_Obrewery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mn_Oencymatic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mn_O2online As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mn_O2offline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnImportStick As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mn_Odevicetest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents mnBioScan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnSonder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnProbenwechsler As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnBatchList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripStatusLabel17 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripStatusLabel18 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnIQK As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnAnisidinzahl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnFensterAnordnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents mnStandardSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnAllgemeinEinstellungen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnScanEinstellungen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnRGB2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnWartung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnAdressen2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnCompanyName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnLIMS2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnCocaCola As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnCieLab As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReadFromStick As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnScanSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMultiWL As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSampleList As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAutosampler As System.Windows.Forms.ToolStripButton
    Friend WithEvents mn_Omethod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnColaFaktor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnColaMessen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel19 As System.Windows.Forms.ToolStripStatusLabel

    Friend WithEvents SECOMAMSCNFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnAbleitung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnCDFspeichernAls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnWeinScan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tstlstScanExport1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tstlstScanExport2 As System.Windows.Forms.ToolStripComboBox
End Class
