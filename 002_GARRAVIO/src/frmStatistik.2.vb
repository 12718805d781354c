' Holds the control fields of the statistics form, a write-only property that appends method
' result text to the Daten buffer, and the form's closing handler. When the form closes, the
' handler checks whether a newly set method is still unsaved and, if so, asks the user. Depending
' on the answer, it may cancel the close and start the save routine instead. Option Strict Off
' lets the message box result be stored in an Integer and compared with a DialogResult value.
Option Strict Off
Option Explicit On


#Region " Import "
Imports System
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO.File
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ControlChars
Imports System.ServiceProcess
#End Region


Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so that Handles clauses can attach their event handlers.
    ''' </summary>
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lstAnzahl As System.Windows.Forms.ComboBox
    Public WithEvents Grid1 As System.Windows.Forms.DataGridView
    Public WithEvents cmdLöschen As System.Windows.Forms.Button
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents lstReg As System.Windows.Forms.ComboBox
    Public WithEvents lstEinheit As System.Windows.Forms.ComboBox
    Public WithEvents lstWellenlänge As System.Windows.Forms.ComboBox
    Public WithEvents optBlind As System.Windows.Forms.RadioButton
    Public WithEvents optWater As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents cmdBeenden As System.Windows.Forms.Button
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents cmdDrucken As System.Windows.Forms.Button
    Public WithEvents cmdMessen As System.Windows.Forms.Button
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents lblR2 As System.Windows.Forms.Label
    Public WithEvents lblVa As System.Windows.Forms.Label
    Public WithEvents lblF4 As System.Windows.Forms.Label
    Public WithEvents lblF3 As System.Windows.Forms.Label
    Public WithEvents lblF2 As System.Windows.Forms.Label
    Public WithEvents lblF1 As System.Windows.Forms.Label
    Public WithEvents lblF0 As System.Windows.Forms.Label
    Public WithEvents cmdSpeichern As System.Windows.Forms.Button
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Public WithEvents txtF0 As System.Windows.Forms.TextBox
    Public WithEvents txtFormel As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblNewCuvette As System.Windows.Forms.Label
    Public WithEvents lstKüvette As System.Windows.Forms.ComboBox
    Public WithEvents cmdLoadFromFile As System.Windows.Forms.Button
    Public WithEvents chkNull As System.Windows.Forms.CheckBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lstAlpha As System.Windows.Forms.ComboBox
    Public WithEvents lblPos As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents txtMethodenName As System.Windows.Forms.TextBox
    Public WithEvents lblMethodenName As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblBemerkung As System.Windows.Forms.Label
    Public WithEvents txtBemerkung As System.Windows.Forms.TextBox
    Public WithEvents chkSchnittpunkt As System.Windows.Forms.CheckBox
    Public WithEvents chkGitter As System.Windows.Forms.CheckBox
    Public WithEvents lblDecimals As System.Windows.Forms.Label
    Public WithEvents lstDezimalen As System.Windows.Forms.ComboBox
    Public WithEvents cmdSaveToFile As System.Windows.Forms.Button
    Public WithEvents chkSimulation As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Empty strings are ignored, and any other value is framed by line breaks: setting "R2"
    ''' appends CRLF, R2, CRLF to Daten. The value must not be Nothing, because its Length is read
    ''' first.
    ''' </summary>
    Friend WriteOnly Property Save_Method_Result() As String
        Set(ByVal Value As String)
            If Value.Length > 0 Then
                Daten.Append(vbCrLf & Value & vbCrLf)
            End If
        End Set
    End Property


    Private Sub frmStatistik_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim Msg As String = String.Empty
            ' -99 is only a placeholder until the message box returns an answer.
            Dim AntwortSaveFirst As Integer = -99

            ' This flag is cleared before the save check and is not restored, so it stays False
            ' even if the close is cancelled below.
            LoadIsReady = False
            CheckSaved(0)
            ' The warning appears only when all of these hold: the method was not loaded from a
            ' file, a method is set, it was not saved as a file, and it still lacks either the
            ' saved flag or its database entry. Or and And do not short-circuit here, so every
            ' parent flag is read on each close.
            If Not IsFromFile AndAlso ((Not MyParent.New_Method_Is_Saved Or Not MyParent.New_Method_Is_In_Database) And Not SavedAsFile And MethodIsSet) Then
                Msg = MyParent._lang.GetLangVal("frmStatistik", "MethodNotSaved")
                AntwortSaveFirst = MessageBox.Show(Msg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), _
                                                    MessageBoxButtons.YesNo, _
                                                    MessageBoxIcon.Warning)
                ' Answering No keeps the form open and runs the save handler directly. Answering
                ' Yes lets the close go on without saving.
                If AntwortSaveFirst = DialogResult.No Then
                    e.Cancel = True
                    Me.cmdSpeichern_Click(sender, New System.EventArgs)
                    Exit Sub
                End If
            End If
        Catch Ex As Exception
            ' Errors are logged under this routine's name and are not rethrown. The close then
            ' proceeds unless Cancel was already set.
            WriteError("Sub frmStatistik_FormClosing", Ex)
        End Try
    End Sub

End Class
