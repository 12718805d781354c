' Shows two rows of eight measured values, one row per sample, and turns each value label red when
' its number falls outside a centre plus or minus tolerance band. The caller supplies the bands
' through the four array properties, the parent form through SetMyParent and the LOT text through
' Get_LOT, all before the form loads. Load enables the range check and fixes the window size, and
' Shown appends the LOT to the caption. Texts, error logging, the close guard and printing all go
' through the parent form.
Imports System.Globalization
Friend Class frmNanocheck_2

    ''' <summary>
    ''' Every handler that reads texts, logs errors or checks run state goes through this reference.
    ''' If it is unset, Load throws, WriteError fails silently and the range check is never enabled.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Used only to format the indices in error messages.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' Tolerance1 and Zentrum1 belong to the first row (j = 0), and Tolerance2 and Zentrum2 to the
    ''' second; index i runs 0 to 7. Shorter or missing arrays throw inside Text_Changed, and the
    ''' error is logged.
    ''' </summary>
    Private Tolerance1() As Double = Nothing
    Private Tolerance2() As Double = Nothing
    Private Zentrum1() As Double = Nothing
    Private Zentrum2() As Double = Nothing

    ''' <summary>
    ''' Stays False until Load has finished, so label text set before then is not range-checked.
    ''' </summary>
    Private LoadIsReady As Boolean = False
    Private UsedLOT As String = String.Empty

    ''' <summary>
    ''' Keeps the LOT from being appended to the caption more than once.
    ''' </summary>
    Private IsActivated As Boolean = False

    ''' <summary>
    ''' D and T are scratch values of Text_Changed, kept as fields.
    ''' </summary>
    Private D As Double = 0
    Private T As String = String.Empty

    Friend Property Tolerance_1() As Double()
        Get
            Return Tolerance1
        End Get
        Set(ByVal value As Double())
            Tolerance1 = value
        End Set
    End Property
    Friend Property Tolerance_2() As Double()
        Get
            Return Tolerance2
        End Get
        Set(ByVal value As Double())
            Tolerance2 = value
        End Set
    End Property
    Friend Property Zentrum_1() As Double()
        Get
            Return Zentrum1
        End Get
        Set(ByVal value As Double())
            Zentrum1 = value
        End Set
    End Property
    Friend Property Zentrum_2() As Double()
        Get
            Return Zentrum2
        End Get
        Set(ByVal value As Double())
            Zentrum2 = value
        End Set
    End Property
    ''' <summary>
    ''' Read only in Shown, so it must be set before the form is first shown.
    ''' </summary>
    Friend WriteOnly Property Get_LOT() As String
        Set(ByVal value As String)
            UsedLOT = value
        End Set
    End Property
    ''' <summary>
    ''' Calls the protected Dispose(True), suppresses finalization and swallows any exception.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resets every field to its initial value and drops the parent reference, after which
    ''' WriteError can no longer report anything.
    ''' </summary>
    Private Sub CleanUp()
        Try
            Tolerance1 = Nothing
            Tolerance2 = Nothing
            Zentrum1 = Nothing
            Zentrum2 = Nothing

            Tolerance1 = Nothing
            Tolerance2 = Nothing
            Zentrum1 = Nothing
            Zentrum2 = Nothing

            LoadIsReady = False
            IsActivated = False
            D = 0
            UsedLOT = String.Empty
            T = String.Empty

            UsedLOT = Nothing
            T = Nothing

            MyParent = Nothing
            CI = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub

    ''' <summary>
    ''' While the parent's NanocheckIsRunning flag is set, every close is cancelled, including the
    ''' one from cmdBeenden. If reading the flag throws, Cancel stays False and the form closes.
    ''' </summary>
    Private Sub frmNanocheck_2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not IsDisposed Then
                If MyParent._Software.NanocheckIsRunning Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            WriteError("Sub frmNanocheck_2_FormClosing", ex)
        End Try
    End Sub
    Private Sub frmNanocheck_2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not IsActivated Then
            ' Appends the LOT with a single space, for example caption "X" and LOT "A1" give "X
            ' A1".
            Text &= " " & UsedLOT
            IsActivated = True
        End If
    End Sub
    ''' <summary>
    ''' The message holds the form name, the caller text and the full exception text. Any failure
    ''' here, such as a null parent, is ignored.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim S As String
        Try
            S = "Form " & Name & ", " & Caller & ControlChars.NewLine & e.ToString
            Call MyParent.WriteErrorM(S, e)
        Catch ex As Exception
            'ignore
        End Try
    End Sub
    ''' <summary>
    ''' MyParent cannot be set yet at this point, so a failure here is silently lost by WriteError.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal val As frmUVIS)
            MyParent = val
        End Set
    End Property
    Private Sub frmNanocheck_2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The size is fixed, with 12 extra pixels when the parent reports it is not on Vista.
            ' MinimumSize and MaximumSize are then pinned to it, so the user cannot resize.
            Me.Width = 590
            Me.Height = 420
            If Not MyParent.Runs_On_Vista Then
                Me.Height += 12
            End If
            Call Set_Text()
            ' A range of 0 to 9 gives the bar ten positions, starting empty.
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 9
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            ' This is set only after the earlier steps succeed, so a failure above leaves coloring
            ' off.
            LoadIsReady = True

            MinimumSize = Size
            MaximumSize = Size
        Catch ex As Exception
            WriteError("Sub frmNanocheck_2_Load", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Friend, so it can also be called from outside the form. All texts are looked up in the
    ''' parent's language table under the sections frmNanocheck or General.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Text = MyParent._lang.GetLangVal("frmNanocheck", "Me.Text")

            lblLösung1.Text = MyParent._lang.GetLangVal("frmNanocheck", "Sample1")
            lblLösung2.Text = MyParent._lang.GetLangVal("frmNanocheck", "Sample2")

            GroupBox2.Text = MyParent._lang.GetLangVal("frmNanocheck", "GroupBox2")

            lblMessung1.Text = MyParent._lang.GetLangVal("General", "Werte")
            lblMessung2.Text = MyParent._lang.GetLangVal("General", "Werte")

            ' The two entries are joined with no separator in between.
            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") + MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdBeenden, MyParent._lang.GetLangVal("General", "CloseWindow"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub
    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try
            ' Printing is refused with the Hand sound when the device test window is not open.
            If MyParent.CheckOpenWindow("frmKennlinien") = -99 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' The print itself is done by the parent's maintenance window, not by this form.
            MyParent._Wartungs_Fenster.PrintNew()
        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Val only understands a period as the decimal separator, so commas are replaced first: "10,6"
    ''' becomes 10.6. Empty or non-numeric text gives 0. The bounds are inclusive: with centre 10
    ''' and tolerance 0.5, 9.5 and 10.5 keep their color and 10.6 turns red. The code only ever sets
    ''' red and never resets the color.
    ''' </summary>
    Private Sub Text_Changed(ByRef L As Label, ByVal i As Integer, ByVal j As Integer)
        Try
            If LoadIsReady Then
                T = L.Text.Replace(",", ".")
                D = Val(T)
                ' j chooses which row's centre and tolerance arrays are used.
                If j = 0 Then
                    If D < Zentrum1(i) - Tolerance1(i) Or D > Zentrum1(i) + Tolerance1(i) Then L.ForeColor = Color.Red
                Else
                    If D < Zentrum2(i) - Tolerance2(i) Or D > Zentrum2(i) + Tolerance2(i) Then L.ForeColor = Color.Red
                End If
            End If
        Catch ex As Exception
            ' The label text and both indices are logged so the failing value can be traced.
            WriteError("Sub Text_Changed, Label.Text = " & L.Text & ", i = " & i.ToString(CI) & ", j = " & j.ToString(CI), ex)
        End Try
    End Sub

