' Collects the settings for a kinetic photometer measurement (wavelength, interval, duration,
' cuvette, sample text and an optional control measurement) and writes them into the parent
' frmUVIS's _tData before closing. The parent must be assigned through SetMyParent before the form
' loads, because loading, labelling, error reporting, field highlighting and the measurement calls
' all go through it. Load fills the fixed choice lists and zeroes W1, Interval and Time. Shown
' then sets IsActivated, so the selection handlers ignore events raised while the lists are being
' filled. cmdOK checks the connection, removes the cuvette and starts the measurement, then
' validates each field, halting the measurement at the first failure; only a full pass fills
' _tData and closes the form.
#Region "Option Statements"
Option Explicit On
Option Strict On
#End Region

Imports System.Resources
Imports System.Globalization

Partial Friend Class frmSimpleKinetik
    'Class contains source-code for frmSimpleKinetik of the GarraVio project
    'Orders the photometer to perform kinetic measurements

#Region "Properties"

    ''' <summary>
    ''' Owning main form, assigned through SetMyParent; every language lookup, highlight,
    ''' measurement call and error report below dereferences it.
    ''' </summary>
    Private MyParent As frmUVIS
    ''' <summary>
    ''' Stays False until the Shown event, so the SelectedIndexChanged and TextChanged handlers skip
    ''' work caused by Load's own list filling and index setting.
    ''' </summary>
    Private IsActivated As Boolean = False
    ''' <summary>
    ''' Invariant culture, so numbers turned into text (list entries, error messages, warning
    ''' placeholders) look the same whatever the user's regional settings are.
    ''' </summary>
    Private CI As CultureInfo = System.Globalization.CultureInfo.InvariantCulture

#End Region

#Region "Initialize and Closing Objects"

    ''' <summary>
    ''' Drops the references held by the form; assigning Nothing to the Boolean resets it to its
    ''' default, False.
    ''' </summary>
    Private Sub CleanUp()
        Try
            MyParent = Nothing
            CI = Nothing
            IsActivated = Nothing

        Catch Ex As Exception
            'nothing to be done
        End Try
    End Sub

    ''' <summary>
    ''' Runs the base form's Dispose(True) and suppresses finalization, swallowing any exception so
    ''' disposal never throws.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Me.Dispose(True)
            GC.SuppressFinalize(Me)

        Catch Ex As Exception
            'nothing to be done
        End Try
    End Sub

    ''' <summary>
    ''' MyParent is not set yet here, so an exception routed to WriteError cannot reach the parent's
    ''' log and is silently swallowed there.
    ''' </summary>
    Friend Sub New()
        Try
            Me.InitializeComponent()
        Catch Ex As Exception
            WriteError("Sub New", Ex)
        End Try
    End Sub

    Friend Property SetMyParent() As frmUVIS
        Get
            Return Me.MyParent
        End Get
        Set(ByVal obj As frmUVIS)
            Me.MyParent = obj
        End Set
    End Property

    ''' <summary>
    ''' Builds "Form &lt;Name&gt;, &lt;Caller&gt;", a line break and the full exception text, then
    ''' passes it with the exception to the parent's WriteErrorM; any failure in this path,
    ''' including a missing parent, is swallowed so reporting never throws back to the caller.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As System.Exception)
        Try
            'write exception to log
            'inform user about error

            Dim Message As String = "Form " + Me.Name + ", " + Caller _
            + ControlChars.CrLf + e.ToString

            Me.MyParent.WriteErrorM(Message, e)

        Catch exc As Exception
            'nothing to be done
        End Try
    End Sub

#End Region

#Region "Form_Load"

    ''' <summary>
    ''' Fixes the size at 640 x 375, adding 12 pixels of height when the parent reports it is not
    ''' running on Vista, before filling the lists inside the Try.
    ''' </summary>
    Private Sub frmSimpleKinetik_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 640
        Me.Height = 375
        If Me.MyParent.Runs_On_Vista = False Then
            Me.Height = Me.Height + 12
        End If
        Try
            Me.ToolTip1.InitialDelay = 500
            Me.ToolTip1.ReshowDelay = 100
            Me.ToolTip1.AutoPopDelay = 5000

            ' Labels and the cuvette list are filled first; Set_Text clears and refills
            ' lstKuevette on every call.
            Me.Set_Text()

            ' Interval choices in seconds; the coupling handlers rely on their positions, where
            ' index 14 is 1200, 15 is 1800 and 16 is 3600.
            Me.lstInterval.Items.Add("3")
            Me.lstInterval.Items.Add("4")
            Me.lstInterval.Items.Add("5")
            Me.lstInterval.Items.Add("10")
            Me.lstInterval.Items.Add("15")
            Me.lstInterval.Items.Add("20")
            Me.lstInterval.Items.Add("30")
            Me.lstInterval.Items.Add("60")
            Me.lstInterval.Items.Add("90")
            Me.lstInterval.Items.Add("120")
            Me.lstInterval.Items.Add("180")
            Me.lstInterval.Items.Add("240")
            Me.lstInterval.Items.Add("300")
            Me.lstInterval.Items.Add("600")
            Me.lstInterval.Items.Add("1200")
            Me.lstInterval.Items.Add("1800")
            Me.lstInterval.Items.Add("3600")

            ' Duration choices in minutes; index 4 is 20, 6 is 40, 8 is 60 and 10 is 120, the
            ' targets and thresholds used with the long intervals.
            Me.lstZeit.Items.Add("2")
            Me.lstZeit.Items.Add("5")
            Me.lstZeit.Items.Add("10")
            Me.lstZeit.Items.Add("15")
            Me.lstZeit.Items.Add("20")
            Me.lstZeit.Items.Add("30")
            Me.lstZeit.Items.Add("40")
            Me.lstZeit.Items.Add("50")
            Me.lstZeit.Items.Add("60")
            Me.lstZeit.Items.Add("90")
            Me.lstZeit.Items.Add("120")
            Me.lstZeit.Items.Add("180")
            Me.lstZeit.Items.Add("240")
            Me.lstZeit.Items.Add("300")
            Me.lstZeit.Items.Add("600")

            ' Wavelength choices in nm; cmdOK still checks the chosen value against the device's
            ' minimum and 1100.
            Me.lstWellenlaenge.Items.Add("345")
            Me.lstWellenlaenge.Items.Add("365")
            Me.lstWellenlaenge.Items.Add("412")
            Me.lstWellenlaenge.Items.Add("436")
            Me.lstWellenlaenge.Items.Add("470")
            Me.lstWellenlaenge.Items.Add("520")
            Me.lstWellenlaenge.Items.Add("540")
            Me.lstWellenlaenge.Items.Add("550")
            Me.lstWellenlaenge.Items.Add("585")
            Me.lstWellenlaenge.Items.Add("620")
            Me.lstWellenlaenge.Items.Add("690")
            Me.lstWellenlaenge.Items.Add("800")
            Me.lstWellenlaenge.Items.Add("860")

            'Kontrolle
            Me.lstKontrolle.Items.Add(Me.MyParent._lang.GetLangVal("General", "No"))
            ' Index 0 is "No" and index 1 is "Yes"; cmdOK and the Kontrolle handler test these
            ' indices, not the translated text.
            Me.lstKontrolle.Items.Add(Me.MyParent._lang.GetLangVal("General", "Yes"))
            Me.lstKontrolle.SelectedIndex = 0
            ' Minutes 10 to 30 fill indices 0 to 20, followed by 60, 90, 120 and 240; index 10
            ' therefore preselects 20 minutes.
            For i As Integer = 10 To 30
                lstKontrollminuten.Items.Add(i.ToString(CI).Trim)
            Next i
            lstKontrollminuten.Items.Add("60")
            lstKontrollminuten.Items.Add("90")
            lstKontrollminuten.Items.Add("120")
            lstKontrollminuten.Items.Add("240")
            lstKontrollminuten.SelectedIndex = 10

            ' Disabled to match the "No" preselection, since the Kontrolle handler is still gated
            ' off during Load.
            lstKontrollminuten.Enabled = False
            lblMinuten.Enabled = False
            lblNach.Enabled = False

            ' Cleared so that W1, Interval and Time stay zero unless cmdOK completes its
            ' validation; closing by any other route leaves them at zero.
            Me.MyParent._tData.W1 = 0
            Me.MyParent._tData.Interval = 0
            Me.MyParent._tData.Time = 0

            ' Setting both limits to the current size makes the dialog non-resizable.
            MinimumSize = Size
            MaximumSize = Size

        Catch Ex As Exception
            WriteError("Sub Form_Load", Ex)
        End Try
    End Sub


    ''' <summary>
    ''' Raised after Load has finished, which is the point from which the handlers begin reacting to
    ''' user selections.
    ''' </summary>
    Private Sub frmSimpleKinetik_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Me.IsActivated = True
    End Sub

    ''' <summary>
    ''' Friend so it can be called again to relabel the form; lstKuevette is cleared before
    ''' refilling, so repeated calls do not duplicate entries, though they drop any current cuvette
    ''' selection.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            'Set Texts and ToolTiptexts for current language
            Me.Text = Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "Me.Text")
            ' Units are appended here rather than taken from the language file.
            Me.lblZeit.Text = Me.MyParent._lang.GetLangVal("frmCreateMethod", "lblTime2") + " [min]"
            Me.lblWellenlaenge.Text = Me.MyParent._lang.GetLangVal("frmCreateMethod", "WL") + " [nm]"
            Me.lblInterval.Text = Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "Interval")
            Me.lblKuevette.Text = Me.MyParent._lang.GetLangVal("frmScandaten", "Label2") + " : " 'Küvette
            Me.lblKontrollmessung.Text = Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "Kontrolle") + " : " 'Kontrolle
            Me.lblNach.Text = Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "Nach") + " : "
            Me.lblMinuten.Text = Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "Min") + " : "

            Me.lblProbe.Text = Me.MyParent._lang.GetLangVal("General", "Probe") + " : "

            Me.ToolTip1.SetToolTip(Me.cmdOK, Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "ToolTipOK"))
            Me.ToolTip1.SetToolTip(Me.cmdAbbrechen, Me.MyParent._lang.GetLangVal("General", "CloseWindow"))
            Me.ToolTip1.SetToolTip(Me.lstWellenlaenge, Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "ToolTipWL"))
            Me.ToolTip1.SetToolTip(Me.lstInterval, Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "ToolTipInt"))
            Me.ToolTip1.SetToolTip(Me.lstZeit, Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "ToolTipTime"))
            Me.ToolTip1.SetToolTip(Me.lstKontrolle, Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "ToolTipControl"))
            Me.ToolTip1.SetToolTip(Me.lstKontrollminuten, Me.MyParent._lang.GetLangVal("frmSimpleKinetik", "ToolTipControlTime"))

            'Populate lstKuevette
            Me.lstKuevette.Items.Clear()
            Me.lstKuevette.Items.Add(Me.MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item1"))
            Me.lstKuevette.Items.Add(Me.MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item2"))
            Me.lstKuevette.Items.Add(Me.MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item3"))
            Me.lstKuevette.Items.Add(Me.MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item4"))
            Me.lstKuevette.Items.Add(Me.MyParent._lang.GetLangVal("frmExperiment", "lstKuvette Item5"))

        Catch Ex As Exception
            WriteError("Sub Set_Text", Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the whole form whenever the mouse enters it.
    ''' </summary>
    Private Sub frmSimpleKinetik_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.Refresh()
    End Sub

#End Region

#Region "Kontrolle"

    ''' <summary>
    ''' Enables the minutes list and its two labels only while "Yes" (index 1) is selected.
    ''' </summary>
    Private Sub lstKontrolle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstKontrolle.SelectedIndexChanged
        Try
            If Not Me.IsActivated Then Exit Sub
            If lstKontrolle.SelectedIndex = 0 Then
                lstKontrollminuten.Enabled = False
                lblMinuten.Enabled = False
                lblNach.Enabled = False
            Else
                lstKontrollminuten.Enabled = True
                lblMinuten.Enabled = True
                lblNach.Enabled = True
            End If
        Catch Ex As Exception
            WriteError("Sub lstKontrolle_SelectedIndexChanged, lstKontrolle.SelectedIndex = " + Me.lstKontrolle.SelectedIndex.ToString(Me.CI), Ex)
        End Try
    End Sub

#End Region

#Region "Interval and Time"

    ''' <summary>
    ''' Selecting one of the three longest intervals raises the duration to a matching value: 1200 s
    ''' sets 40 min, 1800 s sets 60 min and 3600 s sets 120 min. Setting lstZeit.SelectedIndex here
    ''' also fires lstZeit's handler.
    ''' </summary>
    Private Sub lstInterval_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstInterval.SelectedIndexChanged
        Try
            If Not Me.IsActivated Then Exit Sub
            If lstInterval.Text.Trim.Length > 0 Then
                Me.MyParent.SetControlWindow(lstInterval)
            End If
            If lstInterval.SelectedIndex = 14 Then
                lstZeit.SelectedIndex = 6
            End If
            If lstInterval.SelectedIndex = 15 Then
                lstZeit.SelectedIndex = 8
            End If
            If lstInterval.SelectedIndex = 16 Then
                lstZeit.SelectedIndex = 10
            End If
        Catch Ex As Exception
            WriteError("Sub lstInterval_SelectedIndexChanged, lstInterval.SelectedIndex = " + Me.lstInterval.SelectedIndex.ToString(Me.CI), Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the duration up when it is too short for a long interval. For example, with 1800 s
    ''' selected, choosing 20 min (index 4, below 6) jumps to 60 min (index 8). The reassignment
    ''' re-enters this handler once, and that pass finds the index no longer below the threshold.
    ''' </summary>
    Private Sub lstZeit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstZeit.SelectedIndexChanged
        Try
            If Not Me.IsActivated Then Exit Sub
            If lstZeit.Text.Trim.Length > 0 Then
                Me.MyParent.SetControlWindow(lstZeit)
            End If
            If lstInterval.SelectedIndex = 14 And lstZeit.SelectedIndex < 4 Then
                lstZeit.SelectedIndex = 6
            End If
            If lstInterval.SelectedIndex = 15 And lstZeit.SelectedIndex < 6 Then
                lstZeit.SelectedIndex = 8
            End If
            If lstInterval.SelectedIndex = 16 And lstZeit.SelectedIndex < 8 Then
                lstZeit.SelectedIndex = 10
            End If
        Catch Ex As Exception
            WriteError("Sub lstZeit_SelectedIndexChanged, lstZeit.SelectedIndex = " + Me.lstZeit.SelectedIndex.ToString(Me.CI), Ex)
        End Try
    End Sub

#End Region

#Region "Küvette"

    ''' <summary>
    ''' Not wrapped in Try, unlike the other selection handlers.
    ''' </summary>
    Private Sub lstKuevette_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstKuevette.SelectedIndexChanged
        If Not Me.IsActivated Then Exit Sub

        If lstKuevette.Text.Trim.Length > 0 Then
            Me.MyParent.SetControlWindow(lstKuevette)
        End If

    End Sub
#End Region

#Region "cmdOK_Click"

    ''' <summary>
    ''' Checks that run before StartMeasurement simply leave; every check after it calls
    ''' HaltMeasurement(True) first, so a started measurement is not left running after a rejected
    ''' input.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim Message As String = String.Empty
        Dim IsTrennen As Boolean = False

        'Check if there is a connection to the photometer
        If Not Me.MyParent.CheckConnection(sender, e) Then
            ' The wait cursor is reset on this path only.
            System.Media.SystemSounds.Hand.Play()
            Application.UseWaitCursor = False
            Exit Sub
        End If

        'See if Instrument defined is compatible with Instrument connected
        If Me.MyParent._Geraet.IsIncompatible Then Me.MyParent.ShowWarnMessage()

        '16.04.2008: first remove cuvette from photometer and start measurement afterwards
        If Not Me.MyParent.RemoveCuvetteFromPhotometer() Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If

        Try
            ' The measurement starts before any field is validated, which is why each rejection
            ' below halts it.
            Me.MyParent.StartMeasurement()

            '04.03.2008 check for 40mm cuvette with Quariria Go!
            If lstKuevette.SelectedIndex = 3 And Not Me.MyParent._Geraet.Hat40MM Then
                Me.MyParent.HaltMeasurement(True)
                Message = Me.MyParent._lang.GetLangVal("General", "No40mm")
                System.Windows.Forms.MessageBox.Show(Message, Me.MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Me.MyParent.SetControlRed(lstKuevette, String.Empty)
                Exit Sub
            End If

            ' Each empty field is marked red and the first empty one stops the click; the fields
            ' are checked in the order wavelength, interval, duration, cuvette, then sample text.
            If lstWellenlaenge.Text.Trim = String.Empty Then
                Me.MyParent.SetControlRed(lstWellenlaenge, String.Empty)
                Me.MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            If lstInterval.Text.Trim = String.Empty Then
                Me.MyParent.SetControlRed(lstInterval, String.Empty)
                Me.MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            If lstZeit.Text.Trim = String.Empty Then
                Me.MyParent.SetControlRed(lstZeit, String.Empty)
                Me.MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            If lstKuevette.Text.Trim = String.Empty Then
                Me.MyParent.SetControlRed(lstKuevette, String.Empty)
                Me.MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            If txtProbe.Text.Trim = String.Empty Then
                Me.MyParent.SetControlRed(txtProbe, String.Empty, True)
                Me.MyParent.HaltMeasurement(True)
                Exit Sub
            End If

            ' Only checked when the control measurement is on; Val returns 0 for non-numeric text,
            ' so the "< 1" test also rejects such entries, and the list gains focus without being
            ' marked red.
            If lstKontrolle.SelectedIndex = 1 Then
                'Check Kontrollminuten
                If lstKontrollminuten.Text = String.Empty Then
                    Me.MyParent.HaltMeasurement(True)
                    lstKontrollminuten.Focus()
                    Exit Sub
                ElseIf Val(lstKontrollminuten.Text.Trim) < 1 Then
                    Me.MyParent.HaltMeasurement(True)
                    lstKontrollminuten.Focus()
                    Exit Sub
                End If
            End If

            ' The allowed range runs from the device's minimaleWellenLaenge up to 1100 nm; the
            ' "maxWL" and "minWL" placeholders in the translated message are filled in before it
            ' is shown.
            If Val(lstWellenlaenge.Text) > 1100 Or Val(lstWellenlaenge.Text) < Me.MyParent._Geraet.minimaleWellenLaenge Then
                Me.MyParent.HaltMeasurement(True)
                Message = Me.MyParent._lang.GetLangVal("General", "WrongWL6")
                Message = Message.Replace("maxWL", 1100.ToString(CI).Trim)
                Message = Message.Replace("minWL", Me.MyParent._Geraet.minimaleWellenLaenge.ToString(CI).Trim)
                System.Windows.Forms.MessageBox.Show(Message, Me.MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                lstWellenlaenge.Focus()
                Exit Sub
            End If

            ' Value is the interval converted from seconds to minutes. It is rejected when it
            ' exceeds the duration, which would leave fewer than two readings. For example, 3600 s
            ' gives 60 min: that passes with a 60 min duration (60 ≤ 60) but fails with 30 min.
            Dim Value As Double = Val(lstInterval.Text.Trim) / 60.0

            If Value > Val(lstZeit.Text.Trim) Then
                Me.MyParent.HaltMeasurement(True)
                Message = Me.MyParent._lang.GetLangVal("General", "WrongInterval")
                System.Windows.Forms.MessageBox.Show(Message, Me.MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' Val parses with the period as decimal separator and CInt rounds to even, so typed
            ' text such as "412.5" is stored as 412. Interval stays in seconds and Time in
            ' minutes.
            Me.MyParent._tData.W1 = CInt(Val(lstWellenlaenge.Text.Trim))
            Me.MyParent._tData.Interval = CInt(Val(lstInterval.Text.Trim))
            Me.MyParent._tData.Time = CInt(Val(lstZeit.Text.Trim))
            ' The sample text is stored untrimmed, although only its trimmed form was checked as
            ' non-empty.
            Me.MyParent._tData.SampleComments = txtProbe.Text

            Me.MyParent._tData.CuvetteString = lstKuevette.Text

            ' IsTrennen records whether this method disabled btnTrennen and mnTrennen. They are
            ' re-enabled after the Try only in that case, including when an exception was caught.
            If Me.MyParent.btnTrennen.Enabled Then
                IsTrennen = True
                Me.MyParent.btnTrennen.Enabled = False
                Me.MyParent.mnTrennen.Enabled = False
            End If

            ' Defaults to "--" and takes the millimetre value from the cuvette text by ordinal
            ' substring search; a text containing "20 mm" yields "20". If several patterns were
            ' present, the last matching check would win.
            Me.MyParent._tData.SampleAmount = "--"
            If lstKuevette.Text.IndexOf("2 mm", StringComparison.Ordinal) > -1 Then
                Me.MyParent._tData.SampleAmount = "2"
            End If
            If lstKuevette.Text.IndexOf("14 mm", StringComparison.Ordinal) > -1 Then
                Me.MyParent._tData.SampleAmount = "14"
            End If
            If lstKuevette.Text.IndexOf("10 mm", StringComparison.Ordinal) > -1 Then
                Me.MyParent._tData.SampleAmount = "10"
            End If
            If lstKuevette.Text.IndexOf("20 mm", StringComparison.Ordinal) > -1 Then
                Me.MyParent._tData.SampleAmount = "20"
            End If
            If lstKuevette.Text.IndexOf("40 mm", StringComparison.Ordinal) > -1 Then
                Me.MyParent._tData.SampleAmount = "40"
            End If
            If lstKuevette.Text.IndexOf("50 mm", StringComparison.Ordinal) > -1 Then
                Me.MyParent._tData.SampleAmount = "50"
            End If

            ' CInt on the string uses a culture-aware parse, so "25" becomes 25; a text that
            ' passed the Val check but does not parse as a whole would raise an exception that
            ' WriteError catches.
            If Me.lstKontrolle.SelectedIndex = 0 Then
                Me.MyParent._tData.Kontrolle = False
                Me.MyParent._tData.Kontrollminuten = 0

            Else
                Me.MyParent._tData.Kontrolle = True
                Me.MyParent._tData.Kontrollminuten = CInt(Me.lstKontrollminuten.Text.Trim)
            End If
            ' Reached only after every check has passed and _tData is filled.
            Me.Close()

        Catch Ex As Exception
            WriteError("Sub cmdOK_Click", Ex)

        End Try
        ' Runs whether the Try completed or an exception was caught, restoring the Trennen
        ' controls only if this click disabled them.
        If IsTrennen Then
            Me.MyParent.btnTrennen.Enabled = True
            Me.MyParent.mnTrennen.Enabled = True
        End If


    End Sub

#End Region

#Region "cmdAbbrechen_Click"

    ''' <summary>
    ''' Closes without touching _tData, so the values zeroed in Load remain.
    ''' </summary>
    Private Sub cmdAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unlike the other field handlers, this one is not gated by IsActivated and reacts to every
    ''' edit once the text is non-blank.
    ''' </summary>
    Private Sub txtProbe_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProbe.TextChanged
        If txtProbe.Text.Trim().Length > 0 Then
            Me.MyParent.SetControlWindow(txtProbe)
        End If
    End Sub
#End Region

#Region "Wavelength Checking"

    ''' <summary>
    ''' TextChanged fires for typed wavelengths as well as list selections, so free entries are
    ''' handed to SetControlWindow once they are non-blank.
    ''' </summary>
    Private Sub lstWellenlaenge_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWellenlaenge.TextChanged
        If Not Me.IsActivated Then Exit Sub

        If lstWellenlaenge.Text.Trim.Length > 0 Then
            Me.MyParent.SetControlWindow(lstWellenlaenge)
        End If
    End Sub

#End Region

End Class
