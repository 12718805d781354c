<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEnzyme
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                CleanUp()
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private MyParent As frmUVIS
    Private CI As System.Globalization.CultureInfo
    Private TestVersion As String
    Private dsTestDaten As DataSet
    Private dtTestDaten As DataTable
    Private drTestDaten As DataRow
    Private dsMessErgebnis As DataSet
    Private dtMessErgebnis As DataTable
    Private drMessErgebnis As DataRow
    Private dsInfo As DataSet
    Private dtInfo As DataTable
    Private Protokoll As String
    Private LastProtokoll As String
    Private Eingang As String
    Private FirstCuvette As String
    Private AnzahlReaktionen As Integer
    Private AnzahlParameter As Integer
    Private AnzahlProben As Integer
    Private AnzahlMessungen As Integer
    Private TestID As Integer
    Private SelectedFactor As Integer
    Private tmpParameter As Integer
    Private tmpProbe As Integer
    Private tmpReaktion As Integer
    Private tmpi As Integer
    Private tmpj As Integer
    Private Einwaage As Double
    Private Verdünnung As Double
    Private Volumen As Double
    Private Grau As System.Drawing.Color
    Private df1 As Double
    Private df2 As Double
    Private Formel As Integer
    Private Bestellnummer As String
    Private Wellenlänge As String
    Private Epsilon As Double
    Private F1 As Double
    Private F2 As Double
    Private F3 As Double
    Private IsCalculated As Boolean
    Private IsActivated As Boolean
    Private IsFilled As Boolean
    Private StopWait As Boolean
    Private StartWatch As Boolean
    Private MessungLäuft As Boolean
    Private Abbrechen As Boolean
    Private IsAutomatic As Boolean
    Private Beenden As Boolean
    Private EnzymPfad() As String
    Private AlterTitel As String
    Private ProbeVolumen() As Double
    Private KorrekturF As Double
    Private ZeroRawMeas As Integer
    Private ZeroRawREF As Integer
    Private Ende As Integer
    Private Seite As Integer
    Private Wartezeit() As Integer
    Private LeerRawMeas()() As Integer
    Private ProbeRawMeas()()() As Integer
    Private LeerRawREF()() As Integer
    Private ProbeRawREF()()() As Integer
    Private dESacc()() As Double
    Private LastMeasurment()() As LetzteMessung
    Private Status() As Integer
    Private CellErr() As Integer
    Private tmpVal() As Integer
    Private Dezimalzeichen As Char
    Private InputBox As String
    Private InputBox2() As Double
    Private colSamples As Collection
    Private IsSystem As Boolean
    Private IsSaved As Boolean
    Private IsPrinted As Boolean
    Private LastTestIndex As Integer
    Private LastchkDoppelStatus As Boolean
    Private LastchkManuellStatus As Boolean
    Private LastchkLactose15 As Boolean
    Private LastchkNurErsterParameter As Boolean
    Private ZellIvent As GridCell
    Private Font16Bold As System.Drawing.Font
    Private Font12 As System.Drawing.Font
    Private Font10 As System.Drawing.Font
    Private Font12BoldGreek As System.Drawing.Font
    Private Font9Greek As System.Drawing.Font
    Private Font10Bold As System.Drawing.Font
    Private Font9 As System.Drawing.Font
    Private Font9Bold As System.Drawing.Font
    Private Font12Bold As System.Drawing.Font
    Private Font8 As System.Drawing.Font
    Private Zeile12Bold As Double
    Private Zeile12 As Double
    Private Zeile10Bold As Double
    Private Zeile10 As Double
    Private Zeile9Bold As Double
    Private Zeile9 As Double
    Private blackPen2 As System.Drawing.Pen
    Private blackPen3 As System.Drawing.Pen
    Private Pinsel As System.Drawing.SolidBrush
    Private AnzahlSeiten As Integer
    Private LastPrintedRow() As Integer
    Private NotChangeTable As Boolean
    Private tmpName As String
    Private GetControleResult As Integer
    Private tmpProtokol As System.Text.StringBuilder
    Private UseTempProtokoll As Boolean
    Private IsSimulation As Boolean
    Private LastRowIndex As Integer
End Class
