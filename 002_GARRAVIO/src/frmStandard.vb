' Declares the designer-created controls and the private working state of a Windows Forms dialog,
' and overrides its disposal. The WithEvents control fields let handlers in other partial parts of
' frmStandard attach through Handles clauses, and the private fields are shared by every partial
' part of the class. Dispose calls CleanUp before releasing the designer's component container,
' and base disposal runs in a Finally block.
Imports System.Windows.Forms
Imports System.Data
Imports System.Globalization
Imports Microsoft.Office.Interop
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmStandard
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses, so renaming any of these controls
    ''' also means updating every Handles clause that names it.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblExtinktion As System.Windows.Forms.Label
    Friend WithEvents lblSAK As System.Windows.Forms.Label
    Friend WithEvents lblTransmission As System.Windows.Forms.Label
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Friend WithEvents lblEinheit As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNummer As System.Windows.Forms.Label
    Friend WithEvents lblOrt As System.Windows.Forms.Label
    Friend WithEvents lblBezeichnung As System.Windows.Forms.Label
    Friend WithEvents cmdSaveReport As System.Windows.Forms.Button
    Friend WithEvents cmdDrucken As System.Windows.Forms.Button
    Friend WithEvents cmdLöschen As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblStern1 As System.Windows.Forms.Label
    Friend WithEvents lblStern2 As System.Windows.Forms.Label
    Friend WithEvents lblStern3 As System.Windows.Forms.Label
    Friend WithEvents lblKüvette As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblHoch2 As System.Windows.Forms.Label
    Friend WithEvents lblHoch3 As System.Windows.Forms.Label
    Friend WithEvents lblHoch4 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdWeiter As System.Windows.Forms.Button
    Friend WithEvents lblDezimalen As System.Windows.Forms.Label
    Friend WithEvents cmdLIS As System.Windows.Forms.Button
    Friend WithEvents rdbEBC As System.Windows.Forms.RadioButton
    Friend WithEvents rdbNTU As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' MyParent and the nested frmUVIS.MethodParameter and frmUVIS.StandardMeasurement types tie
    ''' this form's state to frmUVIS.
    ''' </summary>
    Private MyParent As frmUVIS
    Private CI As CultureInfo
    Private ListDS As DataSet
    Private ListTable As DataTable
    Private RunList As Boolean

    Private ds1 As DataSet
    Private dt1 As DataTable
    Private dt2 As DataTable
    Private dr1 As DataRow
    Private dr2 As DataRow
    Private ExTable As DataTable
    Private ExRow As DataRow
    ''' <summary>
    ''' All five values share one declaration and start at 0 until assigned.
    ''' </summary>
    Private Schichtdicke, Result, SAK, Extinktion, Transmission As Double
    Private Eingang As System.Text.StringBuilder
    Private Messfehler As Double
    Private OldWL As String
    Private FirstCuvette As String
    Private IsSavedMethod As Boolean
    Private AlteWellenlänge As String
    Private AlteBezeichnung As String
    Private LeftMethod As frmUVIS.MethodParameter
    Private DataDir As String
    Private IsStandard As Boolean
    ''' <summary>
    ''' Declared without bounds, so F stays Nothing until it is sized or assigned, and indexing it
    ''' before then throws a NullReferenceException.
    ''' </summary>
    Private F() As Double
    Private ExportRow As DataRow, ExportTable As DataTable
    Private OnlineFenster As frmOnline
    Private Abbrechen As Boolean

    ''' <summary>
    ''' MessungLäuft is Friend rather than Private, so other code in the assembly can read or change
    ''' it.
    ''' </summary>
    Friend MessungLäuft As Boolean
    Private Verdünnungsfaktor As Integer
    Private SampleIsTurbid As Boolean
    Private NullIstGemessen, IsActivated As Boolean

    ''' <summary>
    ''' Like F, this array is Nothing until it is sized, and Counter and Seite start at 0.
    ''' </summary>
    Private Messung() As Measurement
    Private Counter, Seite As Integer
    Private StandardMeasurement As frmUVIS.StandardMeasurement
    Private TrübungsCheck As Integer

    ''' <summary>
    ''' Both start at 0 until assigned.
    ''' </summary>
    Private NTU, EBC As Integer

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' CleanUp runs only on an explicit Dispose (disposing True) and only when the designer
            ' container exists, so a finalizer pass or a form with no container skips it.
            If disposing AndAlso components IsNot Nothing Then
                ' CleanUp runs before components.Dispose, so whatever it touches in the container
                ' has not been disposed yet.
                CleanUp()
                components.Dispose()
            End If
        Finally
            ' Because this sits in Finally, the base form is disposed even if CleanUp or
            ' components.Dispose throws, and that exception still propagates to the caller.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
