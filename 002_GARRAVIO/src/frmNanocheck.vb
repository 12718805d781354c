Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmNanocheck
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private MyParent As frmUVIS


    ''' <summary>
    ''' ds, dt and row keep their values from one event handler to the next until they are
    ''' reassigned.
    ''' </summary>
    Dim ds As DataSet
    Dim dt As DataTable
    Dim row As DataRow

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form release its handle and child controls even when
        ' CleanUp or components.Dispose throws.
        Try
            ' CleanUp runs only on an explicit Dispose call; a finalizer pass with disposing False
            ' skips it.
            If disposing Then
                CleanUp()
                If components IsNot Nothing Then components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
