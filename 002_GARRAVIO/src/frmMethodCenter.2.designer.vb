Partial Class frmMethodCenter
    Inherits System.Windows.Forms.Form

    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView

    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents cmdMethodeLöschen As System.Windows.Forms.Button
    Public WithEvents cmdMethodeSpeichern As System.Windows.Forms.Button
    Public WithEvents cmdNew_1 As System.Windows.Forms.Button
    Public WithEvents cmdEdit_1 As System.Windows.Forms.Button
    Public WithEvents cmdDeleteDatabaseRow As System.Windows.Forms.Button
    Public WithEvents cmdAusführen As System.Windows.Forms.Button
    Public WithEvents cmdDatenBankLöschen As System.Windows.Forms.Button
    Public WithEvents cmdNew_2 As System.Windows.Forms.Button
    Public WithEvents cmdPhotometerLöschen As System.Windows.Forms.Button
    Public WithEvents cmdEdit_2 As System.Windows.Forms.Button
    Public WithEvents cmdCopyToDatabase As System.Windows.Forms.Button
    Public WithEvents cmdDeletePhotometerRow As System.Windows.Forms.Button
    Public WithEvents cmdAlle1 As System.Windows.Forms.Button
    Public WithEvents cmdAlle2 As System.Windows.Forms.Button
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button

    Public WithEvents cmdCopyLeft As System.Windows.Forms.Button
    Public WithEvents cmdPrintLeft As System.Windows.Forms.Button
    Public WithEvents cmdCopyRight As System.Windows.Forms.Button
    Public WithEvents cmdPrintRight As System.Windows.Forms.Button
    Public WithEvents cmdReload As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lblToolTip As System.Windows.Forms.Label
    Public WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Public WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Public WithEvents cmCopyToPhotometer As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmEdit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmLoeschen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmNew As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmCopyDatabaseTo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cmPrint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmCopyToClipBoard As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cm2CopyToDatabase As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm2CopyAndDelete As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cm2Edit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm2New As System.Windows.Forms.ToolStripMenuItem
End Class
