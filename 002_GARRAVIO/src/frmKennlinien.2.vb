' Sets up and tears down a device-characteristics dialog. The constructor creates the print fonts,
' the jagged result arrays and a text buffer. Load enables the test buttons according to the
' parent's connection type, printer availability and staff status. CleanUP releases all of it.
' Every handler depends on MyParent being assigned through SetMyParent first, and every handler
' reports failures through WriteError, which forwards them to the parent form.
Option Strict On
Option Explicit On 

Imports System.Drawing.Printing

Partial Friend Class frmKennlinien
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"


    ''' <summary>
    ''' Only stores the value in HubReproduzierbarkeit; nothing outside the form can read it back.
    ''' </summary>
    Friend WriteOnly Property Hub_WL() As Double
        Set(ByVal Value As Double)
            HubReproduzierbarkeit = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the whole Reproduzierbarkeit reference, so the arrays sized in New are dropped and
    ''' the caller's outer and inner lengths apply from then on.
    ''' </summary>
    Friend WriteOnly Property WL_Repro() As Double()()
        Set(ByVal Value As Double()())
            Reproduzierbarkeit = Value
        End Set
    End Property

    ''' <summary>
    ''' Invariant culture, so the wavelength text boxes always show a dot as the decimal separator,
    ''' e.g. 360.9, whatever the system locale.
    ''' </summary>
    Dim CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Starts at -99, while CleanUP resets it to 0 rather than back to -99.
    ''' </summary>
    Private LastProtocol As Integer = -99
    Private IsUVNS As Boolean = False
    Private WithCuvette As Boolean = False
    Private Zeile1 As String = String.Empty
    Private Zeile2 As String = String.Empty
    Private Zeile3 As String = String.Empty
    Private Zeile4 As String = String.Empty
    Private Zeile5 As String = String.Empty
    Private Zeile6 As String = String.Empty

    'Ergebnisfelder für das Protokoll
    Private HubReproduzierbarkeit As Double = 0
    Private StrayLightType As Integer = 0 '0 = UV, 1 = VIS

    Private Überschrift2 As String = String.Empty
    Private Seite As Integer = 0
    ''' <summary>
    ''' Upper bound 3 gives four outer entries; New gives each entry a two-element inner array.
    ''' </summary>
    Private Reproduzierbarkeit(3)() As Double 'Phtotometrische Richtigkeit
    ''' <summary>
    ''' Five outer entries (0 to 4); SN and RefSN each get two doubles per entry in New.
    ''' </summary>
    Private SN(4)() As Double 'Phtotometrische Reproduzierbarkeit
    Private RefSN(4)() As Double 'Phtotometrische Richtigkeit
    ''' <summary>
    ''' Three outer entries; New gives each of them five doubles.
    ''' </summary>
    Private dExt(2)() As Double 'Ext-Abweichung
    Private Guid As String = String.Empty

    Private DruckerName As String = String.Empty

#End Region

#Region "Eventhandler"
    ''' <summary>
    ''' Redraws the present scan in the parent only when scans exist, the scan window is open
    ''' (CheckOpenWindow above -99), a scan is selected and it is not a lamp line; closing is never
    ''' cancelled. The plain And evaluates both conditions.
    ''' </summary>
    Private Sub frmKennlinien_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not Me.IsDisposed Then
                If MyParent.Get_Scans_Length > 0 Then
                    If MyParent.CheckOpenWindow("frmScan") > -99 And MyParent._Scan_Values.PresentScan > -1 Then
                        If Not MyParent._Scans(MyParent._Scan_Values.PresentScan).IsLampLine Then
                            MyParent.DrawScan(1, -99)
                        End If
                    End If
                End If
                e.Cancel = False
            End If
        Catch ex As Exception
            WriteError("Sub frmKennlinien_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls Dispose(True), then suppresses finalization; any exception thrown by either call is
    ''' discarded.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Order matters here: the parent's lamp-test and Nanocheck flags are cleared first, because
    ''' MyParent becomes Nothing near the end. After this runs, MyParent and CI are gone, so any
    ''' later handler that touches them throws and ends up in its Catch block.
    ''' </summary>
    Private Sub CleanUP()
        Try
            MyParent._Geraet.IstLampentest = False
            MyParent._Software.NanocheckIsRunning = False

            ' Empties the buffer before releasing it; the check is only reached while OriginalData
            ' still exists.
            If OriginalData.Length > 0 Then
                OriginalData.Remove(0, OriginalData.Length)
                OriginalData = Nothing
            End If

            Ergebnis1 = Nothing
            Ergebnis2 = Nothing
            Ergebnis3 = Nothing
            Ergebnis4 = Nothing
            Ergebnis5 = Nothing
            RefErgebnis1 = Nothing
            RefErgebnis2 = Nothing
            RefErgebnis3 = Nothing
            RefErgebnis4 = Nothing
            RefErgebnis5 = Nothing
            NanoE1 = Nothing
            NanoE2 = Nothing
            NanoRes1 = Nothing
            NanoRes2 = Nothing
            NanoNull = Nothing
            NanoWert1 = Nothing
            NanoWert2 = Nothing
            NanoNullB = Nothing
            NanoWert1B = Nothing
            NanoWert2B = Nothing

            Reproduzierbarkeit = Nothing
            WLS = Nothing
            SN = Nothing
            RefSN = Nothing
            dExt = Nothing

            Ergebnis1 = Nothing
            Ergebnis2 = Nothing
            Ergebnis3 = Nothing
            Ergebnis4 = Nothing
            Ergebnis5 = Nothing
            RefErgebnis1 = Nothing
            RefErgebnis2 = Nothing
            RefErgebnis3 = Nothing
            RefErgebnis4 = Nothing
            RefErgebnis5 = Nothing
            NanoE1 = Nothing
            NanoE2 = Nothing
            NanoRes1 = Nothing
            NanoRes2 = Nothing
            NanoNull = Nothing
            NanoWert1 = Nothing
            NanoWert2 = Nothing
            NanoNullB = Nothing
            NanoWert1B = Nothing
            NanoWert2B = Nothing

            Reproduzierbarkeit = Nothing
            WLS = Nothing
            SN = Nothing
            RefSN = Nothing
            dExt = Nothing

            ' Each font is disposed only if present and then set to Nothing, so a font created in
            ' New is released exactly once.
            If Font12Bold IsNot Nothing Then
                Font12Bold.Dispose()
                Font12Bold = Nothing
            End If
            If Font11Bold IsNot Nothing Then
                Font11Bold.Dispose()
                Font11Bold = Nothing
            End If
            If Font9Bold IsNot Nothing Then
                Font9Bold.Dispose()
                Font9Bold = Nothing
            End If
            If Font12Normal IsNot Nothing Then
                Font12Normal.Dispose()
                Font12Normal = Nothing
            End If
            If Font10 IsNot Nothing Then
                Font10.Dispose()
                Font10 = Nothing
            End If
            If Font10Symbol IsNot Nothing Then
                Font10Symbol.Dispose()
                Font10Symbol = Nothing
            End If
            If Font11Normal IsNot Nothing Then
                Font11Normal.Dispose()
                Font11Normal = Nothing
            End If

            ' Resets the scalar state to its defaults, except LastProtocol, which gets 0 rather
            ' than its initial -99.
            StrayLightType = 0
            Seite = 0
            LastProtocol = 0
            IsUVNS = False
            WithCuvette = False
            Guid = String.Empty
            Überschrift2 = String.Empty
            DruckerName = String.Empty
            Zeile1 = String.Empty
            Zeile2 = String.Empty
            Zeile3 = String.Empty
            Zeile4 = String.Empty
            Zeile5 = String.Empty
            Zeile6 = String.Empty

            ' Strings go from empty to Nothing, so code that reads them after cleanup gets Nothing
            ' rather than an empty string.
            Guid = Nothing
            Überschrift2 = Nothing
            DruckerName = Nothing
            Zeile1 = Nothing
            Zeile2 = Nothing
            Zeile3 = Nothing
            Zeile4 = Nothing
            Zeile5 = Nothing
            Zeile6 = Nothing

            StreuRefNull340 = 0
            StreuRefNull370 = 0
            StreuRefWert340 = 0
            StreuRefWert370 = 0
            StreuRefNull220 = 0
            StreuRefWert220 = 0
            ' Cleared last among the references, because every step above may still need the
            ' parent.
            MyParent = Nothing 'frmUVIS
            CI = Nothing 'Globalization.CultureInfo
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the text "Form &lt;name&gt;, &lt;caller&gt;", a line break and the full exception
    ''' text, and passes it to the parent's WriteErrorM. A failure here, e.g. when MyParent is
    ''' Nothing, is swallowed, so error reporting never throws back into the caller.
    ''' </summary>
    Private Overloads Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrString As String = "Form " & Me.Name & ", " & Caller & ControlChars.CrLf & e.ToString
            MyParent.WriteErrorM(ErrString, e)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Subs"


    ''' <summary>
    ''' InitializeComponent must come first, because the lines after it set properties on designer
    ''' controls.
    ''' </summary>
    Friend Sub New()

        Try
            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            OriginalData = New System.Text.StringBuilder(25000)

            ' The form owns these fonts; they are released in CleanUP.
            Font12Bold = New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)
            Font11Bold = New Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            Font9Bold = New Drawing.Font("Arial", 9, Drawing.FontStyle.Bold)
            Font12Normal = New Drawing.Font("Arial", 12, Drawing.FontStyle.Regular)
            Font10 = New Drawing.Font("Arial", 10, Drawing.FontStyle.Regular)
            Font10Symbol = New Drawing.Font("Symbol", 10, Drawing.FontStyle.Regular)
            Font11Normal = New Drawing.Font("Arial", 11, Drawing.FontStyle.Regular)

            ' Hides the holmium wavelength editors and uses the compact layout: height 230 with
            ' the progress bar at (12,162). SetVisWavelength switches to 285 and (12,220).
            txtWL1.Visible = False
            txtWL2.Visible = False
            txtWL3.Visible = False
            txtWL4.Visible = False
            lblWL1.Visible = False
            lblWL2.Visible = False
            lblWL3.Visible = False
            lblWL4.Visible = False
            lblAchtung.Visible = False
            cmdSaveWavelengths.Visible = False
            Me.Height = 230
            Dim NewPosition As New Point(12, 162)
            ProgressBar1.Location = NewPosition


            ' Each entry gets upper bound 1, i.e. two doubles.
            For X As Integer = 0 To 4
                ReDim SN(X)(1)       'Phtotometrische Reproduzierbarkeit
                ReDim RefSN(X)(1)    'Phtotometrische Richtigkeit
            Next


            ' The loop covers entries 0 to 2 of Reproduzierbarkeit; entry 3 gets its two-element
            ' array on the next line.
            For X As Integer = 0 To 2
                ReDim Reproduzierbarkeit(X)(1)   'Phtotometrische Richtigkeit
                ReDim dExt(X)(4)     'Ext-Abweichung
            Next
            ReDim Reproduzierbarkeit(3)(1)
            Reproduzierbarkeit.Initialize()
            SN.Initialize()
            RefSN.Initialize()
            dExt.Initialize()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Must be assigned before the form is shown, because Load, SetButtons and Set_Text all
    ''' dereference MyParent.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs SetButtons and Set_Text after the connection and printer checks. Device buttons
    ''' therefore follow the connection type, while the print group box depends on both checks.
    ''' </summary>
    Private Sub frmKennlinien_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                GroupBox9.Enabled = False
            Else
                GroupBox9.Enabled = True
            End If

            SetButtons()

            If MyParent._Software.HatDrucker = False Then
                Dim sz1 As String = MyParent._lang.GetLangVal("frmUVIS", "HasNoPrinter")
                MessageBox.Show(sz1, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                GroupBox9.Enabled = False
            Else
                GroupBox9.Enabled = True
            End If

            ' The statistics checkbox is both visible and checked only for staff users; for
            ' everyone else it is hidden and unchecked.
            If MyParent._MN_User.Is_Staff = True Then
                chkStatistik.Checked = True
                chkStatistik.Visible = True
            Else
                chkStatistik.Checked = False
                chkStatistik.Visible = False
            End If

            ProgressBar1.Visible = False
            ' The print button starts disabled when the form loads.
            cmdDrucken.Enabled = False
            Set_Text()

        Catch ex As Exception
            WriteError("Sub frmKennlinien_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every caption comes from the parent's language table by section and key. Both stray-light
    ''' buttons share one key and differ only in the appended text in parentheses.
    ''' </summary>
    Private Sub Set_Text()
        Try
            Me.Text = "XY UV/VIS - " & MyParent._lang.GetLangVal("frmKennlinien", "Me.Text")
            GroupBox9.Text = MyParent._lang.GetLangVal("frmEinstellungen", "GroupBox9")
            ToolTip1.SetToolTip(Me.cmdLampeVIS, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdLampeVIS"))
            ToolTip1.SetToolTip(Me.cmdLampeUV, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdLampeUV"))
            ToolTip1.SetToolTip(Me.cmdStreulicht, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdStreulicht") & " (NaNO2, 340/370 nm)")
            ToolTip1.SetToolTip(Me.cmdStreulicht2, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdStreulicht") & " (KI, 220 nm)")
            ToolTip1.SetToolTip(Me.cmdAbbrechen, MyParent._lang.GetLangVal("General", "Abbrechen"))
            ToolTip1.SetToolTip(Me.cmdWL, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdLampeD2"))
            ToolTip1.SetToolTip(Me.cmdRauschen, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdRauschen") & " (CTRL = UV, ALT = with cell)")
            ToolTip1.SetToolTip(Me.cmdNano, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdNano"))
            ToolTip1.SetToolTip(Me.cmdDrucken, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip LastPrint") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(Me.cmdSaveWavelengths, "Speichert die Holmium-Wellenlängen im VIS")
            lblInfo.Text = ""
            lblInfo.Visible = False
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses which buttons are enabled from the connection type. cmdNano is enabled in every
    ''' branch, and cmdAuflösung is disabled after every branch. For example, type 0 enables all six
    ''' device tests, while type 1 disables the UV lamp and the 220 nm stray-light test.
    ''' </summary>
    Friend Sub SetButtons()
        Try

            Select Case MyParent._Geraet.ConnectionType
                ' -99 and any value not listed (Case Else) produce the same set: only cmdNano
                ' stays enabled.
                Case -99
                    cmdWL.Enabled = False
                    cmdLampeUV.Enabled = False
                    cmdLampeVIS.Enabled = False
                    cmdStreulicht.Enabled = False
                    cmdStreulicht2.Enabled = False
                    cmdRauschen.Enabled = False
                    cmdNano.Enabled = True

                Case 0      'UV/VIS
                    cmdWL.Enabled = True
                    cmdLampeUV.Enabled = True
                    cmdLampeVIS.Enabled = True
                    cmdStreulicht.Enabled = True
                    cmdStreulicht2.Enabled = True
                    cmdRauschen.Enabled = True
                    cmdNano.Enabled = True

                Case 1      'VIS
                    cmdWL.Enabled = True
                    cmdLampeUV.Enabled = False
                    cmdLampeVIS.Enabled = True
                    cmdStreulicht.Enabled = True
                    cmdStreulicht2.Enabled = False
                    cmdRauschen.Enabled = True
                    cmdNano.Enabled = True
                    If MyParent._MN_User.Is_Staff = True Then
                        ' Only staff users on a device that reports VisCanSetHolmWLs get the
                        ' editable holmium wavelengths.
                        If MyParent._Geraet.VisCanSetHolmWLs Then SetVisWavelength()
                    End If

                Case Else
                    cmdWL.Enabled = False
                    cmdLampeUV.Enabled = False
                    cmdLampeVIS.Enabled = False
                    cmdStreulicht.Enabled = False
                    cmdStreulicht2.Enabled = False
                    cmdRauschen.Enabled = False
                    cmdNano.Enabled = True
            End Select
            cmdAuflösung.Enabled = False

        Catch ex As Exception
            WriteError("Sub SetButtons", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the editors, enlarges the form and fills the four boxes from the device's
    ''' GetHolmWavelength reply, formatted with CI. If the reply has fewer than four elements, an
    ''' index exception is thrown and logged, leaving the boxes partly filled.
    ''' </summary>
    Private Sub SetVisWavelength()
        Try
            txtWL1.Visible = True
            txtWL2.Visible = True
            txtWL3.Visible = True
            txtWL4.Visible = True
            lblWL1.Visible = True
            lblWL2.Visible = True
            lblWL3.Visible = True
            lblWL4.Visible = True
            cmdSaveWavelengths.Visible = True
            Me.Height = 285
            Dim NewPosition As New Point(12, 220)
            ProgressBar1.Location = NewPosition

            Dim HolmieWL() As Double = MyParent._Com1.GetHolmWavelength()

            txtWL1.Text = HolmieWL(0).ToString(CI)
            txtWL2.Text = HolmieWL(1).ToString(CI)
            txtWL3.Text = HolmieWL(2).ToString(CI)
            txtWL4.Text = HolmieWL(3).ToString(CI)

            ' Each of the four values is compared exactly with its fixed value in this line, so a
            ' value like 360.90001 also shows the warning. Nothing in this method hides the label
            ' again.
            If HolmieWL(0) <> 360.9 Or HolmieWL(1) <> 453.5 Or HolmieWL(2) <> 536.3 Or HolmieWL(3) <> 637.4 Then
                lblAchtung.Visible = True
            End If
        Catch ex As Exception
            WriteError("Sub SetVisWavelength", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passing True enables the parent's disconnect button and menu item. Passing False leaves both
    ''' unchanged rather than disabling them.
    ''' </summary>
    Private Sub SwitchOffButton(ByVal SwitchOff As Boolean)

        If SwitchOff Then
            MyParent.btnTrennen.Enabled = True
            MyParent.mnTrennen.Enabled = True
        End If

    End Sub

#End Region


End Class
