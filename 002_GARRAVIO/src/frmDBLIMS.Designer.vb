Imports Excel = Microsoft.Office.Interop.Excel
Imports system.security.principal
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmDBLIMS
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                Cleanup()
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GridDB2 As System.Windows.Forms.DataGridView
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GridDB3 As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents toolLöschen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkGrosseSchätzwerte2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGrosseSchätzwerte As System.Windows.Forms.CheckBox
    Friend WithEvents chkProbenahmeZeit As System.Windows.Forms.CheckBox

    Dim MyParent As frmUVIS
    Dim CI As Globalization.CultureInfo

    Dim Connection_Type As Integer
    Dim IntName() As String
    Dim IntType() As System.Type
    Dim sqlconnection As SqlClient.SqlConnection
    Dim sqlcommand As SqlClient.SqlCommand
    Dim oleconnection As OleDb.OleDbConnection
    Dim olecommand As OleDb.OleDbCommand
    Dim oracleconnection As OracleClient.OracleConnection
    Dim oraclecommand As OracleClient.OracleCommand
    Dim odbcconnection As Odbc.OdbcConnection
    Dim odbccommand As Odbc.OdbcCommand
    Dim SQL_String As String
    Dim DB_Manager As clsDB
    Dim SQLServerStrings() As String
    Dim OracleStrings() As String
    Dim OLEStrings() As String
    Dim ODBCString() As String

    Dim SQLServerTitle() As String
    Dim OracleTitle() As String
    Dim OLETitle() As String
    Dim ODBCTitle() As String

    Private dsDB As DataSet
    Private IsActivated As Boolean
    Private dtDB1, dtDB2, dtDB3 As DataTable
    Private dtLIMS1, dtLIMS2 As DataTable
    Private dtBackup As DataTable
    Private AnzahlFelder As Integer
    Private IsSystem As Boolean
    Private TableHasChanged As Boolean
    Private dsPlaces As DataSet
    Private dtPlaces As DataTable

    Private dicEncoding As Generic.Dictionary(Of Integer, Integer)
End Class
