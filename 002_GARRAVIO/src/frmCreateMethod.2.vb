' Lets the user build or edit a numbered photometer method record (number, title, type,
' wavelengths, times, factors, cuvette, decimals, direction, turbidity and bar code). The
' constructor fills the fixed lists. SetMyParent must run next, because it adds the
' language-dependent entries and sets defaults that Is_Photometer, Set_Method, Set_Text and Load
' rely on through MyParent's language object. Set_Method copies a frmUVIS.MethodParameter into the
' controls, picking the group of fields by the type index. Set_As_Normal and Set_As_Kinetic go the
' other way, writing control text back into Method. Every handler routes exceptions through
' WriteError to the parent form.
Partial Friend Class frmCreateMethod
    Inherits System.Windows.Forms.Form

    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents lblReaktionszeit3 As System.Windows.Forms.Label
    Public WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents txtScanKinNo As System.Windows.Forms.TextBox
    Public WithEvents lblScanCinInt As System.Windows.Forms.Label
    Public WithEvents lblScanCinNo As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents txtScanCin1 As System.Windows.Forms.TextBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents txtScanCin2 As System.Windows.Forms.TextBox
    Public WithEvents lblScanCin2 As System.Windows.Forms.Label
    Public WithEvents lblScanCin1 As System.Windows.Forms.Label
    Public WithEvents lstScanKinInt As System.Windows.Forms.ComboBox
    Public WithEvents chkTurbidity As System.Windows.Forms.CheckBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lblToolTip As System.Windows.Forms.Label
    Public WithEvents txtBarCode As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Setting the parent also fills the type and direction lists and picks defaults, so it must
    ''' happen after the constructor has filled the fixed lists and before Set_Method overrides
    ''' those defaults.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value

            ' The order of these items is the method type code: index 0 normal, 1 multiwavelength,
            ' 2 scan, 3 kinetic. Set_Method turns MethodType straight into this index, and
            ' Is_Photometer(False) may append a fifth entry at index 4.
            lstTyp.Items.Add(MyParent._lang.GetLangVal("frmCreateMethod", "WL"))
            lstTyp.Items.Add(MyParent._lang.GetLangVal("frmCreateMethod", "Typ2"))
            lstTyp.Items.Add(MyParent._lang.GetLangVal("frmCreateMethod", "Typ3"))
            lstTyp.Items.Add(MyParent._lang.GetLangVal("frmUVIS", "MenuKinetik2"))
            lstTyp.SelectedIndex = 0

            lstRichtung.Items.Add(MyParent._lang.GetLangVal("frmCreateMethod", "Richtung1"))
            lstRichtung.Items.Add(MyParent._lang.GetLangVal("frmCreateMethod", "Richtung2"))
            lstRichtung.Items.Add(MyParent._lang.GetLangVal("frmCreateMethod", "Richtung3"))
            lstRichtung.SelectedIndex = 2

            ' Index 5 is the entry "1", the first whole-second interval after the five fractional
            ' ones added in the constructor.
            lstScanKinInt.SelectedIndex = 5

            ' Defaults: cuvette index 1 is "14", decimals index 1 is "1", and number index 0 is
            ' method 200.
            lstCuvette.SelectedIndex = 1
            lstDecimals.SelectedIndex = 1
            lstMinuten.SelectedIndex = 0
            lstNummer.SelectedIndex = 0
            lstSekunden.SelectedIndex = 0
            ' Runs last because ReadUnits needs MyParent to be set.
            ReadUnits()
        End Set
    End Property

    Friend WriteOnly Property Parent_Formular() As frmMethodCenter
        Set(ByVal Value As frmMethodCenter)
            ElternFormular = Value
        End Set
    End Property

    Friend WriteOnly Property Edit() As Boolean
        Set(ByVal Value As Boolean)
            IsEdit = Value
        End Set
    End Property

    Friend WriteOnly Property Set_Method() As frmUVIS.MethodParameter
        Set(ByVal Value As frmUVIS.MethodParameter)

            Method = Value

            Dim MethodNumber As Integer

            Try
                ' Val turns non-numeric text into 0. The number list starts at 200, so method 205
                ' selects index 5. A number outside 200–299 gives an out-of-range index, which
                ' throws, and the Catch then skips every later assignment.
                MethodNumber = CInt(Val(Method.MethodNumber.Trim))
                lstNummer.SelectedIndex = MethodNumber - 200
                txtTitel.Text = Method.MethodName
                ' A type of 4 only loads if Is_Photometer(False) added the fifth entry first.
                ' Otherwise setting the index throws and the fields stay at their defaults.
                lstTyp.SelectedIndex = CInt(Val(Method.MethodType.Trim))

                Select Case lstTyp.SelectedIndex
                    Case 0 'Normal
                        txtNormalWL.Text = Method.Wavelength1
                        lstUnit.Text = Method.Unit
                        txtForm.Text = Method.Form
                        txtF0.Text = Method.F0
                        txtF1.Text = Method.F1
                        txtF2.Text = Method.F2
                        txtF3.Text = Method.F3
                        txtF4.Text = Method.F4
                        txtVon.Text = Method.Range1
                        txtBis.Text = Method.Range2
                        ' The seconds and minutes lists both start at 0, so the stored value
                        ' equals the list index; for example, Time1 "30" selects index 30.
                        lstSekunden.SelectedIndex = CInt(Val(Method.Time1)) ' Sekunden
                        lstMinuten.SelectedIndex = CInt(Val(Method.Time2)) ' Minuten
                        txtBarCode.Text = Method.BAR_Code_Number.ToString(CI)

                        ' With a device connected that does not allow self calibration, the bar
                        ' code is forced to "0" and locked. Set_As_Normal then stores 0 because
                        ' the box is disabled. With no connection the box keeps its loaded value.
                        If Not (MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE) Then

                            If Not MyParent._Geraet.AllowSelfCalibration Then
                                txtBarCode.Enabled = False
                                txtBarCode.Text = "0"
                            Else
                                txtBarCode.Enabled = True
                            End If
                        End If

                    Case 1 'Multiwavelength
                        txtMultiWL1.Text = Method.Wavelength1
                        txtMultiWL2.Text = Method.Wavelength2
                        txtMultiWL3.Text = Method.Wavelength3
                        txtMultiWL4.Text = Method.Wavelength4

                    Case 2 'Wellenlängenscan
                        txtScanWL1.Text = Method.Wavelength1
                        txtScanWL2.Text = Method.Wavelength2

                    Case 3 'Kinetik
                        txtKinetikWL.Text = Method.Wavelength1
                        txtTime1.Text = Method.Time1
                        txtTime2.Text = Method.Time2

                    Case 4 'ScanCIN
                        txtScanCin1.Text = Method.Wavelength1
                        txtScanCin2.Text = Method.Wavelength2
                        txtScanKinNo.Text = Method.ScanKineticNumber

                        ' Maps the stored interval text to the list built in the constructor. Both
                        ' two-digit and short forms of the fractions are accepted.
                        Select Case Method.ScanKineticTime
                            Case "0"
                                lstScanKinInt.SelectedIndex = 0
                            Case "0.1", "0.10"
                                lstScanKinInt.SelectedIndex = 1
                            Case "0.25"
                                lstScanKinInt.SelectedIndex = 2
                            Case "0.5", "0.50"
                                lstScanKinInt.SelectedIndex = 3
                            Case "0.75"
                                lstScanKinInt.SelectedIndex = 4
                            Case Else
                                ' Whole seconds sit four places after the fractional entries; for
                                ' example, "7" gives 7 + 4 = 11, which is the item "7".
                                lstScanKinInt.SelectedIndex = CInt(Val(Method.ScanKineticTime.Trim) + 4)
                        End Select
                End Select

                ' A cuvette value outside these cases leaves the current selection, which is "14"
                ' when set by SetMyParent. "0" clears the selection and shows "---" instead.
                Select Case Method.Cuvette
                    Case "10"
                        lstCuvette.SelectedIndex = 0
                    Case "14"
                        lstCuvette.SelectedIndex = 1
                    Case "20"
                        lstCuvette.SelectedIndex = 2
                    Case "40"
                        lstCuvette.SelectedIndex = 3
                    Case "50"
                        lstCuvette.SelectedIndex = 4
                    Case "0"
                        lstCuvette.SelectedIndex = -1
                        lstCuvette.Text = "---"
                End Select

                ' Unmatched decimal values likewise keep the previous selection.
                Select Case Method.Decimals
                    Case "0"
                        lstDecimals.SelectedIndex = 0
                    Case "1"
                        lstDecimals.SelectedIndex = 1
                    Case "2"
                        lstDecimals.SelectedIndex = 2
                    Case "3"
                        lstDecimals.SelectedIndex = 3
                End Select

                ' The direction code equals the list index, and Set_As_Normal writes SelectedIndex
                ' back, so the value survives a load and save round trip.
                Select Case Method.Direction
                    Case "0"
                        lstRichtung.SelectedIndex = 0
                    Case "1"
                        lstRichtung.SelectedIndex = 1
                    Case "2"
                        lstRichtung.SelectedIndex = 2
                End Select

                ' Only the exact text "1" turns turbidity on; anything else, including an empty
                ' string, leaves it off.
                If Method.MeasureTurbidity = "1" Then
                    chkTurbidity.Checked = True
                Else
                    chkTurbidity.Checked = False
                End If

            Catch ex As Exception
                WriteError("Property SetMethod, value = " & Value.ToString, ex)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Invariant culture keeps list entries and numbers free of locale-specific formatting. After
    ''' CleanUp sets this to Nothing, ToString(CI) falls back to the current culture.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' Set from outside through the Edit property.
    ''' </summary>
    Private IsEdit As Boolean = False
    Private ResultOK As Boolean = False
    Private IsPhotometerMethod As Boolean = False
    Private MethodIsSaved As Boolean = False

    ''' <summary>
    ''' Adds the fifth type entry, which Set_Method treats as the scan kinetic case. It must run
    ''' after SetMyParent, because it reads MyParent, and before Set_Method for such a method to
    ''' load.
    ''' </summary>
    Friend WriteOnly Property Is_Photometer() As Boolean
        Set(ByVal Value As Boolean)

            IsPhotometerMethod = Value

            If Value = False Then
                lstTyp.Items.Add(MyParent._lang.GetLangVal("frmCreateMethod", "Typ5"))
            End If
        End Set
    End Property


#Region "Handles-Stuff"

    ''' <summary>
    ''' Drops the references to the method, the forms and the parent, disposes both fonts and resets
    ''' the flags. After this, any WriteError call fails on the missing parent and is silently
    ''' swallowed.
    ''' </summary>
    Private Sub CleanUp()
        Try

            Method = Nothing
            NewMethod = Nothing
            ElternFormular = Nothing

            If Not (nFont Is Nothing) Then
                nFont.Dispose()
                nFont = Nothing
            End If

            If Not (fFont Is Nothing) Then
                fFont.Dispose()
                fFont = Nothing
            End If

            CI = Nothing
            MyParent = Nothing
            IsEdit = False
            ResultOK = False
            IsPhotometerMethod = False
            MethodIsSaved = False

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overloads the inherited parameterless Dispose. Any exception from the protected
    ''' Dispose(True) is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            ' Called after Dispose(True) so the garbage collector does not also run a finalizer
            ' for this form.
            GC.SuppressFinalize(Me)

        Catch ex As Exception
        End Try
    End Sub

#End Region 'Handles-Stuff


#Region "Kopf"

    ''' <summary>
    ''' Builds the message from the form name, the caller label and the full exception text, then
    ''' hands it to the parent. Its own failures are swallowed so that logging from inside a Catch
    ''' block never raises a second exception.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim Mess As String = "Form " & Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(Mess, e)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The group boxes reuse the same language keys as the lstTyp entries, so each box title
    ''' matches the method type whose fields it holds. Called from Load.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            GroupBox1.Text = MyParent._lang.GetLangVal("frmCreateMethod", "GroupBox1")
            GroupBox2.Text = MyParent._lang.GetLangVal("frmCreateMethod", "GroupBox2")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmUVIS", "MenuKinetik2")
            GroupBox4.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Typ3")
            GroupBox5.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Typ2")
            GroupBox6.Text = MyParent._lang.GetLangVal("frmCreateMethod", "Typ5")

            lblNummer.Text = MyParent._lang.GetLangVal("Photometer", "Nummer")
            lblTitel.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblTitel")
            lblTyp.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblTyp")
            lblDecimals.Text = MyParent._lang.GetLangVal("General", "Decimals")
            lblTime1.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblTime1")
            lblTime2.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblTime2")
            lblWellenlänge2.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL")
            lblKuevette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : "
            lblUnit.Text = MyParent._lang.GetLangVal("Photometer", "Einheit")
            lblRichtung.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblRichtung")
            lblWellenlänge.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL")
            lblForm.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblForm")
            lblVon.Text = MyParent._lang.GetLangVal("General", "Von")
            lblBis.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblBis")
            lblScan1.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblScan1")
            lblScan2.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblScan2")
            lblReaktionszeit.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblReaktionszeit2")
            lblReaktionszeit3.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblReaktionszeit2")

            lblMulti1.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " 1"
            lblMulti2.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " 2"
            lblMulti3.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " 3"
            lblMulti4.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " 4"

            lblScanCin1.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " 1"
            lblScanCin2.Text = MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " 2"
            lblScanCinNo.Text = MyParent._lang.GetLangVal("General", "ZScan")

            lblScanCinInt.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblScanKinInt")
            lblInSec.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblInSec")
            lblInMin.Text = MyParent._lang.GetLangVal("frmCreateMethod", "lblInMin")

            chkTurbidity.Text = MyParent._lang.GetLangVal("frmStandard", "chkNTU")

            ToolTip1.SetToolTip(Me.cmdCheck, MyParent._lang.GetLangVal("frmCreateMethod", "ToolTip1"))
            ToolTip1.SetToolTip(Me.cmdSave, MyParent._lang.GetLangVal("frmCreateMethod", "ToolTip2"))
            ToolTip1.SetToolTip(Me.cmdBeenden, MyParent._lang.GetLangVal("General", "CloseWindow"))

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    Friend Sub New()
        ' InitializeComponent must come first because the loops below fill controls it creates.
        Try
            InitializeComponent()

            ' Both fonts are created here and disposed in CleanUp.
            nFont = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
            fFont = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point)

            Dim I As Integer
            Dim num As Integer
            Dim i2 As Integer

            ' Numbers 200–299 make the list index equal the method number minus 200, the offset
            ' Set_Method relies on.
            For I = 200 To 299
                lstNummer.Items.Add(I.ToString(CI).Trim)
            Next

            For i2 = 0 To 59
                lstSekunden.Items.Add(i2.ToString(CI).Trim)
                lstSekunden2.Items.Add(i2.ToString(CI).Trim)
            Next

            ' The minute lists run 0–999 and the second lists 0–59. In both, the index equals the
            ' value.
            For num = 0 To 999
                lstMinuten.Items.Add(num.ToString(CI).Trim)
                lstMinuten2.Items.Add(num.ToString(CI).Trim)
            Next

            lstDecimals.Items.Add("0")
            lstDecimals.Items.Add("1")
            lstDecimals.Items.Add("2")
            lstDecimals.Items.Add("3")

            lstCuvette.Items.Add("10")
            lstCuvette.Items.Add("14")
            lstCuvette.Items.Add("20")
            lstCuvette.Items.Add("40")
            lstCuvette.Items.Add("50")

            ' Five fractional intervals come first, then 1–60 seconds at indexes 5–64, giving the
            ' "seconds + 4" rule in Set_Method.
            lstScanKinInt.Items.Add("0")
            lstScanKinInt.Items.Add("0.10")
            lstScanKinInt.Items.Add("0.25")
            lstScanKinInt.Items.Add("0.50")
            lstScanKinInt.Items.Add("0.75")

            For I = 1 To 60
                lstScanKinInt.Items.Add(I.ToString(CI))
            Next

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hands lstUnit to a clsUnits instance after giving it the parent. The instance is disposed by
    ''' the Using block as soon as the list has been assigned.
    ''' </summary>
    Private Sub ReadUnits()
        Try
            Using Units As New clsUnits
                Units.SetMyParent = MyParent
                Units.Get_List = lstUnit
            End Using
        Catch ex As Exception
            WriteError("Sub ReadUnits", ex)
        End Try
    End Sub

    Private Sub frmCreateMethod_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Try

            ' The size is fixed in code, with 12 extra pixels of height when the parent reports it
            ' is not running on Vista.
            Me.Width = 655
            Me.Height = 450

            If Not MyParent.Runs_On_Vista Then
                Me.Height += 12
            End If

            ' High tab indexes, grouped per type panel, make the tab key move through the panels
            ' in order after the controls set in the designer.
            lstUnit.TabIndex = 8100
            txtForm.TabIndex = 8200
            lstRichtung.TabIndex = 8300
            txtVon.TabIndex = 8400
            txtBis.TabIndex = 8500
            lstSekunden.TabIndex = 8600
            lstMinuten.TabIndex = 8700
            txtNormalWL.TabIndex = 8800

            txtF0.TabIndex = 8900
            txtF1.TabIndex = 9000
            txtF2.TabIndex = 9100
            txtF3.TabIndex = 9200
            txtF4.TabIndex = 9300

            txtMultiWL1.TabIndex = 9400
            txtMultiWL2.TabIndex = 9500
            txtMultiWL3.TabIndex = 9600
            txtMultiWL4.TabIndex = 9700

            lstSekunden2.TabIndex = 9800
            lstMinuten2.TabIndex = 9900

            txtScanWL1.TabIndex = 10000
            txtScanWL2.TabIndex = 10100

            txtTime1.TabIndex = 10200
            txtTime2.TabIndex = 10300

            txtKinetikWL.TabIndex = 10400

            txtScanCin1.TabIndex = 10500
            txtScanCin2.TabIndex = 10600
            txtScanKinNo.TabIndex = 10700
            lstScanKinInt.TabIndex = 10800

            ' Tooltip timings in milliseconds: half a second before showing, 0.1 s between tips, 5
            ' s before hiding.
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000
            lblToolTip.Text = String.Empty

            Set_Text()
            cmdSave.Enabled = True
            ' Reads Method, so Set_Method should have run before the form loads. Any failure here
            ' is caught and logged.
            lstUnit.Text = Method.Unit
            ' Setting the minimum and maximum to the current size stops the user resizing the
            ' form.
            MinimumSize = Size
            MaximumSize = Size

        Catch ex As Exception
            WriteError("Sub frmCreateMethod_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a kinetic (type 3) method from the controls. Only the first wavelength is kept, and
    ''' fields that a kinetic method does not use are set to "0" so no values from another type stay
    ''' in the record.
    ''' </summary>
    Private Sub Set_As_Kinetic()
        Method.MethodNumber = lstNummer.Text.Trim
        Method.MethodName = txtTitel.Text.Trim
        Method.MethodType = "3"
        Method.CalculationType = "0"
        Method.Wavelength1 = txtKinetikWL.Text.Trim
        Method.Wavelength2 = "0"
        Method.Wavelength3 = "0"
        Method.Wavelength4 = "0"

        Method.Unit = lstUnit.Text.Trim
        Method.Form = txtForm.Text.Trim
        ' Unlike a normal method, the times come from free-text boxes rather than the seconds and
        ' minutes lists, so they are not limited to list values.
        Method.Time1 = txtTime1.Text.Trim
        Method.Time2 = txtTime2.Text.Trim

        Method.Cuvette = lstCuvette.Text.Trim

        Method.F0 = "0"
        Method.F1 = "0"
        Method.F2 = "0"
        Method.F3 = "0"
        Method.F4 = "0"
        Method.Range1 = "0"
        Method.Range2 = "0"
        Method.Decimals = lstDecimals.Text.Trim
        ' Direction is always "0" for kinetics, whatever lstRichtung shows.
        Method.Direction = "0"
        Method.Correction = "0"
        Method.IsScanKinetic = "0"
        Method.ScanKineticNumber = "0"
        Method.ScanKineticTime = "0"

        If chkTurbidity.Checked Then
            Method.MeasureTurbidity = "1"
        Else
            Method.MeasureTurbidity = "0"
        End If
    End Sub

    ''' <summary>
    ''' Writes a normal (type 0) single-wavelength method from the controls, with the factor, range,
    ''' time and direction fields filled and the multiwavelength and scan fields set to "0".
    ''' </summary>
    Private Sub Set_As_Normal()

        Method.MethodNumber = lstNummer.Text.Trim
        Method.MethodName = txtTitel.Text.Trim
        Method.MethodType = "0"
        Method.CalculationType = "0"
        Method.Wavelength1 = txtNormalWL.Text.Trim
        Method.Wavelength2 = "0"
        Method.Wavelength3 = "0"
        Method.Wavelength4 = "0"
        Method.Unit = lstUnit.Text.Trim
        Method.Form = txtForm.Text.Trim
        Method.Time1 = lstSekunden.Text.Trim
        Method.Time2 = lstMinuten.Text.Trim
        Method.Cuvette = lstCuvette.Text.Trim
        ' The factors are copied untrimmed, unlike the other text fields.
        Method.F0 = txtF0.Text
        Method.F1 = txtF1.Text
        Method.F2 = txtF2.Text
        Method.F3 = txtF3.Text
        Method.F4 = txtF4.Text
        Method.Range1 = txtVon.Text.Trim
        Method.Range2 = txtBis.Text.Trim
        Method.Decimals = lstDecimals.Text.Trim
        ' Stores the list index rather than the text. With nothing selected this becomes "-1".
        Method.Direction = lstRichtung.SelectedIndex.ToString(CI).Trim
        Method.Correction = "0"
        Method.IsScanKinetic = "0"
        Method.ScanKineticNumber = "0"
        Method.ScanKineticTime = "0"

        If chkTurbidity.Checked Then
            Method.MeasureTurbidity = "1"
        Else
            Method.MeasureTurbidity = "0"
        End If

        ' A disabled box means the device may not self-calibrate (see Set_Method), so 0 is stored.
        ' Otherwise Val reads the leading number and turns text that is not a number into 0.
        If txtBarCode.Enabled Then
            Method.BAR_Code_Number = CInt(Val(txtBarCode.Text.Trim))
        Else
            Method.BAR_Code_Number = 0
        End If

    End Sub

#End Region 'Kopf

End Class
