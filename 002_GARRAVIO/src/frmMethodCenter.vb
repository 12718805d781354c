' Partial form class that keeps a reference to an frmUVIS parent, a DataView and a frmViewHinweis
' window, and declares its context-menu items; on disposal it runs CleanUP before releasing the
' component container.
Imports System.Data
Imports System.Math
Imports System.Threading
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMethodCenter
    Inherits System.Windows.Forms.Form

#Region " Eigenschaften "

    Dim MyParent As frmUVIS

    Dim dv1 As DataView
    Dim Hinweisfenster As frmViewHinweis

#End Region

#Region " Vom Windows Form Designer verwendeter Code "

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            ' CleanUP runs only when disposing is true and the components container exists, so a
            ' form without that container skips it; it runs before the components are disposed.
            CleanUP()
            components.Dispose()
        End If
        ' The base disposal runs on every call, whatever the flag.
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cm2CopyToClipBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cm2Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cm2Print As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmCopyDatabaseToAndDecrypt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmRestoreDeleted As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmRecover As ToolStripMenuItem

#End Region

End Class
