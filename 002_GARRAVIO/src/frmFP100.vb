' Settings dialog for an FP 100 pump that talks through the parent form's serial port. On load it
' builds a clsFP100 from the parent's port name and autosampler port, reports whether the pump
' answered, and if so copies the pump's values into text boxes and labels. Saving first
' range-checks each box, then assigns the values to the pump's properties and reads Save_Status
' back to decide which message to show. MyParent must be assigned through SetMyParent before the
' form loads, because almost every method dereferences it.
Imports System.Globalization

Partial Friend Class frmFP100

    ''' <summary>
    ''' Owner form that supplies language texts, device settings, the serial port, logging and
    ''' control colouring; it is Nothing until SetMyParent is assigned.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Created in Load and Nothing before that; each user checks it for Nothing except FillContent,
    ''' which is reached only from ShowSearchResult after that check.
    ''' </summary>
    Private Pumpe As clsFP100 = Nothing
    ''' <summary>
    ''' Invariant culture, so pump numbers are displayed the same way whatever the UI culture is.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture

#Region "Dispose"

    ''' <summary>
    ''' Calls the Boolean Dispose overload and then suppresses finalization; any exception is
    ''' swallowed, and SuppressFinalize is skipped if Dispose(True) throws.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the pump, drops the shared references and resets the application-wide wait cursor;
    ''' errors are logged rather than rethrown.
    ''' </summary>
    Private Sub CleanUp()
        Try
            If Not Pumpe Is Nothing Then
                Pumpe.Dispose()
                Pumpe = Nothing
            End If
            MyParent = Nothing
            CI = Nothing
            Application.UseWaitCursor = False
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

#End Region

