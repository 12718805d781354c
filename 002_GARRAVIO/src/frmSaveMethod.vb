' Lets the user save a measured method to the photometer, to the method database, or to both,
' after checking that its number and bar code are still free. Calling windows first set the parent
' form and the method values through the write-only properties, and the constructor's default
' structure must exist before they do. Load then labels the form, and Shown copies the preset unit
' into the unit box. The save click copies the controls into Method and length-checks it. It sends
' Method to the device through the parent's link unless chkDatabase is ticked, then always passes
' it on to the database save and closes.
Imports System.Text

Friend Class frmSaveMethod
    Implements IDisposable


#Region "Declarations/Deklarationen"

    ''' <summary>
    ''' Main window that provides the language table, device state, the communication link, logging
    ''' and the control colouring helpers. It must be set before Load, because nearly every method
    ''' reads it.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' Invariant culture, so the numbers put into the lists are written without locale-specific
    ''' formatting.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' Method record that the setters and the save click fill in, and that is handed to the device
    ''' and to the database.
    ''' </summary>
    Private Method As frmUVIS.MethodParameter = Nothing

    ''' <summary>
    ''' Set by Prüfen and read by the save click. It is reset to False before every check, so it
    ''' only holds True right after the device has confirmed the number.
    ''' </summary>
    Private NumberIsFree As Boolean = False
    Private BarCodeIsFree As Boolean = False
    ''' <summary>
    ''' Stays False until the form is first shown. The change handlers test it so that filling the
    ''' lists in the constructor does not query the device or recolour controls.
    ''' </summary>
    Private IsActivated As Boolean = False
    ''' <summary>
    ''' Keeps the database save from running a second time for the same form instance.
    ''' </summary>
    Private MethodIsSaved As Boolean = False

    Private FontFam As System.Drawing.FontFamily = Nothing
    ''' <summary>
    ''' Regular 10 pt font used for the number and bar code labels whenever their colour is changed.
    ''' </summary>
    Private Font1 As Font = Nothing
    Private Font2 As Font = Nothing

    ''' <summary>
    ''' Calling statistics window, or Nothing; SaveProtocol passes the saved-method summary back to
    ''' it.
    ''' </summary>
    Private Aufrufer As frmStatistik = Nothing

#End Region '"Declarations"


#Region "Properties/Eigenschaften"

    Friend Property SetMyParent() As frmUVIS
        Get
            Return Me.MyParent
        End Get
        Set(ByVal value As frmUVIS)
            Me.MyParent = value
        End Set
    End Property

    ''' <summary>
    ''' Takes five factor strings in order F0 to F4 and turns commas into points, so "1,25" is
    ''' stored as "1.25". A shorter array throws inside the Try and is only logged, after the
    ''' earlier factors have already been assigned. Nothing leaves the factors unchanged.
    ''' </summary>
    Friend WriteOnly Property SetFactors() As String()
        Set(ByVal Value As String())
            Try
                If Value IsNot Nothing Then
                    Me.Method.F0 = Value(0)
                    Me.Method.F0 = Me.Method.F0.Replace(",", ".")
                    Me.Method.F1 = Value(1)
                    Me.Method.F1 = Me.Method.F1.Replace(",", ".")
                    Me.Method.F2 = Value(2)
                    Me.Method.F2 = Me.Method.F2.Replace(",", ".")
                    Me.Method.F3 = Value(3)
                    Me.Method.F3 = Me.Method.F3.Replace(",", ".")
                    Me.Method.F4 = Value(4)
                    Me.Method.F4 = Me.Method.F4.Replace(",", ".")
                End If
            Catch ex As System.Exception
                WriteError("Property SetFactors", ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Single-factor form: the value goes to F1 and the other four factors are set to "0". The
    ''' value is stored as given, without the comma replacement that SetFactors does.
    ''' </summary>
    Friend WriteOnly Property SetFactor() As String
        Set(ByVal Value As String)
            Try
                If Value IsNot Nothing Then
                    Me.Method.F0 = "0"
                    Me.Method.F1 = Value
                    Me.Method.F2 = "0"
                    Me.Method.F3 = "0"
                    Me.Method.F4 = "0"
                End If
            Catch ex As System.Exception
                WriteError("Property SetFactor", ex)
            End Try
        End Set
    End Property

    Friend WriteOnly Property SetCuvette() As String
        Set(ByVal Value As String)
            Me.Method.Cuvette = Value
        End Set
    End Property

    Friend WriteOnly Property SetWavelength() As String
        Set(ByVal Value As String)
            Me.Method.Wavelength1 = Value
        End Set
    End Property

    ''' <summary>
    ''' The unit stored here is shown in the unit box only on the first Shown event, so it has to be
    ''' set before the form is displayed.
    ''' </summary>
    Friend WriteOnly Property SetUnit() As String
        Set(ByVal Value As String)
            Me.Method.Unit = Value
        End Set
    End Property

    Friend WriteOnly Property SetCalculationType() As String
        Set(ByVal Value As String)
            Me.Method.CalculationType = Value
        End Set
    End Property

    Friend WriteOnly Property Caller() As frmStatistik
        Set(ByVal Value As frmStatistik)
            Me.Aufrufer = Value
        End Set
    End Property

#End Region '"Properties"


#Region "Methods/Funktionen"

    ''' <summary>
    ''' Runs the form's own Dispose(Boolean) and suppresses finalization; any exception is
    ''' swallowed.
    ''' </summary>
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the three font objects and drops the references to the method, the caller and the
    ''' parent.
    ''' </summary>
    Private Overloads Sub CleanUp()
        Try
            Me.Method = Nothing

            If Me.FontFam IsNot Nothing Then
                Me.FontFam.Dispose()
                Me.FontFam = Nothing
            End If
            If Me.Font1 IsNot Nothing Then
                Me.Font1.Dispose()
                Me.Font1 = Nothing
            End If
            If Me.Font2 IsNot Nothing Then
                Me.Font2.Dispose()
                Me.Font2 = Nothing
            End If

            Me.Aufrufer = Nothing
            Me.NumberIsFree = Nothing
            Me.BarCodeIsFree = Nothing
            Me.IsActivated = Nothing
            Me.MethodIsSaved = Nothing

            Me.MyParent = Nothing
            Me.CI = Nothing
        Catch ex As System.Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the message with the form name and the calling method and hands it to the parent's
    ''' error writer. Its own exceptions, for example when MyParent is not set, are swallowed so
    ''' that error reporting never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As System.Exception)
        Try
            Dim Fehler As String = "Form " & Me.Name & ", " & Caller & ControlChars.CrLf & e.ToString
            Me.MyParent.WriteErrorM(Fehler, e)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the fixed lists and the default method record. The dialog's values are filled in
    ''' afterwards through the properties.
    ''' </summary>
    Friend Sub New()
        Try
            Me.InitializeComponent()

            Me.FontFam = New System.Drawing.FontFamily("Arial")
            Me.Font1 = New System.Drawing.Font(Me.FontFam, 10, FontStyle.Regular, GraphicsUnit.Point)
            Me.Font2 = New System.Drawing.Font(Me.FontFam, 10, FontStyle.Bold, GraphicsUnit.Point)

            Me.lstDezimalen.Items.Add("0")
            Me.lstDezimalen.Items.Add("1")
            Me.lstDezimalen.Items.Add("2")
            Me.lstDezimalen.Items.Add("3")
            ' Index 1 preselects one decimal.
            Me.lstDezimalen.SelectedIndex = 1

            Me.lstRichtung.Items.Add("pos. (+)")
            Me.lstRichtung.Items.Add("neg. (-)")
            Me.lstRichtung.Items.Add("pos./neg. (+/-)")
            ' The direction is saved as this list's index, so the order of the three entries sets
            ' the stored codes "0", "1" and "2".
            Me.lstRichtung.SelectedIndex = 0

            Dim I As Integer = 0
            Me.lstNummer.Items.Clear()
            Me.lstMinuten.Items.Clear()
            Me.lstSekunden.Items.Clear()
            ' Method numbers offered are 200 to 299, the same range CheckNumber accepts; index 0
            ' preselects 200.
            For I = 200 To 299
                Me.lstNummer.Items.Add(I.ToString(Me.CI).Trim)
            Next
            For I = 0 To 59
                Me.lstSekunden.Items.Add(I.ToString(Me.CI).Trim)
            Next
            ' lstSekunden supplies Time1 with 0 to 59, and lstMinuten supplies Time2 with 0 to
            ' 999.
            For I = 0 To 999
                Me.lstMinuten.Items.Add(I.ToString(Me.CI).Trim)
            Next
            Me.lstNummer.SelectedIndex = 0

            ' Called last so that the setters used afterwards overwrite these defaults.
            Me.InitializeStructure()

        Catch ex As System.Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives every text field "0" except Wavelength1, which starts empty. The bar code number is
    ''' the integer 0.
    ''' </summary>
    Private Sub InitializeStructure()
        Me.Method.MethodNumber = "0"
        Me.Method.MethodName = "0"
        Me.Method.MethodType = "0"
        Me.Method.CalculationType = "0"
        Me.Method.Wavelength1 = ""
        Me.Method.Wavelength2 = "0"
        Me.Method.Wavelength3 = "0"
        Me.Method.Wavelength4 = "0"
        Me.Method.Unit = "0"
        Me.Method.Form = "0"
        Me.Method.Cuvette = "0"
        Me.Method.F0 = "0"
        Me.Method.F1 = "0"
        Me.Method.F2 = "0"
        Me.Method.F3 = "0"
        Me.Method.F4 = "0"
        Me.Method.Range1 = "0"
        Me.Method.Range2 = "0"
        Me.Method.Decimals = "0"
        Me.Method.Direction = "0"
        Me.Method.Correction = "0"
        Me.Method.Time1 = "0"
        Me.Method.Time2 = "0"
        Me.Method.IsScanKinetic = "0"
        Me.Method.ScanKineticNumber = "0"
        Me.Method.ScanKineticTime = "0"
        Me.Method.BAR_Code_Number = 0
    End Sub

    ''' <summary>
    ''' The height gets 12 pixels more when the parent reports Runs_On_Vista as False. The size is
    ''' fixed after that adjustment by setting the minimum and maximum sizes to it, which makes the
    ''' dialog non-resizable.
    ''' </summary>
    Private Sub frmSaveMethod_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Width = 520
            Me.Height = 645

            If Not Me.MyParent.Runs_On_Vista Then
                Me.Height += 12
            End If

            Me.lblNummer.Font = Me.Font1
            Me.lblNummer.ForeColor = System.Drawing.Color.Black

            Me.Set_Text()
            Me.ReadUnits()

            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

        Catch ex As System.Exception
            WriteError("Sub frmSaveMethod_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches every caption from the parent's language table by section and key. Most labels get "
    ''' : " appended here, while lblFormel, lblBis and lblDirection use the text exactly as
    ''' returned.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = Me.MyParent._lang.GetLangVal("frmSaveMethod", "Me.Text")

            Me.GroupBox1.Text = Me.MyParent._lang.GetLangVal("General", "Bezeichnung")
            Me.GroupBox2.Text = Me.MyParent._lang.GetLangVal("General", "Faktoren")
            Me.GroupBox3.Text = Me.MyParent._lang.GetLangVal("frmSaveMethod", "GroupBox3")

            Me.lblNummer.Text = Me.MyParent._lang.GetLangVal("Photometer", "Nummer") & " : "
            Me.lblTitel.Text = Me.MyParent._lang.GetLangVal("frmScandaten", "Label1") & " : "
            Me.lblKuevette.Text = Me.MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : "
            Me.lblWellenlänge.Text = Me.MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " : "
            Me.lblFormel.Text = Me.MyParent._lang.GetLangVal("frmSaveMethod", "lblFormel")
            Me.lblReaktionszeit.Text = Me.MyParent._lang.GetLangVal("frmCreateMethod", "lblReaktionszeit2") & " 1"
            Me.lblReaktionszeit2.Text = Me.MyParent._lang.GetLangVal("frmCreateMethod", "lblReaktionszeit2") & " 2"
            Me.lblVon.Text = Me.MyParent._lang.GetLangVal("General", "Von") & " : "
            Me.lblBis.Text = Me.MyParent._lang.GetLangVal("frmSaveMethod", "lblBis")
            Me.lblUnit.Text = Me.MyParent._lang.GetLangVal("Photometer", "Einheit") & " : "
            Me.lblDirection.Text = Me.MyParent._lang.GetLangVal("frmSaveMethod", "lblDirection")
            Me.lblDecimals.Text = Me.MyParent._lang.GetLangVal("General", "Decimals") & " :"

            Me.chkTurbidity.Text = Me.MyParent._lang.GetLangVal("frmStandard", "chkNTU")
            Me.chkDatabase.Text = Me.MyParent._lang.GetLangVal("frmSaveMethod", "chDatabase")

        Catch ex As System.Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs its body only once. Setting IsActivated here switches on the change handlers, so only
    ''' edits made after the form appears trigger checks.
    ''' </summary>
    Private Sub frmSaveMethod_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If Not Me.IsActivated Then
            Me.IsActivated = True
            Me.lstEinheit.Text = Me.Method.Unit
        End If
    End Sub

    ''' <summary>
    ''' Passes the unit combo box to a clsUnits instance, which the Using block disposes straight
    ''' after.
    ''' </summary>
    Private Sub ReadUnits()
        Try
            Using Pro As New clsUnits
                Pro.SetMyParent = Me.MyParent
                Pro.Get_List = Me.lstEinheit
            End Using
        Catch ex As System.Exception
            WriteError("Sub ReadUnits", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only exactly three characters whose Val lies between 200 and 299, and only while a
    ''' device connection exists. "250" passes, "0250" fails on length, and "2a5" fails because Val
    ''' stops at the letter and gives 2.
    ''' </summary>
    Private Function CheckNumber() As Boolean
        Dim CheckOK As Boolean = True
        Dim Nummer As String = Me.lstNummer.Text
        Try
            If Nummer = String.Empty Then CheckOK = False
            If Nummer.Length > 3 Then CheckOK = False
            If Nummer.Length < 3 Then CheckOK = False
            If Val(Nummer) > 299 Or Val(Nummer) < 200 Then CheckOK = False
            If Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then CheckOK = False

        Catch ex As System.Exception
            WriteError("Function CheckNumber", ex)
        End Try
        Return CheckOK
    End Function

    ''' <summary>
    ''' Checks in three stages: with no connection it shows an error box, then it runs the local
    ''' format check, then it asks the device through IsMetFree. Only the exact reply "TRUE" counts
    ''' as free and turns the label green; every other outcome turns it red. Callers rely on
    ''' NumberIsFree rather than on the return value.
    ''' </summary>
    Private Function Prüfen() As Boolean
        Dim B1 As String = String.Empty

        Try
            If Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                System.Media.SystemSounds.Hand.Play()
                Dim MsgString As String = Me.MyParent._lang.GetLangVal("frmUVupdate", "Error1")
                Dim MsgCaption As String = Me.MyParent._lang.GetLangVal("General", "MessageBox Fehler")
                System.Windows.Forms.MessageBox.Show(MsgString, MsgCaption, _
                                                     System.Windows.Forms.MessageBoxButtons.OK, _
                                                     System.Windows.Forms.MessageBoxIcon.Error)

                Me.lblNummer.Font = Me.Font1
                Me.lblNummer.ForeColor = System.Drawing.Color.Red
                Return False
            End If

            Me.NumberIsFree = False

            Me.NumberIsFree = Me.CheckNumber()
            If Not Me.NumberIsFree Then
                System.Media.SystemSounds.Hand.Play()
                Me.lblNummer.Font = Me.Font1
                Me.lblNummer.ForeColor = System.Drawing.Color.Red
                Return False
            End If

            ' Cleared again so that a failed or throwing device query leaves the number marked as
            ' not free.
            Me.NumberIsFree = False
            B1 = Me.MyParent._Com1.IsMetFree(Me.lstNummer.Text)
            If B1 = "TRUE" Then
                System.Media.SystemSounds.Asterisk.Play()
                Me.lblNummer.ForeColor = System.Drawing.Color.Green
                Me.lblNummer.Font = Me.Font1
                Me.NumberIsFree = True
                Return True
            Else
                System.Media.SystemSounds.Hand.Play()
                Me.lblNummer.ForeColor = System.Drawing.Color.Red
                Me.lblNummer.Font = Me.Font1
                Return False
            End If

        Catch ex As System.Exception
            WriteError("Function Prüfen", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A bar code of 0 or less, or text that Val cannot read as a number, means no bar code and is
    ''' accepted. A positive code is accepted only if CheckBarCode finds no stored method using it.
    ''' An exception leaves the result False.
    ''' </summary>
    Private Function Prüfen2() As Boolean
        Dim Ergebnis As Boolean = False
        Try
            Dim BarCode As Integer = CInt(Val(Me.txtBarCode.Text.Trim))
            If BarCode > 0 Then
                Ergebnis = Me.CheckBarCode(BarCode)
                If Not Ergebnis Then
                    System.Media.SystemSounds.Hand.Play()
                    Me.lblBarCode.Font = Me.Font1
                    Me.lblBarCode.ForeColor = System.Drawing.Color.Red
                    Me.MyParent.SetControlRed(Me.txtBarCode, String.Empty, False)
                Else
                    Me.MyParent.SetControlWindow(Me.txtBarCode)
                End If
            Else
                Ergebnis = True
                Me.MyParent.SetControlWindow(Me.txtBarCode)
            End If
        Catch ex As System.Exception
            WriteError("Sub Prüfen2", ex)
        End Try
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Enforces the device's field lengths in a fixed order: name 10, ranges 8, factors 6,
    ''' wavelength 4, unit 10, times 4. It stops at the first field that is too long and returns
    ''' False, which makes the save click exit so the user can correct the entry and click again.
    ''' Some fields are cut and focused, while factors and wavelength only get a red label.
    ''' </summary>
    Private Function MethodePrüfen() As Boolean
        Try
            If Me.Method.MethodName.Length > 10 Then
                System.Media.SystemSounds.Hand.Play()
                Me.Method.MethodName = Me.Method.MethodName.Substring(0, 10)
                Me.txtTitel.Text = Me.Method.MethodName
                Me.txtTitel.Focus()
                Return False
            End If
            If Me.Method.Range1.Length > 8 Then
                System.Media.SystemSounds.Hand.Play()
                Me.Method.Range1 = Me.Method.Range1.Substring(0, 8)
                Me.txtVon.Focus()
                Return False
            End If
            If Me.Method.Range2.Length > 8 Then
                System.Media.SystemSounds.Hand.Play()
                Me.Method.Range2 = Me.Method.Range2.Substring(0, 8)
                Me.txtBis.Focus()
                Return False
            End If
            If Me.Method.F0.Length > 6 Then
                System.Media.SystemSounds.Hand.Play()
                Me.lblF0.ForeColor = System.Drawing.Color.Red
                Return False
            End If
            If Me.Method.F1.Length > 6 Then
                System.Media.SystemSounds.Hand.Play()
                Me.lblF1.ForeColor = System.Drawing.Color.Red
                Return False
            End If
            If Me.Method.F2.Length > 6 Then
                System.Media.SystemSounds.Hand.Play()
                Me.lblF2.ForeColor = System.Drawing.Color.Red
                Return False
            End If
            If Me.Method.F3.Length > 6 Then
                System.Media.SystemSounds.Hand.Play()
                Me.lblF3.ForeColor = System.Drawing.Color.Red
                Return False
            End If
            If Me.Method.F4.Length > 6 Then
                System.Media.SystemSounds.Hand.Play()
                Me.lblF4.ForeColor = System.Drawing.Color.Red
                Return False
            End If
            If Me.Method.Wavelength1.Length > 4 Then
                System.Media.SystemSounds.Hand.Play()
                Me.lblWL.ForeColor = System.Drawing.Color.Red
                Return False
            End If
            If Me.Method.Unit.Length > 10 Then
                System.Media.SystemSounds.Hand.Play()
                Me.Method.Unit = Me.Method.Unit.Substring(0, 10)
                Me.lstEinheit.Focus()
                Return False
            End If
            If Me.Method.Time1.Length > 4 Then
                System.Media.SystemSounds.Hand.Play()
                Me.Method.Time1 = Me.Method.Time1.Substring(0, 2)
                Me.lstSekunden.Focus()
                Return False
            End If
            If Me.Method.Time2.Length > 4 Then
                System.Media.SystemSounds.Hand.Play()
                Me.Method.Time2 = Me.Method.Time2.Substring(0, 2)
                Me.lstMinuten.Focus()
                Return False
            End If

            Return True
        Catch ex As System.Exception
            WriteError("Function MethodePrüfen", ex)
            Return False
        End Try
    End Function

    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates and copies the controls into Method, runs MethodePrüfen, optionally writes Method
    ''' to the device, then saves it to the database and closes. Each failed check simply leaves the
    ''' form open.
    ''' </summary>
    Private Sub cmdSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpeichern.Click
        Try
            If Not Me.CheckComboBox(Me.lstSekunden, String.Empty) Then Exit Sub
            ' An empty minutes or unit box is filled with "0" or "mg/l" but still ends this click,
            ' so the user sees the default before saving.
            If Not Me.CheckComboBox(Me.lstMinuten, String.Empty) Then Me.lstMinuten.Text = "0" : Exit Sub
            If Not Me.CheckComboBox(Me.lstEinheit, String.Empty) Then Me.lstEinheit.Text = "mg/l" : Exit Sub

            ' An empty bar code becomes "0" so that Val gives 0, which Prüfen2 treats as no bar
            ' code.
            If Me.txtBarCode.Text.Trim = String.Empty Then Me.txtBarCode.Text = "0"

            If Not Me.CheckTextBox(Me.txtFormel, String.Empty) Then Exit Sub
            If Not Me.CheckTextBox(Me.txtTitel, String.Empty) Then Exit Sub
            If Not Me.CheckTextBox(Me.txtVon, String.Empty) Then Exit Sub
            If Not Me.CheckTextBox(Me.txtBis, String.Empty) Then Exit Sub

            Me.Method.MethodNumber = Me.lstNummer.Text.Trim
            Me.Method.MethodName = Me.txtTitel.Text.Trim
            Me.Method.Unit = Me.lstEinheit.Text.Trim
            Me.Method.Form = Me.txtFormel.Text.Trim
            Me.Method.Range1 = Me.txtVon.Text.Trim
            Me.Method.Range1 = Me.Method.Range1.Replace(",", ".")
            Me.Method.Range2 = Me.txtBis.Text.Trim
            Me.Method.Range2 = Me.Method.Range2.Replace(",", ".")

            Me.Method.Decimals = Me.lstDezimalen.Text.Trim
            ' The selected index, not the text, is stored. With nothing selected this would be
            ' "-1".
            Me.Method.Direction = Me.lstRichtung.SelectedIndex.ToString(Me.CI).Trim
            Me.Method.Time1 = Me.lstSekunden.Text
            Me.Method.Time2 = Me.lstMinuten.Text
            Me.Method.IsScanKinetic = "0"
            Me.Method.ScanKineticTime = "0"
            Me.Method.ScanKineticNumber = "0"
            Me.Method.BAR_Code_Number = CInt(Val(Me.txtBarCode.Text.Trim))

            ' Runs on the values just copied from the controls, before the decimal padding below
            ' changes the range strings.
            If Not Me.MethodePrüfen() Then Exit Sub

            ' Padding is applied only when decimals are not "0" and the range contains no point
            ' yet. A range that already has a point is left as typed.
            If Not (Me.Method.Decimals = "0") And Me.Method.Range1.IndexOf(".", StringComparison.Ordinal) = -1 Then
                Me.Method.Range1 = Me.Method.Range1 & "."
                If Me.Method.Decimals = "1" Then Me.Method.Range1 = Me.Method.Range1 & "0"
                If Me.Method.Decimals = "2" Then Me.Method.Range1 = Me.Method.Range1 & "0"
                If Me.Method.Decimals = "3" Then Me.Method.Range1 = Me.Method.Range1 & "0"
            End If
            If Not (Me.Method.Decimals = "0") And Me.Method.Range2.IndexOf(".", StringComparison.Ordinal) = -1 Then
                Me.Method.Range2 = Me.Method.Range2 & "."
                If Me.Method.Decimals = "1" Then Me.Method.Range2 = Me.Method.Range2 & "0"
                If Me.Method.Decimals = "2" Then Me.Method.Range2 = Me.Method.Range2 & "0"
                If Me.Method.Decimals = "3" Then Me.Method.Range2 = Me.Method.Range2 & "0"
            End If

            If Me.chkTurbidity.Checked Then
                Me.Method.MeasureTurbidity = "1"
            Else
                Me.Method.MeasureTurbidity = "0"
            End If

            ' Ticking chkDatabase skips the whole device path, so no free-number or free-bar-code
            ' check is made for a database-only save.
            If Me.chkDatabase.Checked = False Then
                ' Called for its side effect on NumberIsFree, which is tested a few steps below.
                Me.Prüfen()
                Me.BarCodeIsFree = Me.Prüfen2()

                ' Only warns; an incompatible device does not stop the save.
                If Me.MyParent._Geraet.IsIncompatible Then
                    Me.MyParent.ShowWarnMessage()
                End If

                If Not Me.NumberIsFree Then
                    System.Media.SystemSounds.Hand.Play()
                    Dim MsgString As String = Me.MyParent._lang.GetLangVal("frmSaveMethod", "Besetzt")
                    Dim MsgCaption As String = Me.MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                    System.Windows.Forms.MessageBox.Show(MsgString, MsgCaption, _
                                                         System.Windows.Forms.MessageBoxButtons.OK, _
                                                         System.Windows.Forms.MessageBoxIcon.Warning)
                    Exit Sub
                End If
                If Not Me.BarCodeIsFree Then
                    System.Media.SystemSounds.Hand.Play()
                    Dim MsgString As String = Me.MyParent._lang.GetLangVal("frmSaveMethod", "Besetzt2")
                    Dim MsgCaption As String = Me.MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                    System.Windows.Forms.MessageBox.Show(MsgString, MsgCaption, _
                                                         System.Windows.Forms.MessageBoxButtons.OK, _
                                                         System.Windows.Forms.MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' Sends the complete record to the device; only the reply "TRUE" counts as
                ' success.
                Dim B1 As String = Me.MyParent._Com1.SetMet(Me.Method)

                If B1 = "TRUE" Then
                    Me.SaveProtocol()
                Else
                    Dim MsgString As String = Me.MyParent._lang.GetLangVal("frmSaveMethod", "Fehler")
                    Dim MsgCaption As String = Me.MyParent._lang.GetLangVal("General", "MessageBox Fehler")
                    System.Windows.Forms.MessageBox.Show(MsgString, MsgCaption, _
                                                         System.Windows.Forms.MessageBoxButtons.OK, _
                                                         System.Windows.Forms.MessageBoxIcon.Error)
                    Me.MyParent.New_Method_Is_Saved = False
                    Dim LogString As String = " --- save method caused internal photometer error"
                    Me.MyParent._Log_Writer.WriteLog(LogString, 0, 1080)
                End If
            End If

            ' Reached after a successful device save, after a failed one, and when the device was
            ' skipped, so the database copy is written in all three cases.
            If Me.MethodIsSaved = False Then
                Me.SaveMethodToDatabase(Me.Method)
                Me.MethodIsSaved = True
            End If

            ' Resets the wait cursor that SaveMethodToDatabase turned on; this also covers the
            ' case where that method failed and only logged the error.
            Application.UseWaitCursor = False
            Me.Close()

        Catch ex As System.Exception
            WriteError("Sub cmdSpeichern_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the success message and flags the parent. It then builds a plain-text summary from the
    ''' visible labels and values, one CrLf-terminated line each, and writes a user and
    ''' serial-number entry to the log.
    ''' </summary>
    Private Sub SaveProtocol()
        Try
            Dim MsgString As String = Me.MyParent._lang.GetLangVal("frmSaveMethod", "Erfolgreich")
            Dim MsgCaption As String = Me.MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            System.Windows.Forms.MessageBox.Show(MsgString, MsgCaption, _
                                                 System.Windows.Forms.MessageBoxButtons.OK, _
                                                 System.Windows.Forms.MessageBoxIcon.Information)
            ' This flag is set before the protocol is built.
            Me.MyParent.New_Method_Is_Saved = True

            Dim Protocol As New System.Text.StringBuilder(1000)
            Protocol.Append(Me.lblTitel.Text & " " & Me.txtTitel.Text.Trim & ControlChars.CrLf)
            Protocol.Append(Me.lblFormel.Text & " " & Me.txtFormel.Text.Trim & ControlChars.CrLf)
            Protocol.Append(Me.lblVon.Text & " " & Me.txtVon.Text.Trim & ControlChars.CrLf)
            Protocol.Append(Me.lblBis.Text & " " & Me.txtBis.Text.Trim & ControlChars.CrLf)
            Protocol.Append(Me.lblUnit.Text & " " & Me.lstEinheit.Text.Trim & ControlChars.CrLf)
            Protocol.Append(Me.lblDecimals.Text & " " & Me.lstDezimalen.Text.Trim & ControlChars.CrLf)
            Protocol.Append(Me.lblReaktionszeit.Text & " " & Me.lstSekunden.Text.Trim & ControlChars.CrLf)
            Protocol.Append(Me.lblReaktionszeit2.Text & " " & Me.lstMinuten.Text.Trim & ControlChars.CrLf)
            Protocol.Append(Me.lblBarCode.Text & " " & Me.txtBarCode.Text.Trim & ControlChars.CrLf)
            Protocol.Append("Saved in photometer as number " & Me.lstNummer.Text & ControlChars.CrLf)
            ' The protocol text is handed to the calibration window that called; the phosphate
            ' factor window sets no Caller.
            If Me.Aufrufer IsNot Nothing Then Me.Aufrufer.Save_Method_Result = Protocol.ToString

            Dim LogString As String = " --- user " & Me.MyParent._MN_User.User_Name & " saved QUARIRIA® method " & Me.txtTitel.Text & _
                " into photometer " & Me.MyParent._Geraet.Seriennummer
            Me.MyParent._Log_Writer.WriteLog(LogString, 3, 2000)

        Catch ex As System.Exception
            WriteError("Sub SaveProtocol", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the record to a hidden frmMethodCenter through its New_Save_Left setter; the Using
    ''' block disposes that form again. New_Method_Is_In_Database is set only if no exception
    ''' occurred.
    ''' </summary>
    Private Sub SaveMethodToDatabase(ByVal M As frmUVIS.MethodParameter)
        Try
            Application.UseWaitCursor = True

            Using Left As New frmMethodCenter(False)
                Left.SetMyParent = Me.MyParent
                Left.Visible = False
                Left.New_Save_Left = M
            End Using
            Application.UseWaitCursor = False

            Me.MyParent.New_Method_Is_In_Database = True
        Catch ex As System.Exception
            WriteError("Sub SaveMethodToDatabase, M = " & M.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every caller passes String.Empty, so this rejects a blank or whitespace-only box and marks
    ''' it red. It returns True if the check itself throws.
    ''' </summary>
    Private Function CheckTextBox(ByRef C As System.Windows.Forms.TextBox, ByVal Vergleich As String) As Boolean
        Try
            If C.Text.Trim = Vergleich Then
                Me.MyParent.SetControlRed(C, String.Empty, True)
                Return False
            End If
        Catch ex As System.Exception
            WriteError("Function CheckTextBox, TextBox = " & C.Name, ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same blank test as CheckTextBox for combo boxes. The red mark is cleared again by
    ''' ComboBoxChanged as soon as text is entered.
    ''' </summary>
    Private Function CheckComboBox(ByRef C As System.Windows.Forms.ComboBox, ByVal Vergleich As String) As Boolean
        Try
            If C.Text.Trim = Vergleich Then
                Me.MyParent.SetControlRed(C, String.Empty)
                Return False
            End If
        Catch ex As System.Exception
            WriteError("Function CheckComboBox, ComboBox = " & C.Name, ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Fetches the device's method list separated by ';', then fetches each listed method and
    ''' compares field 23 of its ';'-separated record with the bar code. It returns False at the
    ''' first match, True when nothing matches or the list is empty, and False on any exception.
    ''' </summary>
    Private Function CheckBarCode(ByVal BarCode As Integer) As Boolean
        Try
            Dim MyMethList As String = Me.MyParent._Com1.GetMetList
            Dim List As String() = Nothing
            Dim Met As String() = Nothing
            Dim Liste As String = String.Empty
            Dim I As Integer = 0
            If Not MyMethList = String.Empty Then
                ' Removes a trailing ';' so the split does not end with an empty entry; for
                ' "201;205;" this gives "201" and "205".
                If MyMethList.Substring(MyMethList.Length - 1, 1) = ";" Then MyMethList = MyMethList.Substring(0, MyMethList.Length - 1)
                List = MyMethList.Split(";"c)

                For I = 0 To List.GetUpperBound(0)
                    If Not List(I) = String.Empty Then
                        Liste = Me.MyParent._Com1.GetMet(List(I))
                        Met = Liste.Split(";"c)
                        If Met.GetUpperBound(0) > 8 Then
                            Dim B As Integer = CInt(Val(Met(23).Trim))
                            If B = BarCode Then Return False
                        End If
                    End If
                Next
                Return True
            Else
                Return True
            End If
        Catch ex As System.Exception
            WriteError("Function CheckBarCode", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Every change of number after the form is shown queries the device again through Prüfen, so
    ''' the label colour always reflects the current entry.
    ''' </summary>
    Private Sub lstNummer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstNummer.SelectedIndexChanged
        If Not Me.IsActivated Then Exit Sub
        Me.NumberIsFree = False
        Me.Prüfen()
    End Sub

    Private Sub lstNummer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstNummer.TextChanged
        If Not Me.IsActivated Then Exit Sub
        Me.NumberIsFree = False
        Me.Prüfen()
    End Sub

    ''' <summary>
    ''' Only clears the flag, without querying. The save click recomputes it through Prüfen2.
    ''' </summary>
    Private Sub txtBarCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBarCode.TextChanged
        Me.BarCodeIsFree = False
    End Sub

    Private Sub txtTitel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitel.TextChanged
        If Not Me.IsActivated Then Exit Sub
        Me.TextBoxChanged(Me.txtTitel)
    End Sub

    Private Sub txtFormel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormel.TextChanged
        If Not Me.IsActivated Then Exit Sub
        Me.TextBoxChanged(Me.txtFormel)
    End Sub

    Private Sub txtVon_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVon.TextChanged
        If Not Me.IsActivated Then Exit Sub
        Me.TextBoxChanged(Me.txtVon)
    End Sub

    Private Sub txtBis_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBis.TextChanged
        If Not Me.IsActivated Then Exit Sub
        Me.TextBoxChanged(Me.txtBis)
    End Sub

    Private Sub lstMinuten_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstMinuten.TextChanged
        If Not Me.IsActivated Then Exit Sub
        Me.ComboBoxChanged(Me.lstMinuten)
    End Sub

    Private Sub lstSekunden_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSekunden.TextChanged
        If Not Me.IsActivated Then Exit Sub
        Me.ComboBoxChanged(Me.lstSekunden)
    End Sub

    Private Sub lstEinheit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstEinheit.TextChanged
        If Not Me.IsActivated Then Exit Sub
        Me.ComboBoxChanged(Me.lstEinheit)
    End Sub

    ''' <summary>
    ''' Restores the normal colour once the box has non-blank text, undoing the red mark from
    ''' CheckTextBox. Blank text leaves the colour as it is.
    ''' </summary>
    Private Sub TextBoxChanged(ByRef C As System.Windows.Forms.TextBox)
        Try
            If C.Text.Trim.Length > 0 Then
                Me.MyParent.SetControlWindow(C)
            End If
        Catch ex As System.Exception
            WriteError("Sub TextBoxChanged, TextBox = " & C.Name, ex)
        End Try
    End Sub

    Private Sub ComboBoxChanged(ByRef C As System.Windows.Forms.ComboBox)
        Try
            If C.Text.Trim.Length > 0 Then
                Me.MyParent.SetControlWindow(C)
            End If
        Catch ex As System.Exception
            WriteError("Sub ComboBoxChanged, ComboBox = " & C.Name, ex)
        End Try
    End Sub

#End Region '"Methods"


End Class