#Region "Text Changed Events"
    ''' <summary>
    ''' Each handler passes i as the label's last digit minus one, and j = 0 for the lblM1x labels.
    ''' </summary>
    Private Sub lblM11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM11.TextChanged
        Text_Changed(lblM11, 0, 0)
    End Sub
    Private Sub lblM12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM12.TextChanged
        Text_Changed(lblM12, 1, 0)
    End Sub
    Private Sub lblM13_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM13.TextChanged
        Text_Changed(lblM13, 2, 0)
    End Sub
    Private Sub lblM14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM14.TextChanged
        Text_Changed(lblM14, 3, 0)
    End Sub
    Private Sub lblM15_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM15.TextChanged
        Text_Changed(lblM15, 4, 0)
    End Sub
    Private Sub lblM16_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM16.TextChanged
        Text_Changed(lblM16, 5, 0)
    End Sub
    Private Sub lblM17_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM17.TextChanged
        Text_Changed(lblM17, 6, 0)
    End Sub
    Private Sub lblM18_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM18.TextChanged
        Text_Changed(lblM18, 7, 0)
    End Sub

    ''' <summary>
    ''' The lblM2x labels pass j = 1, so they are checked against the second sample's arrays.
    ''' </summary>
    Private Sub lblM21_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM21.TextChanged
        Text_Changed(lblM21, 0, 1)
    End Sub
    Private Sub lblM22_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM22.TextChanged
        Text_Changed(lblM22, 1, 1)
    End Sub
    Private Sub lblM23_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM23.TextChanged
        Text_Changed(lblM23, 2, 1)
    End Sub
    Private Sub lblM24_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM24.TextChanged
        Text_Changed(lblM24, 3, 1)
    End Sub
    Private Sub lblM25_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM25.TextChanged
        Text_Changed(lblM25, 4, 1)
    End Sub
    Private Sub lblM26_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM26.TextChanged
        Text_Changed(lblM26, 5, 1)
    End Sub
    Private Sub lblM27_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM27.TextChanged
        Text_Changed(lblM27, 6, 1)
    End Sub
    Private Sub lblM28_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblM28.TextChanged
        Text_Changed(lblM28, 7, 1)
    End Sub
#End Region

End Class
