' Shows an input dialog that either takes one positive number or, when Label is 1 to 3, takes five
' numbers and derives a rounded formula factor from them. The owner sets SetMyParent, Get_Form,
' Get_Label, Get_Values, Get_Text and Test_No before the form loads. Load and Shown then size the
' form and choose the one-field or five-field layout. Each edit turns commas into periods and, in
' the five-field layout, reruns Recalculate, which writes the factor into Label6; cmdOK validates,
' passes a string or a six-element array back to the frmEnzyme caller and closes, while Reset
' refills the fields from a preset table keyed by Test_No and Label.
Imports System.Globalization

Friend Class frmInputBox

#Region "Declarations - Form InputBox"
    ''' <summary>
    ''' Main form that supplies the error log, the language table for the factor caption and the
    ''' Runs_On_Vista flag. Load dereferences it, so it must be set through SetMyParent before the
    ''' form is shown.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Numbers are formatted with the invariant culture so they always use a period as the decimal
    ''' separator, which matches the comma-to-period rewriting and the way Val reads text.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Caption text. It is shown in Label1 in the one-field layout, and in Label6 in the five-field
    ''' layout until Recalculate overwrites it.
    ''' </summary>
    Private Beschriftung As String = String.Empty
    ''' <summary>
    ''' Receives the result. cmdOK writes Input_Box or Input_Box_2 on it, so it must be set before
    ''' OK is pressed.
    ''' </summary>
    Private Caller As frmEnzyme = Nothing
    ''' <summary>
    ''' Selects both the layout and the preset row. 1 to 3 shows five fields and a computed factor;
    ''' any other value, including the default -99, shows a single field.
    ''' </summary>
    Private Label As Integer = -99
    ''' <summary>
    ''' Set by cmdOK when the input passes validation. CleanUp maps it to DialogResult OK or Cancel.
    ''' </summary>
    Private IsOk As Boolean = False
    ''' <summary>
    ''' Guards the Shown handler so the layout is built only once.
    ''' </summary>
    Private IsActivated As Boolean = False
    ''' <summary>
    ''' Starting values for V, M, dil, v and formula factor, read at indexes 0 to 4 in the
    ''' five-field layout, so the array must hold at least five elements there.
    ''' </summary>
    Private Werte As Double() = Nothing
    ''' <summary>
    ''' Preset group used by ResetValues; values outside 1 to 41 match no row, and a reset then
    ''' leaves the fields unchanged.
    ''' </summary>
    Private TestNo As Integer = 0
#End Region

#Region "Cleaning up - Form InputBox"
    ''' <summary>
    ''' Turns IsOk into the form's DialogResult, then drops the references and resets the flags so
    ''' the instance no longer links to the caller or parent. The result is set before IsOk is
    ''' cleared; reversing these steps would always yield Cancel.
    ''' </summary>
    Private Sub CleanUp()
        Try
            Caller = Nothing
            Werte = Nothing

            Werte = Nothing

            If IsOk Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If

            MyParent = Nothing
            CI = Nothing
            Beschriftung = String.Empty
            Beschriftung = Nothing
            Label = 0
            IsOk = False
            IsActivated = False
            TestNo = 0
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Releases the form's resources through the Dispose(Boolean) overload and tells the garbage
    ''' collector that no finalizer run is needed; any exception raised during disposal is
    ''' swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the exception text with the form name and the calling routine, then forwards it to
    ''' MyParent.WriteErrorM. The empty Catch drops a failure while reporting, such as MyParent
    ''' still being Nothing as it is during New, instead of raising a second error.
    ''' </summary>
    Private Overloads Sub WriteError(ByVal myCaller As String, _
                                     ByVal e As Exception)
        Dim ErrMsg As String
        Try
            ErrMsg = "Form " & Me.Name & ", " & myCaller & ControlChars.NewLine & e.ToString

            MyParent.WriteErrorM(ErrMsg, e)

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Form related stuff - Form InputBox"

    ''' <summary>
    ''' Builds the layout once, after the form first appears. For Label 1 to 3 it reveals all five
    ''' fields and fills them from Werte. Because TextBox2 is already visible when the texts are
    ''' assigned, each assignment raises TextChanged and Recalculate, so Label6 ends up holding the
    ''' computed factor rather than Beschriftung. Otherwise only Label1 and TextBox1 stay visible,
    ''' and Label1 carries the caption.
    ''' </summary>
    Private Sub frmInputBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            If Not IsActivated Then
                IsActivated = True

                If Me.Label > 0 And Me.Label < 4 Then
                    ' These sizes are still bounded by the MinimumSize and MaximumSize that Load
                    ' fixed, so in this layout the form keeps the size Load chose.
                    Me.Width = 295
                    Me.Height = 485

                    Me.Label1.Visible = True
                    Me.Label2.Visible = True
                    Me.Label3.Visible = True
                    Me.Label4.Visible = True
                    Me.Label5.Visible = True
                    Me.Label6.Visible = True
                    Me.TextBox1.Visible = True
                    Me.TextBox2.Visible = True
                    Me.TextBox3.Visible = True
                    Me.TextBox4.Visible = True
                    Me.TextBox5.Visible = True

                    Me.Label1.Text = " V [ml] : "
                    Me.Label2.Text = " M [g] : "
                    Me.Label3.Text = " dil : "
                    Me.Label4.Text = " v [ml] : "
                    Me.Label5.Text = " Formula factor : "
                    Me.Label6.Text = Beschriftung

                    ' Werte must hold at least five elements here. A shorter array or Nothing
                    ' throws, the Catch logs it, and the fields not yet reached stay unfilled.
                    Me.TextBox1.Text = Werte(0).ToString(CI)
                    Me.TextBox2.Text = Werte(1).ToString(CI)
                    Me.TextBox3.Text = Werte(2).ToString(CI)
                    Me.TextBox4.Text = Werte(3).ToString(CI)
                    Me.TextBox5.Text = Werte(4).ToString(CI)
                Else
                    ' MinimumSize is cleared first because Load locked the form at its taller
                    ' size; without this the height could not drop to 140. The new size is then
                    ' locked again as both minimum and maximum.
                    Me.MinimumSize = System.Drawing.Size.Empty
                    Me.Width = 295
                    Me.Height = 140
                    Me.MinimumSize = Me.Size
                    Me.MaximumSize = Me.Size

                    Me.Label1.Visible = True
                    Me.Label2.Visible = False
                    Me.Label3.Visible = False
                    Me.Label4.Visible = False
                    Me.Label5.Visible = False
                    Me.Label6.Visible = False
                    Me.TextBox1.Visible = True
                    Me.TextBox2.Visible = False
                    Me.TextBox3.Visible = False
                    Me.TextBox4.Visible = False
                    Me.TextBox5.Visible = False

                    Me.Label1.Text = Beschriftung
                End If
            End If
        Catch ex As Exception
            WriteError("Sub frmInputBox_Shown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the title bar and fixes the form at 300 by 490 pixels, 12 pixels taller when MyParent
    ''' reports Runs_On_Vista as False, by setting MinimumSize and MaximumSize to that size.
    ''' MyParent must be set before Load; otherwise the dereference throws, WriteError cannot report
    ''' it and the size is left unlocked.
    ''' </summary>
    Private Sub frmInputBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Text = String.Empty

            Me.Width = 300
            Me.Height = 490

            If MyParent.Runs_On_Vista = False Then
                Me.Height += 12
            End If

            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size
        Catch ex As Exception
            WriteError("Sub frmInputBox_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the designer controls. An exception here goes to WriteError, which cannot reach
    ''' MyParent yet and so drops it.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

#End Region

#Region "Variables - Form InputBox"
    ''' <summary>
    ''' Write-only; chooses the preset group that ResetValues uses.
    ''' </summary>
    Friend WriteOnly Property Test_No() As Integer
        Set(ByVal value As Integer)
            TestNo = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only despite its name; stores the caption that Shown places in Label1 or Label6.
    ''' </summary>
    Friend WriteOnly Property Get_Text() As String
        Set(ByVal value As String)
            Beschriftung = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only; stores the form that cmdOK hands the result to.
    ''' </summary>
    Friend WriteOnly Property Get_Form() As frmEnzyme
        Set(ByVal value As frmEnzyme)
            Caller = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only; sets Label, which must happen before the form is shown because Shown reads it
    ''' only once.
    ''' </summary>
    Friend WriteOnly Property Get_Label() As Integer
        Set(ByVal value As Integer)
            Label = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only; keeps the array reference as given, and Shown reads it at indexes 0 to 4 in the
    ''' five-field layout.
    ''' </summary>
    Friend WriteOnly Property Get_Values() As Double()
        Set(ByVal value As Double())
            Werte = value
        End Set
    End Property

    ''' <summary>
    ''' Read-write link to the main form; it must be set before Load runs.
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

#Region "Textbox handling - Form InputBox"

    ''' <summary>
    ''' Pressing Enter in the single field acts like the OK button; the other fields have no such
    ''' shortcut. The key event arguments are passed on as the click arguments, which cmdOK does not
    ''' read.
    ''' </summary>
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            cmdOK_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Normalises the entry on each edit: commas become periods and surrounding spaces are trimmed,
    ''' so that Val, which reads only a period as the decimal separator, sees the whole number. For
    ''' example, typing 3,02 leaves 3.02 in the box. In the five-field layout each change also
    ''' recomputes the factor.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try
            TextBox1.SelectionStart = TextBox1.TextLength
            TextBox1.ScrollToCaret()
            ' Assigning Text moves the caret to the start, so the next line puts it back at the
            ' end and typing can continue.
            TextBox1.Text = TextBox1.Text.Replace(",", ".").Trim
            TextBox1.SelectionStart = TextBox1.Text.Length
            ' TextBox2 is visible only in the five-field layout, so this test stands for that
            ' mode.
            If TextBox2.Visible = True Then
                Recalculate()
            End If
        Catch ex As Exception
            WriteError("Sub TextBox1_TextChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same normalisation for the M field, and the same recalculation in the five-field layout.
    ''' </summary>
    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        Try
            TextBox2.SelectionStart = TextBox1.TextLength
            TextBox2.ScrollToCaret()
            TextBox2.Text = TextBox2.Text.Replace(",", ".").Trim
            TextBox2.SelectionStart = TextBox2.Text.Length
            If TextBox2.Visible = True Then
                Recalculate()
            End If
        Catch ex As Exception
            WriteError("Sub TextBox2_TextChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same handling for the dil field, which Recalculate applies only when it is non-zero.
    ''' </summary>
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        Try
            TextBox3.SelectionStart = TextBox1.TextLength
            TextBox3.ScrollToCaret()
            TextBox3.Text = TextBox3.Text.Replace(",", ".").Trim
            TextBox3.SelectionStart = TextBox3.Text.Length
            If TextBox2.Visible = True Then
                Recalculate()
            End If
        Catch ex As Exception
            WriteError("Sub TextBox3_TextChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same handling for the v field, which supplies the divisor in Recalculate.
    ''' </summary>
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        Try
            TextBox4.SelectionStart = TextBox1.TextLength
            TextBox4.ScrollToCaret()
            TextBox4.Text = TextBox4.Text.Replace(",", ".").Trim
            TextBox4.SelectionStart = TextBox4.Text.Length
            If TextBox2.Visible = True Then
                Recalculate()
            End If
        Catch ex As Exception
            WriteError("Sub TextBox4_TextChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same handling for the formula factor field, which Recalculate divides by only when it is
    ''' non-zero.
    ''' </summary>
    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        Try
            TextBox5.SelectionStart = TextBox1.TextLength
            TextBox5.ScrollToCaret()
            TextBox5.Text = TextBox5.Text.Replace(",", ".").Trim
            TextBox5.SelectionStart = TextBox5.Text.Length
            If TextBox2.Visible = True Then
                Recalculate()
            End If
        Catch ex As Exception
            WriteError("Sub TextBox5_TextChanged", ex)
        End Try
    End Sub

#End Region

#Region "Buttons - Form InputBox"
    ''' <summary>
    ''' Reset button: refills the fields from the preset table for the current Test_No and Label.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        ResetValues()
    End Sub

    ''' <summary>
    ''' Validates the input, hands the result to Caller, then closes. On a validation failure it
    ''' focuses the offending field, plays the error sound and leaves the form open through Exit
    ''' Sub. If an exception occurs, it is logged and the form still closes. In the single-field
    ''' case Caller.Input_Box gets the number as invariant text; in the five-field case
    ''' Caller.Input_Box_2 gets a six-element array.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim i As Integer
        Dim Input_Box_2 As Double()
        Dim F As String
        Try
            If Label < 1 Or Label > 3 Then
                If CheckText() Then
                    ' Val stops at the first character it cannot read, so 6.3abc yields 6.3, which
                    ' is reformatted here as the string 6.3.
                    Caller.Input_Box = Val(TextBox1.Text.Trim).ToString(CI)
                    IsOk = True
                Else
                    IsOk = False
                    TextBox1.Focus()
                    Media.SystemSounds.Hand.Play()
                    Exit Sub
                End If
            Else
                ' The overload returns the number of the first failing box among V, M and v. dil
                ' and formula factor are not checked, because a zero there only makes Recalculate
                ' skip that step.
                i = CheckText(1)
                Select Case i
                    Case 1
                        TextBox1.Focus()
                        Media.SystemSounds.Hand.Play()
                        IsOk = False
                        Exit Sub
                    Case 2
                        TextBox2.Focus()
                        Media.SystemSounds.Hand.Play()
                        IsOk = False
                        Exit Sub
                    Case 4
                        TextBox4.Focus()
                        Media.SystemSounds.Hand.Play()
                        IsOk = False
                        Exit Sub
                    Case Else
                        IsOk = True
                        ' ReDim with upper bound 5 gives six elements: the five field values at 0
                        ' to 4 and the displayed factor at 5.
                        ReDim Input_Box_2(5)
                        Input_Box_2(0) = Val(TextBox1.Text)
                        Input_Box_2(1) = Val(TextBox2.Text)
                        Input_Box_2(2) = Val(TextBox3.Text)
                        Input_Box_2(3) = Val(TextBox4.Text)
                        Input_Box_2(4) = Val(TextBox5.Text)
                        ' The factor is read back from Label6 rather than recomputed: everything
                        ' after the first colon is the number Recalculate appended, so a caption
                        ' ending in 1 :10.3375 yields 10.3375. This depends on the language prefix
                        ' containing no colon.
                        F = Label6.Text.Substring(Label6.Text.IndexOf(":", StringComparison.Ordinal) + 1)
                        Input_Box_2(5) = Val(F)
                        Caller.Input_Box_2 = Input_Box_2
                End Select
            End If
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
        ' Reached after success or after a logged exception; the validation failures above return
        ' earlier and keep the form open.
        Me.Close()
    End Sub
#End Region

#Region "Recalculate - Form InputBox"

    ''' <summary>
    ''' Computes the factor as V times M, times dil when dil is non-zero, divided by 1000 times v,
    ''' then divided by the formula factor when that is non-zero. It writes the result to Label6,
    ''' rounded to four places, after a localized prefix and the Label number. For V 3.02, M 342.3,
    ''' dil 0, v 0.1 and factor 0: 3.02 x 342.3 = 1033.746, divided by 100 gives 10.33746, shown as
    ''' 10.3375; with factor 2 it becomes 5.1687.
    ''' </summary>
    Private Sub Recalculate()
        Dim F As Double
        Try
            F = Val(TextBox1.Text) * Val(TextBox2.Text)
            If Val(TextBox3.Text) <> 0.0 Then
                F *= Val(TextBox3.Text)
            End If
            ' The arithmetic is in Double, so a v of zero gives an infinite or not-a-number result
            ' rather than an exception. cmdOK rejects a v of zero or less before it reads the
            ' factor.
            F /= (1000 * Val(TextBox4.Text))
            If Val(TextBox5.Text) <> 0.0 Then
                F /= Val(TextBox5.Text)
            End If

            ' The prefix is looked up in MyParent's language table on every recalculation, so
            ' MyParent must be set whenever the five-field layout is in use.
            Me.Label6.Text = MyParent._lang.GetLangVal("General", "Faktor") & " "
            ' Only 1 to 3 can occur here, since Recalculate runs only in the five-field layout.
            ' The number followed by a colon marks where cmdOK starts reading the factor.
            Select Case Label
                Case 1
                    Me.Label6.Text &= "1 :"
                Case 2
                    Me.Label6.Text &= "2 :"
                Case 3
                    Me.Label6.Text &= "3 :"
            End Select
            ' Four-digit rounding turns, for example, 10.33746 into 10.3375. Invariant formatting
            ' lets Val in cmdOK read the number back.
            Me.Label6.Text &= Math.Round(F, 4).ToString(CI)
        Catch ex As Exception
            WriteError("Sub Recalculate", ex)
        End Try
    End Sub

#End Region

#Region "CheckText - Form InputBox"

    ''' <summary>
    ''' Single-field check: normalises TextBox1 and accepts it only if Val reads a value above zero,
    ''' so empty text, text starting with letters, 0 and negative numbers fail. An exception is
    ''' logged and counts as a failure.
    ''' </summary>
    Private Function CheckText() As Boolean
        Try
            TextBox1.Text = TextBox1.Text.Replace(",", ".").Trim
            If Val(TextBox1.Text) <= 0 Then
                Return False
            End If
        Catch ex As Exception
            WriteError("Function CheckText", ex)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Five-field check: normalises all five boxes and the factor label. It returns 1, 2 or 4 for
    ''' the first of TextBox1, TextBox2 and TextBox4 whose value is zero or less, and -99 when all
    ''' three pass. The Catch also returns -99 after logging. Weg is used only in the log text.
    ''' </summary>
    Private Function CheckText(ByVal Weg As Integer) As Integer
        Try
            TextBox1.Text = TextBox1.Text.Replace(",", ".").Trim
            TextBox2.Text = TextBox2.Text.Replace(",", ".").Trim
            TextBox3.Text = TextBox3.Text.Replace(",", ".").Trim
            TextBox4.Text = TextBox4.Text.Replace(",", ".").Trim
            TextBox5.Text = TextBox5.Text.Replace(",", ".").Trim
            ' Any comma in the factor text becomes a period before cmdOK reads that text with Val.
            Label6.Text = Label6.Text.Replace(",", ".").Trim
            If Val(TextBox1.Text) <= 0 Then
                Return 1
            End If
            If Val(TextBox2.Text) <= 0 Then
                Return 2
            End If
            If Val(TextBox4.Text) <= 0 Then
                Return 4
            End If
        Catch ex As Exception
            WriteError("Function CheckText, Weg = " & Weg.ToString(CI), ex)
            Return -99
        End Try
        Return -99
    End Function

#End Region

#Region "ResetValues - Form InputBox"

    ''' <summary>
    ''' Looks up preset values for the pair Test_No and Label and writes them into the text boxes.
    ''' Rows for Label 1 to 3 fill a five-slot array for V, M, dil, v and formula factor. Rows for
    ''' 0, 4 and 5 write TextBox1 directly; for example, Test_No 9 with Label 0 puts 16.9 there.
    ''' Each write raises TextChanged, so Label6 is recomputed in the five-field layout; unmatched
    ''' pairs and empty Case branches change nothing.
    ''' </summary>
    Private Sub ResetValues()
        ' This local Single array shadows the Double array field of the same name, so a reset
        ' never touches the values passed in through Get_Values.
        Dim Werte() As Single
        Try
            ' Every slot starts at the sentinel -99, and only slots raised above it by a preset
            ' row are copied to the boxes at the end, so empty rows leave the boxes as they are.
            ReDim Werte(4)
            Werte(0) = -99.0
            Werte(1) = -99.0
            Werte(2) = -99.0
            Werte(3) = -99.0
            Werte(4) = -99.0
            Select Case TestNo
                ' Here Label 1 gives V 3.02, M 342.3 and v 0.1, which Recalculate turns into
                ' 10.3375. Label 2, with M 180.16, gives 3.02 x 180.16 / 100 = 5.440832, shown as
                ' 5.4408. A dil of 0 and a formula factor of 0 mean Recalculate skips those steps.
                Case 1 'Glu
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.02
                            Werte(1) = 342.3
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 3.02
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        ' An empty Case leaves every slot at -99, so the boxes keep their current
                        ' text.
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 2 'Asc
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.02
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 3 'Cu
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.02
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 3.04
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                        ' Label 5 falls in the single-field layout, so this row sets TextBox1 just
                        ' as Label 4 does.
                        Case 5
                            TextBox1.Text = "15"
                    End Select
                Case 4 'Chol
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.02
                            Werte(1) = 342.3
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 3.02
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                            Werte(0) = 3.04
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 4
                            TextBox1.Text = "15"
                        Case 5
                            TextBox1.Text = "15"
                    End Select
                Case 5 'TG
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.02
                            Werte(1) = 342.3
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            ' A formula factor of 2 halves the computed result: 10.33746 becomes
                            ' 5.16873, shown as 5.1687.
                            Werte(4) = 2
                        Case 2
                            Werte(0) = 3.02
                            Werte(1) = 342.3
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                            Werte(0) = 3.02
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 6
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.24
                            Werte(1) = 90.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "30"
                    End Select
                Case 7 'GAPDH
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.24
                            Werte(1) = 90.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 2.26
                            Werte(1) = 90.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                        Case 4
                            TextBox1.Text = "30"
                        Case 5
                            TextBox1.Text = "30"
                    End Select
                Case 8 'FGB
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.23
                            Werte(1) = 60.05
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "3"
                    End Select
                Case 9 'LDH
                    Select Case Label
                        Case 0
                            ' This group presets a different single value for Label 0, 16.9
                            ' instead of 6.3.
                            TextBox1.Text = "16.9"
                        Case 1
                            Werte(0) = 2.7
                            Werte(1) = 176.13
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 10 'AST
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.22
                            Werte(1) = 134.09
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "10"
                    End Select
                Case 11 'ALT
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.95
                            Werte(1) = 134.09
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "20"
                    End Select
                Case 12 'AMY
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.05
                            Werte(1) = 62
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "40"
                        Case 5
                            TextBox1.Text = "20"
                    End Select
                Case 13 'CHE
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.32
                            Werte(1) = 162.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 14 'CRE
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.06
                            Werte(1) = 64.06
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 15 'ETH
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.15
                            Werte(1) = 46.07
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 2
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "10"
                    End Select
                Case 16 'GLuc
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.04
                            Werte(1) = 60.06
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 2
                        Case 2
                            Werte(0) = 3.04
                            Werte(1) = 17.03
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                        Case 4
                            TextBox1.Text = "20"
                    End Select
                Case 17 'Chla
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.02
                            Werte(1) = 192.1
                            Werte(2) = 0.0
                            Werte(3) = 0.2
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 3.02
                            Werte(1) = 210.1
                            Werte(2) = 0.0
                            Werte(3) = 0.2
                            Werte(4) = 0
                        Case 3
                        Case 4
                            TextBox1.Text = "5"
                    End Select
                Case 18 'Hum
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.04
                            Werte(1) = 196.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 3.04
                            Werte(1) = 178.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                        Case 4
                            TextBox1.Text = "20"
                    End Select
                Case 19 'HDL
                    Select Case Label
                        Case 0
                            TextBox1.Text = "7.4"
                        Case 1
                            Werte(0) = 5.4
                            Werte(1) = 386.64
                            ' A non-zero dil is applied: 5.4 x 386.64 x 1.008 = 2104.558848,
                            ' divided by 1000 x 0.4 = 400 gives 5.26139712, shown as 5.2614.
                            Werte(2) = 1.008
                            Werte(3) = 0.4
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            ' The preset here is 0, which the single-field check in cmdOK rejects,
                            ' so OK stays blocked until a positive number is entered.
                            TextBox1.Text = "0"
                    End Select
                Case 20 ' Mg
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.02
                            Werte(1) = 92.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "10"
                    End Select
                Case 21 ' LDL
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.25
                            Werte(1) = 44.05
                            Werte(2) = 0.0
                            Werte(3) = 0.2
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "5"
                    End Select
                Case 22 'Prot
                    Select Case Label
                        Case 0
                            TextBox1.Text = "19.9"
                        Case 1
                            Werte(0) = 3.03
                            Werte(1) = 147.13
                            Werte(2) = 0.0
                            Werte(3) = 0.2
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 23 ' Alb
                    Select Case Label
                        Case 0
                            TextBox1.Text = "19.9"
                        Case 1
                            Werte(0) = 3.05
                            Werte(1) = 182.17
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 3.05
                            Werte(1) = 152.15
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                        Case 4
                            TextBox1.Text = "30"
                    End Select
                Case 24 ' NH3
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.4
                            Werte(1) = 504.5
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 3.4
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                        Case 4
                            TextBox1.Text = "20"
                    End Select
                Case 25 'LAC
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.05
                            Werte(1) = 46.03
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "20"
                    End Select
                Case 26 'PYR
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.07
                            Werte(1) = 118.09
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "20"
                    End Select
                Case 27
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.3
                            Werte(1) = 342.3
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 3.3
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                            Werte(0) = 3.3
                            Werte(1) = 360.32
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 4
                            TextBox1.Text = "30"
                    End Select
                Case 28
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.1
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 29
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.6
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 30
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.6
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                            Werte(0) = 3.1
                            Werte(1) = 180.16
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 31
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.1
                            Werte(1) = 342.3
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 32
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.6
                            Werte(1) = 192.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 33
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.6
                            Werte(1) = 90.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 34
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.6
                            Werte(1) = 90.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 35
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.1
                            Werte(1) = 134.09
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 36
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.6
                            Werte(1) = 46.07
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 37
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 2.6
                            Werte(1) = 92.1
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 38
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.1
                            Werte(1) = 60.06
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 2
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 39
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.02
                            Werte(1) = 60.06
                            Werte(2) = 0.0
                            ' A v of 0.02 makes the divisor 1000 x 0.02 = 20 instead of 100: 3.02
                            ' x 60.06 = 181.3812, divided by 20 gives 9.06906, and halved by
                            ' factor 2 gives 4.53453, shown as 4.5345.
                            Werte(3) = 0.02
                            Werte(4) = 2
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 40 'KREA
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.1
                            Werte(1) = 17.03
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        Case 2
                        Case 3
                        Case 4
                            TextBox1.Text = "15"
                    End Select
                Case 41 'NO2
                    Select Case Label
                        Case 0
                            TextBox1.Text = "6.3"
                        Case 1
                            Werte(0) = 3.1
                            Werte(1) = 342.3
                            Werte(2) = 0.0
                            Werte(3) = 0.1
                            Werte(4) = 0
                        ' This group has no row for Label 2 or 3, so a reset in those modes leaves
                        ' the boxes unchanged.
                        Case 4
                            TextBox1.Text = "15"
                    End Select
            End Select

            ' Copies only slots above the sentinel, formatted invariantly. Each box assignment
            ' raises TextChanged and, in the five-field layout, Recalculate, so Label6 follows
            ' every write.
            If Werte(0) > -99.0 Then TextBox1.Text = Werte(0).ToString(CI)
            If Werte(1) > -99.0 Then TextBox2.Text = Werte(1).ToString(CI)
            If Werte(2) > -99.0 Then TextBox3.Text = Werte(2).ToString(CI)
            If Werte(3) > -99.0 Then TextBox4.Text = Werte(3).ToString(CI)
            If Werte(4) > -99.0 Then TextBox5.Text = Werte(4).ToString(CI)
        Catch ex As Exception
            WriteError("Sub ResetValues", ex)
        Finally
            ' Clears only the local array, because the local of the same name hides the field
            ' here.
            Werte = Nothing
            Werte = Nothing
        End Try
    End Sub

#End Region

End Class
