' Declares the controls of the frmIQK form as WithEvents fields, so event handlers elsewhere in
' the partial class can bind to them with Handles clauses. It also exposes a property that links
' the form to its frmUVIS parent. Setting that property is what fills DataPath from the parent, so
' code that reads DataPath sees the parent's path only after the property has been set. Option
' Strict Off permits late binding and implicit narrowing conversions throughout this file.
Option Strict Off

Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Data.OracleClient
Imports System.Drawing.Printing

Partial Friend Class frmIQK
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The print document is held as a WithEvents field, so its PrintPage and related events can be
    ''' handled through Handles clauses on this form rather than through AddHandler calls.
    ''' </summary>
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' All control fields are Public, so other forms and modules can read and change these controls
    ''' directly. Renaming one breaks any Handles clause or outside reference that uses its name.
    ''' </summary>
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents Grid1 As System.Windows.Forms.DataGridView
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents lblMesswert As System.Windows.Forms.Label
    Public WithEvents lblGrenzen As System.Windows.Forms.Label
    Public WithEvents lblSollwert As System.Windows.Forms.Label
    Public WithEvents lblStandard As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblBereich As System.Windows.Forms.Label
    Public WithEvents lblMethode As System.Windows.Forms.Label
    Public WithEvents txtStandard As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents lblLOTStandard As System.Windows.Forms.Label
    Public WithEvents lblLOTTest As System.Windows.Forms.Label
    Public WithEvents lblEinheit As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents chkDatum As System.Windows.Forms.CheckBox
    Public WithEvents rbtSelectedUser As System.Windows.Forms.RadioButton
    Public WithEvents rbtAllUsers As System.Windows.Forms.RadioButton
    Public WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Public WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Public WithEvents lblBis As System.Windows.Forms.Label
    Public WithEvents lblAb As System.Windows.Forms.Label
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents rbtMonatTagJahr As System.Windows.Forms.RadioButton
    Public WithEvents rbtTagMonatJahr As System.Windows.Forms.RadioButton
    Public WithEvents rbtJahrMonatTag As System.Windows.Forms.RadioButton
    Public WithEvents txtAnlage As System.Windows.Forms.TextBox
    Public WithEvents lblAnlage As System.Windows.Forms.Label
    Public WithEvents lbltxtMethode As System.Windows.Forms.Label
    Public WithEvents lbltxtBereichVon As System.Windows.Forms.Label
    Public WithEvents lbltxtBereichBis As System.Windows.Forms.Label
    Public WithEvents lbltxtGrenzeBis As System.Windows.Forms.Label
    Public WithEvents lbltxtGrenzeVon As System.Windows.Forms.Label
    Public WithEvents lbltxtStandardLOT As System.Windows.Forms.Label
    Public WithEvents lbltxtTestLOT As System.Windows.Forms.Label
    Public WithEvents lbltxtMesswert As System.Windows.Forms.Label
    Public WithEvents lbltxtEinheit As System.Windows.Forms.Label
    Public WithEvents lbltxtSollwert As System.Windows.Forms.Label
    Public WithEvents lblStandard2 As System.Windows.Forms.Label
    Public WithEvents lblTest2 As System.Windows.Forms.Label
    Public WithEvents lstStandard2 As System.Windows.Forms.ComboBox
    Public WithEvents lstTest2 As System.Windows.Forms.ComboBox
    Public WithEvents lblStern As System.Windows.Forms.Label
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdPreview As System.Windows.Forms.Button
    Public WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents lblEinheit2 As System.Windows.Forms.Label
    Public WithEvents lblGrenzwert As System.Windows.Forms.Label
    Public WithEvents txtGrenzwert As System.Windows.Forms.TextBox
    Public WithEvents chkUnterschrift As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents lstAuswahl As System.Windows.Forms.ComboBox
    Public WithEvents rbtProbeort As System.Windows.Forms.RadioButton
    Public WithEvents rbtAnwender As System.Windows.Forms.RadioButton
    Public WithEvents lblEinheit3 As System.Windows.Forms.Label
    Public WithEvents lblToleranz As System.Windows.Forms.Label
    Public WithEvents txtToleranz As System.Windows.Forms.TextBox
    Public WithEvents lstAuswertung As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Link to the owning frmUVIS form. It is Friend, so only code in the same assembly can read or
    ''' set it, and the same name serves for both getting and setting the parent.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            ' Returns the frmUVIS instance stored by the setter.
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            ' MyParent is assigned first because the next line reads the database path through it.
            MyParent = Value
            ' DataPath is taken from the parent only here, when the property is set. It reflects
            ' the parent's Daten_Bank_Path as read at that moment until SetMyParent is assigned
            ' again.
            DataPath = MyParent.Daten_Bank_Path
        End Set
    End Property

End Class
