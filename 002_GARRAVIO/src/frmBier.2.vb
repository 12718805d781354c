' Declares the controls of a measurement window and handles its teardown: closing the form unlocks
' the attached online window, and CleanUp releases tables, drawing objects and measurement state.
' CleanUp works through MyParent to re-enable its menu, save the result text as a protocol,
' restart barcode reading on a connected device and log errors, so MyParent is cleared only as its
' last step. Every error is routed through WriteError to MyParent.WriteErrorM and is never
' rethrown. Enter_Pressed lets outside code trigger the same path as the cmdWeiter button.
Option Strict On
Imports System
Imports System.IO.Ports
Imports System.Windows.Forms
Imports System.Math
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Partial Friend Class frmBier
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' The controls are declared WithEvents so that handler methods in the class can bind to them
    ''' through Handles clauses; CleanUp reads txtErgebnis to decide whether a protocol is saved.
    ''' </summary>
    Public WithEvents txtErgebnis As System.Windows.Forms.TextBox
    Public WithEvents lblErgebnis As System.Windows.Forms.Label
    Public WithEvents lblTestname As System.Windows.Forms.Label
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents cmdWeiter As System.Windows.Forms.Button
    Public WithEvents chkKüvettenkennung As System.Windows.Forms.CheckBox
    Public WithEvents chkUseList As System.Windows.Forms.CheckBox
    Public WithEvents cmdStop As System.Windows.Forms.Button
    Public WithEvents chkSave As System.Windows.Forms.CheckBox
    Public WithEvents cmdSaveNewStandard As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents lblEx42 As System.Windows.Forms.Label
    Public WithEvents lblEx32 As System.Windows.Forms.Label
    Public WithEvents lblEx22 As System.Windows.Forms.Label
    Public WithEvents lblEx12 As System.Windows.Forms.Label
    Public WithEvents lblEx41 As System.Windows.Forms.Label
    Public WithEvents lblEx31 As System.Windows.Forms.Label
    Public WithEvents lblEx21 As System.Windows.Forms.Label
    Public WithEvents lblEx11 As System.Windows.Forms.Label
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents txtKüvette As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblWellenlänge As System.Windows.Forms.Label
    Public WithEvents lblVolumen As System.Windows.Forms.Label
    Public WithEvents txtVolumen As System.Windows.Forms.TextBox
    Public WithEvents txtFaktor As System.Windows.Forms.TextBox
    Public WithEvents lblFaktor As System.Windows.Forms.Label
    Public WithEvents lblProbe As System.Windows.Forms.Label
    Public WithEvents txtProbe As System.Windows.Forms.TextBox
    Public WithEvents rbtBier As System.Windows.Forms.RadioButton
    Public WithEvents rbtWuerze As System.Windows.Forms.RadioButton
    Public WithEvents lstTest As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents chkKorrekturwert As System.Windows.Forms.CheckBox
    Public WithEvents cmdOpenOffice As System.Windows.Forms.Button
    Public WithEvents cmdExcel As System.Windows.Forms.Button
    Public WithEvents lbl40mm As System.Windows.Forms.Label
    Public WithEvents chk50mm As System.Windows.Forms.CheckBox
    Public WithEvents rdbASBC As System.Windows.Forms.RadioButton
    Public WithEvents rdbEBC As System.Windows.Forms.RadioButton
#End Region

