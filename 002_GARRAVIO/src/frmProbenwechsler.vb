' Declares the state this form keeps: data sets, tables, views and current rows for standards,
' settings, multi-wavelength methods, colors, samples and export, plus a serial port with its
' stream, raw double readings and Boolean status flags. Disposal runs CleanUP, then disposes the
' designer components, and always ends with the base form's Dispose.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmProbenwechsler
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispose checks this container, so if it is Nothing, CleanUP is skipped as well.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Standards, settings and multi-wavelength data each keep a set, a table and a current row;
    ''' standards and colors also keep a view.
    ''' </summary>
    Private dvStandards As DataView
    Private dsStandards As DataSet
    Private dtStandards As DataTable
    Private drStandards As DataRow
    Private dsSettings As DataSet
    Private dtSettings As DataTable
    Private drSettings As DataRow
    Private dsMultiWL As DataSet
    Private dtMultiWL As DataTable
    Private drMultiWL As DataRow
    Private dvColor As DataView
    Private dtColor As DataTable
    Private SampleDataset As DataSet
    Private SampleList As DataTable
    Private ExRow As DataRow
    Private ExTable As DataTable
    Private ExportTable As DataTable
    Private ExportRow As DataRow
    Private StandardMeasurement As frmUVIS.StandardMeasurement
    Private StartWL As Integer 'Startwellenlänge
    Private Dezimalen As Integer 'Dezimalstellen
    Private Verdünnungsfaktor As Integer
    Private Tiefe As Integer
    Private Pumpzeit As Integer
    Private NullPos As Integer
    Private Start As Integer
    Private Ende As Integer
    Private PosWeiter As Integer
    Private PresentRowPos As Integer
    Private StandardFailedPos As Integer
    Private IniPath As String
    Private MultiWLMethodPath As String
    Private StandardMethodPath As String
    Private ColorFavoritePath As String
    Private Commands() As String
    Private Command As String
    Private InBuffer As String
    Private Zeile As String
    Private UsedVersion As String
    Private Probenname As String
    Private Protocol As Text.StringBuilder
    Private SemikolonFile As Text.StringBuilder
    Private Scan() As String
    Private cr As String
    Private LastCell As String
    Private AutoFind As Boolean
    Private IsConnected As Boolean
    Private IsBusy As Boolean
    Private IsError As Boolean
    Private IsActivated As Boolean
    Private Abbrechen As Boolean
    Private IsFlushButton As Boolean
    Private MessungLäuft As Boolean
    Private StopAutosampler As Boolean
    Private ZeroRefRaw As Double
    Private ZeroMeasRaw As Double
    Private SampRefRaw As Double
    Private SampMeasRaw As Double
    Private Ext As Double
    Private Unten As Double
    Private Oben As Double
    Private Wert As Double
    Private MyParent As frmUVIS
    Private FarbenFenster As frmFarbe
    Private MultiWLFenster As frmMultiWL
    ''' <summary>
    ''' Opened port and its stream are held together as fields.
    ''' </summary>
    Private COM1 As IO.Ports.SerialPort
    Private Com1Stream As IO.Stream
    Private LeftMethod As frmUVIS.MethodParameter
    Private OnlineFenster As frmOnline
    Private CI As System.Globalization.CultureInfo

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Both steps run only on an explicit dispose (disposing True) with a non-null
            ' container; finalizer calls skip them.
            If disposing AndAlso components IsNot Nothing Then
                ' Runs before components.Dispose, so CleanUP sees components that are not yet
                ' disposed.
                CleanUP()
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so base disposal still happens if CleanUP or components.Dispose
            ' throws; the exception then propagates.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