#Region "Initializiation"

    Public Sub New()
        Try
            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()
        Catch ex As Exception
            ' MyParent is still Nothing at this point, so WriteError's own Try discards this
            ' report.
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Read/write property despite its name; it must be set before Show so that Load can read the
    ''' parent's device settings.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

#End Region

#Region "Load"

    Private Sub frmFP100_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'Fenstergröße
            Me.Width = 480
            Me.Height = 450

            'höhe ändern
            If MyParent.Runs_On_Vista = False Then
                Me.Height = Me.Height + 12
            End If

            'Texte setzen
            SetText()

            'Buttons sperren
            cmdSave.Enabled = False
            cmdStandard.Enabled = False
            cmdSuchen.Enabled = False

            'Prozedur zum Suchen aufrufen
            Dim PortName As String = String.Empty
            Dim PortNumber As String = MyParent._Geraet.UsedAutosamplerPort
            ' With connection type NONE the pump gets an empty port name, while the autosampler
            ' port number is always passed.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                PortName = String.Empty
            Else
                PortName = MyParent._Com1.Com1.PortName
            End If
            Pumpe = New clsFP100(PortName, PortNumber)
            Pumpe.SetMyParent = MyParent
            ' Is_Connected is read right after construction, with no FindPump call in between,
            ' unlike the search button.
            ShowSearchResult()
        Catch ex As Exception
            WriteError("frmFP100_Load", ex)
        End Try
    End Sub

    Private Sub SetText()
        ' The label captions set here end in " : ", and FillContent later rebuilds them with the
        ' same keys and appends the values.
        Me.Text = "Labco UV/VIS - FP 100 " & MyParent._lang.GetLangVal("frmUVIS", "ToolTipIcon Settings")
        Me.lblDeviceRunTime.Text = MyParent._lang.GetLangVal("frmFP100", "DeviceRunTime") & " : "
        Me.lblExtern.Text = "PS (9v) extern : "
        Me.lblIntern.Text = "PS (9v) intern : "
        Me.lblLimit.Text = MyParent._lang.GetLangVal("frmFP100", "RequestLimit") & " : "
        Me.lblPumpRunTime.Text = MyParent._lang.GetLangVal("frmFP100", "PumpRunTime") & " : "
        Me.lblPumpSpeed.Text = MyParent._lang.GetLangVal("frmFP100", "PumpSpeed") & " : "
        Me.lblPumpTime.Text = MyParent._lang.GetLangVal("frmFP100", "PumpTime") & " : "
        Me.lblRinseTime.Text = MyParent._lang.GetLangVal("frmFP100", "RinseTime") & " : "
        Me.lblInterval.Text = MyParent._lang.GetLangVal("frmFP100", "RequestInterval") & " : "
        Me.lblVoltage.Text = MyParent._lang.GetLangVal("frmFP100", "PumpVoltage") & " : "

        ' Shows the "no pump" text until FillContent replaces it with the pump's version and board
        ' information.
        Me.GroupBox1.Text = MyParent._lang.GetLangVal("frmFP100", "NoFP100")

        ' The OK button borrows the Abbrechen tooltip and Save borrows the OK tooltip, because OK
        ' only closes the form and Save writes to the pump.
        Me.ToolTip1.SetToolTip(Me.cmdOK, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdAbbrechen"))
        Me.ToolTip1.SetToolTip(Me.cmdSave, MyParent._lang.GetLangVal("frmEinstellungen", "ToolTip cmdOK"))
        Me.ToolTip1.SetToolTip(Me.cmdStandard, MyParent._lang.GetLangVal("frmProbenwechsler", "Standard"))
        Me.ToolTip1.SetToolTip(Me.cmdSuchen, MyParent._lang.GetLangVal("frmFP100", "cmdSuchen"))
    End Sub

    ''' <summary>
    ''' Search and Save/Standard are enabled in opposite states: Search only when no pump answered,
    ''' Save and Standard only when one did. If Pumpe is Nothing, nothing changes and all three
    ''' buttons stay disabled.
    ''' </summary>
    Private Sub ShowSearchResult()
        If Not Pumpe Is Nothing Then
            Dim sMsg As String = String.Empty
            If Pumpe.Is_Connected = False Then
                sMsg = MyParent._lang.GetLangVal("frmFP100", "NoFP1002")
                MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                cmdSave.Enabled = False
                cmdStandard.Enabled = False
                cmdSuchen.Enabled = True
            Else
                sMsg = MyParent._lang.GetLangVal("frmFP100", "FP100Gefunden") & " " & Pumpe.Port_Name
                MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                cmdSave.Enabled = True
                cmdStandard.Enabled = True
                cmdSuchen.Enabled = False

                'Inhalt anzeigen
                FillContent()
            End If
        End If
    End Sub

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            ' The entry holds the form name, the calling routine and the full exception text; a
            ' failure while forwarding it is swallowed so that logging never throws out of a Catch
            ' block.
            Dim s As String = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(s, e)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Control changed or clicked"

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' When CheckOK returns False it has already clamped the offending box, so the user sees
        ' the corrected value and must press Save again.
        If CheckOK() = True Then
            'Infos speichern
            SavePumpValues()
        End If
    End Sub

    Private Sub cmdStandard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStandard.Click
        ' The defaults lie inside CheckOK's ranges (speed 255 of 50..255, times 10 of 1..255,
        ' interval 2 and limit 3 of 1..20), so the save call passes validation.
        Me.txtPumpSpeed.Text = "255"
        Me.txtPumpTime.Text = "10"
        Me.txtRequestInterval.Text = "2"
        Me.txtRequestLimit.Text = "3"
        Me.txtRinseTime.Text = "10"
        'sichern
        cmdSave_Click(sender, e)
        'log
        MyParent._Writer.Save_Message = " --- set FP 100 values to standard values by user " & MyParent._MN_User.User_Name
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub cmdSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSuchen.Click
        If Not Pumpe Is Nothing Then
            ' Repeats the pump search and then rechecks the result, which may enable Save and
            ' Standard.
            Pumpe.FindPump()
            ShowSearchResult()
        End If
    End Sub

    Private Sub SavePumpValues()
        Dim status As Boolean = False
        Try
            If Not Pumpe Is Nothing Then
                With Pumpe
                    If .Is_Connected = True Then
                        ' Save_Status is reset before the assignments, so the value read
                        ' afterwards reflects only this save.
                        .Save_Status = False
                        ' CheckOK has already rejected out-of-range numbers, but CInt still throws
                        ' on text that is not numeric; the Catch then logs the error and reports
                        ' the save as failed.
                        .Pump_Speed = CInt(txtPumpSpeed.Text.Trim)
                        .Pump_Time = CInt(txtPumpTime.Text.Trim)
                        .Rinse_Time = CInt(txtRinseTime.Text.Trim)
                        .Request_Interval = CInt(txtRequestInterval.Text.Trim)
                        .Request_Limit = CInt(txtRequestLimit.Text.Trim)
                        status = .Save_Status
                    Else
                        status = False
                    End If
                End With
            Else
                status = False
            End If
        Catch ex As Exception
            WriteError("Sub SavePumpValues", ex)
            status = False
        End Try
        'Meldung
        Dim sMsg As String = String.Empty
        If status = True Then
            sMsg = MyParent._lang.GetLangVal("frmFP100", "FP100Saved")
        Else
            sMsg = MyParent._lang.GetLangVal("frmFP100", "FP100NotSaved")
        End If
        ' The same Information icon is used for both the success message and the failure message.
        MessageBox.Show(sMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region

#Region "Check"

    ''' <summary>
    ''' Boxes are checked in a fixed order, and the check stops at the first value out of range.
    ''' Example: a speed of "300" becomes "255" (and "30" becomes "50"), the box is marked red and
    ''' False is returned, so later boxes are not checked.
    ''' </summary>
    Private Function CheckOK() As Boolean
        'Prüft die aktuell in die TextBoxen eingetragenen Werte ob sie gültig sind
        Try
            'TextBoxen einzeln prüfen
            Dim check As Integer = 0
            'pump speed
            check = CInt(txtPumpSpeed.Text.Trim)
            If check > 255 Then
                ' Setting Text fires the TextChanged handler, which calls SetControlWindow first,
                ' so SetControlRed is the last call applied to the box.
                txtPumpSpeed.Text = "255"
                MyParent.SetControlRed(txtPumpSpeed, String.Empty, False)
                Return False
            ElseIf check < 50 Then
                txtPumpSpeed.Text = "50"
                MyParent.SetControlRed(txtPumpSpeed, String.Empty, False)
                Return False
            End If

            'pump time
            check = CInt(txtPumpTime.Text.Trim)
            If check > 255 Then
                txtPumpTime.Text = "255"
                MyParent.SetControlRed(txtPumpTime, String.Empty, False)
                Return False
            ElseIf check < 1 Then
                txtPumpTime.Text = "1"
                MyParent.SetControlRed(txtPumpTime, String.Empty, False)
                Return False
            End If

            'Rinse time
            check = CInt(txtRinseTime.Text.Trim)
            If check > 255 Then
                txtRinseTime.Text = "255"
                MyParent.SetControlRed(txtRinseTime, String.Empty, False)
                Return False
            ElseIf check < 1 Then
                txtRinseTime.Text = "1"
                MyParent.SetControlRed(txtRinseTime, String.Empty, False)
                Return False
            End If

            'Request Interval
            check = CInt(txtRequestInterval.Text.Trim)
            If check > 20 Then
                txtRequestInterval.Text = "20"
                MyParent.SetControlRed(txtRequestInterval, String.Empty, False)
                Return False
            ElseIf check < 1 Then
                txtRequestInterval.Text = "1"
                MyParent.SetControlRed(txtRequestInterval, String.Empty, False)
                Return False
            End If

            'Request Limit
            check = CInt(txtRequestLimit.Text.Trim)
            If check > 20 Then
                txtRequestLimit.Text = "20"
                MyParent.SetControlRed(txtRequestLimit, String.Empty, False)
                Return False
            ElseIf check < 1 Then
                txtRequestLimit.Text = "1"
                MyParent.SetControlRed(txtRequestLimit, String.Empty, False)
                Return False
            End If

        Catch ex As Exception
            ' Text that is not numeric makes CInt throw, so no box is marked red and only the log
            ' records the cause.
            WriteError("Function CheckOK", ex)
            Return False
        End Try
        Return True
    End Function

#End Region

#Region "Show values"

    ''' <summary>
    ''' Assigning each text box fires its TextChanged handler as well.
    ''' </summary>
    Private Sub FillContent()
        'Useinfos
        Dim sInfo As String
        Try
            With Pumpe
                txtPumpSpeed.Text = .Pump_Speed.ToString(CI)
                txtPumpTime.Text = .Pump_Time.ToString(CI)
                txtRinseTime.Text = .Rinse_Time.ToString(CI)
                txtRequestInterval.Text = .Request_Interval.ToString(CI)
                txtRequestLimit.Text = .Request_Limit.ToString(CI)

                'Info
                lblDeviceRunTime.Text = MyParent._lang.GetLangVal("frmFP100", "DeviceRunTime") & " : " & .Device_Run_Time
                ' The supply and pump voltages are shown with an " mV" suffix, while the run times
                ' are joined as they are without CI.
                lblExtern.Text = "PS (9v) extern : " & .PS_Extern.ToString(CI) & " mV"
                lblIntern.Text = "PS (9v) intern : " & .PS_Intern.ToString(CI) & " mV"
                lblPumpRunTime.Text = MyParent._lang.GetLangVal("frmFP100", "PumpRunTime") & " : " & .Pump_Run_Time
                lblVoltage.Text = MyParent._lang.GetLangVal("frmFP100", "PumpVoltage") & " : " & .Pump_Voltage.ToString(CI) & " mV"

                ' The group box caption becomes software version, board serial, application and
                ' revision, separated by ", ".
                sInfo = .Software_Version & ", " & .Board_SN & ", " & .Board_APP & ", " & .Board_REV
                Me.GroupBox1.Text = sInfo
            End With
        Catch ex As Exception
            WriteError("Sub FillContent", ex)
        End Try
    End Sub

#End Region

    Private Sub txtPumpTime_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPumpTime.TextChanged
        ' Only non-empty text calls SetControlWindow; this handler also runs when the code itself
        ' sets the text in CheckOK, FillContent or cmdStandard_Click.
        If txtPumpTime.Text.Length > 0 Then MyParent.SetControlWindow(txtPumpTime)
    End Sub

    Private Sub txtRinseTime_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRinseTime.TextChanged
        If txtRinseTime.Text.Length > 0 Then MyParent.SetControlWindow(txtRinseTime)
    End Sub

    Private Sub txtPumpSpeed_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPumpSpeed.TextChanged
        If txtPumpSpeed.Text.Length > 0 Then MyParent.SetControlWindow(txtPumpSpeed)
    End Sub

    Private Sub txtRequestInterval_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRequestInterval.TextChanged
        If txtRequestInterval.Text.Length > 0 Then MyParent.SetControlWindow(txtRequestInterval)
    End Sub

    Private Sub txtRequestLimit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRequestLimit.TextChanged
        If txtRequestLimit.Text.Length > 0 Then MyParent.SetControlWindow(txtRequestLimit)
    End Sub
End Class