#Region "Methods"
    ''' <summary>
    ''' Is_Locked is cleared on the online window whether or not that window is already disposed,
    ''' but only a live online window whose grid has no rows is closed; one that still holds rows
    ''' stays open and unlocked.
    ''' </summary>
    Private Sub frmBier_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' If this form is already disposed, the online window is left untouched.
            If Me.IsDisposed = False Then
                If OnlineFenster IsNot Nothing Then
                    If OnlineFenster.IsDisposed = False Then
                        OnlineFenster.Is_Locked = False
                        If OnlineFenster.Grid1.Rows.Count < 1 Then
                            OnlineFenster.Close()
                        End If
                    End If
                    OnlineFenster.Is_Locked = False
                End If
            End If
        Catch ex As Exception
            ' The error is logged and swallowed, so the form still closes.
            WriteError("Sub frmBier_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The steps run in order, and every step that uses MyParent comes before MyParent is set to
    ''' Nothing at the end; moving that line earlier would make those calls throw and skip the rest.
    ''' </summary>
    Private Sub CleanUp()
        ' '' clear memory
        Try

            ' The Bier menu entry on the parent is enabled again, and its status label is reset to
            ' zero bytes.
            MyParent.mnBier.Enabled = True
            MyParent.ToolStripStatusLabel4.Text = "0 Byte"
            ExRow = Nothing
            ' Each disposable object is disposed and then set to Nothing, so a second call to
            ' CleanUp skips it instead of disposing it twice.
            If ExTable IsNot Nothing Then
                ExTable.Dispose()
                ExTable = Nothing
            End If
            ExportRow = Nothing
            If ExportTable IsNot Nothing Then
                ExportTable.Dispose()
                ExportTable = Nothing
            End If
            ' The result text is copied here, before any state is reset, because it decides
            ' whether a protocol is saved.
            Dim AText As String = txtErgebnis.Text

            If MyParent._MNMessage IsNot Nothing Then
                MyParent._MNMessage.Caller = Nothing
            End If
            Dim iRestore As Integer
            ' An empty result box skips the cuvette check and the protocol save, but barcode
            ' reading is still restarted below.
            If AText <> String.Empty Then
                AText = AText.Trim
                If AText.EndsWith(vbCrLf, StringComparison.Ordinal) Then
                    AText = AText.Substring(0, AText.Length - 2)
                    AText = AText.Trim
                End If
                ' CheckCuvette is called only when the device has a connection type other than
                ' NONE.
                If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.NONE Then
                    CheckCuvette()
                End If
                ' The protocol is saved only when CountBreak returns more than 2: a result of 3
                ' saves it as a Bier_Protokoll report, while 2 or less discards the text.
                iRestore = MyParent.CountBreak(AText)
                If iRestore > 2 Then
                    MyParent.SaveOriginal(AText, ReportType.Bier_Protokoll)
                End If
                AText = String.Empty
                AText = Nothing
            End If
            ' Barcode reading on the parent's port object restarts only when a device connection
            ' exists, and it does so whether or not any result text was present.
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.NONE Then
                MyParent._Com1.StartBarCode()
            End If

            ' The fonts, pens and brush are released here because they wrap graphics handles that
            ' garbage collection alone would free only later.
            If fontgreek IsNot Nothing Then
                fontgreek.Dispose()
                fontgreek = Nothing
            End If

            If font8 IsNot Nothing Then
                font8.Dispose()
                font8 = Nothing
            End If
            If font10 IsNot Nothing Then
                font10.Dispose()
                font10 = Nothing
            End If
            Grau = Nothing
            If Graustift IsNot Nothing Then
                Graustift.Dispose()
                Graustift = Nothing
            End If
            If Weisstift IsNot Nothing Then
                Weisstift.Dispose()
                Weisstift = Nothing
            End If
            If btgr IsNot Nothing Then
                btgr.Dispose()
                btgr = Nothing
            End If
            CI = Nothing
            ListDS = Nothing
            ListTable = Nothing
            Kupfer = Nothing
            Cyclamat = Nothing
            Eisen = Nothing
            FAN = Nothing
            Kohle = Nothing
            Kupfer = Nothing
            Cyclamat = Nothing
            Eisen = Nothing
            FAN = Nothing
            Kohle = Nothing

            ' Counters and numeric settings return to zero, and the string fields are emptied, so
            ' a later reuse of the form starts without values from this run.
            EBCvalues = 0
            Ergebnis = Nothing
            ErgebnisASBC = Nothing
            dErgebnis = Nothing
            dErgebnisASBC = Nothing
            If dt1 IsNot Nothing Then
                dt1.Dispose()
                dt1 = Nothing
            End If
            If dt2 IsNot Nothing Then
                dt2.Dispose()
                dt2 = Nothing
            End If
            If dt3 IsNot Nothing Then
                dt3.Dispose()
                dt3 = Nothing
            End If
            If dt4 IsNot Nothing Then
                dt4.Dispose()
                dt4 = Nothing
            End If
            If dt5 IsNot Nothing Then
                dt5.Dispose()
                dt5 = Nothing
            End If

            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            OnlineFenster = Nothing
            dr = Nothing
            StandardMeasurement = Nothing
            CI = Nothing
            RunList = Nothing
            NullIsMeasured = Nothing
            CalErr0 = 0
            CalErr1 = 0
            TestZähler = 0
            MessZähler = 0
            IsNewStandard = Nothing
            Path = String.Empty
            Estr = String.Empty
            Wasser = String.Empty
            Trichlor = String.Empty
            Octan = String.Empty
            Hexan = String.Empty
            Puffer = String.Empty
            NullWert = String.Empty
            BlindWert = String.Empty
            Petrolether = String.Empty
            Standard = String.Empty
            Korrektur = String.Empty
            Probe = String.Empty
            NullString = String.Empty
            AlteWellenlänge = String.Empty
            AlteProbe = String.Empty
            FirstCuvette = String.Empty
            Protokoll = String.Empty
            Guid = String.Empty
            Test_Version = String.Empty
            Einheit = String.Empty
            Verdünnung = String.Empty
            Path = Nothing
            Estr = Nothing
            Wasser = Nothing
            Trichlor = Nothing
            Octan = Nothing
            Hexan = Nothing
            Puffer = Nothing
            NullWert = Nothing
            BlindWert = Nothing
            Petrolether = Nothing
            Standard = Nothing
            Korrektur = Nothing
            Probe = Nothing
            NullString = Nothing
            AlteWellenlänge = Nothing
            AlteProbe = Nothing
            FirstCuvette = Nothing
            Protokoll = Nothing
            Guid = Nothing
            Test_Version = Nothing
            Einheit = Nothing
            Verdünnung = Nothing

            TestIsMeasured = Nothing
            LastTest = 0
            Decimals = 0
            LoadIsReady = Nothing
            MessungLäuft = Nothing
            Abbrechen = Nothing
            HeaderIsSet = Nothing
            WL2 = 0
            IsActivated = Nothing
            Verdünnungsfaktor = 0
            IodCounter = 0
            ' After this line WriteError can no longer reach the parent, so any error from here on
            ' is swallowed without being logged.
            MyParent = Nothing
        Catch ex As Exception
            ' An exception in any step stops CleanUp at that point, so every reset after the
            ' failing line is skipped.
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs Dispose(True) and then removes the form from the finalization queue; any exception from
    ''' either call is caught and discarded without logging.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            ' Take yourself off of the Finalization queue 
            ' to prevent finalization code for this object
            ' from executing a second time.

            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The message combines the form name, the caller label and the full exception text. If
    ''' MyParent is Nothing, which is the case after CleanUp, the resulting exception is caught and
    ''' the message is lost.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim InformUser As String
        Try
            InformUser = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(InformUser, e)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The online window set here is the one FormClosing unlocks and possibly closes, and CleanUp
    ''' clears the reference.
    ''' </summary>
    Friend WriteOnly Property Online_Fenster() As frmOnline
        Set(ByVal Value As frmOnline)
            OnlineFenster = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting True runs the cmdWeiter click handler directly with a placeholder sender and empty
    ''' event arguments, so that handler must not depend on either one; setting False does nothing.
    ''' </summary>
    Friend WriteOnly Property Enter_Pressed() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                cmdWeiter_Click(New Object, New System.EventArgs)
            End If
        End Set
    End Property
#End Region

End Class
