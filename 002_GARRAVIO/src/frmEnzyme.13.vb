' Resets the form's shared Seite value to zero when either print document finishes printing.
Imports CounterpartInterface
Imports System.Data.OracleClient
Imports BaseDataObjects


Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument2_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument2.EndPrint, PrintDocument1.EndPrint
        ' One handler serves both documents, so the next job of either starts with Seite at zero.
        Seite = 0
    End Sub


End Class
