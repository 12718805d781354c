' Designer part of the form, holding references to related forms, two MethodParameter values and
' two fonts; its Dispose runs CleanUp before it releases the designer components.
Imports Microsoft.Office.Interop
Imports System.Globalization
Imports System.Resources

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmCreateMethod
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private MyParent As frmUVIS
    Private Method As frmUVIS.MethodParameter
    Private NewMethod As frmUVIS.MethodParameter
    Private ElternFormular As frmMethodCenter

    Private nFont As Font
    Private fFont As Font

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            ' Runs only on explicit disposal with a non-null container, so finalizer-driven or
            ' container-less disposal skips CleanUp.
            CleanUp()
            components.Dispose()
        End If
        ' Base disposal runs in every case, whatever the condition above decided.
        MyBase.Dispose(disposing)
    End Sub
End Class
