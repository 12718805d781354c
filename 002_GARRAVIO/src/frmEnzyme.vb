' Runs the enzymatic measurement window: it holds the measurement state, binds to a parent
' frmUVIS, and releases its resources when the work is done. New gives every field a known default
' and builds the fonts, pens and brush used for drawing. The SetMyParent setter must run next,
' because it stores the parent and creates the data sets, timer, string builder and collection
' that later code reads through MyParent. On closing, CheckIfSaved can cancel the close. CleanUp
' writes the checkbox settings back to the parent, saves the protocol text and disposes or clears
' every field, dropping MyParent last.
Imports System.Text
Imports System.Management
Imports System.Data.OracleClient
Imports System.Globalization

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so that Handles clauses elsewhere in the class can bind to
    ''' their events.
    ''' </summary>
    Public WithEvents rbtUnit1 As System.Windows.Forms.RadioButton
    Public WithEvents txtVerdünnung As System.Windows.Forms.TextBox
    Public WithEvents lblVerdünnung As System.Windows.Forms.Label
    Public WithEvents rbtUnit4 As System.Windows.Forms.RadioButton
    Public WithEvents cmdNeuMessen As System.Windows.Forms.Button
    Public WithEvents cmdStop As System.Windows.Forms.Button
    Public WithEvents cmdInfo As System.Windows.Forms.Button
    ''' <summary>
    ''' Three separate PrintDocument instances are kept, so each can carry its own PrintPage
    ''' handling and page state.
    ''' </summary>
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Public WithEvents lbldf2 As System.Windows.Forms.Label
    Public WithEvents lbldf1 As System.Windows.Forms.Label
    Public WithEvents lbldf22 As System.Windows.Forms.Label
    Public WithEvents lbldf11 As System.Windows.Forms.Label
    Public WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Public WithEvents chkNurErsterParameter As System.Windows.Forms.CheckBox
    Public WithEvents chkMonohydrat As System.Windows.Forms.CheckBox
    Public WithEvents chkLactose15 As System.Windows.Forms.CheckBox
    Public WithEvents chkNewOrder As System.Windows.Forms.CheckBox
    Public WithEvents PrintDocument3 As System.Drawing.Printing.PrintDocument
    Public WithEvents cmdSimulation As System.Windows.Forms.Button
    ''' <summary>
    ''' Uhr stays Nothing after New. It is created in the SetMyParent setter and is stopped and
    ''' released in CleanUp.
    ''' </summary>
    Private WithEvents Uhr As System.Windows.Forms.Timer

#Region "Deklaration"
    ''' <summary>
    ''' This write-only setter only stores the value in the InputBox field, so callers can pass text
    ''' in but never read it back through this property.
    ''' </summary>
    Friend WriteOnly Property Input_Box() As String
        Set(ByVal value As String)
            InputBox = value
        End Set
    End Property
    ''' <summary>
    ''' The caller's Double array is assigned to InputBox2 as a reference, with no copy made here.
    ''' </summary>
    Friend WriteOnly Property Input_Box_2() As Double()
        Set(ByVal value As Double())
            InputBox2 = value
        End Set
    End Property
    ''' <summary>
    ''' This stores an integer result supplied from outside in GetControleResult, which New starts
    ''' at 0.
    ''' </summary>
    Friend WriteOnly Property Get_Controle_Result() As Integer
        Set(ByVal value As Integer)
            GetControleResult = value
        End Set
    End Property
#End Region
#Region "Dispose, Load, Unload"
    ''' <summary>
    ''' Calls Dispose(True) and then suppresses finalization. Any exception from either call is
    ''' swallowed, so this overload never throws.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sets e.Cancel and keeps the form open when CheckIfSaved returns False. The parent's barcode
    ''' reader on _Com1 is restarted only when the device's connection type is not NONE. If this
    ''' handler throws, the error is logged and the close goes ahead, because Cancel was not set.
    ''' </summary>
    Private Sub frmEnzyme_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If Not CheckIfSaved() Then
                e.Cancel = True
                Exit Sub
            End If
            If Not MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                MyParent._Com1.StartBarCode()
            End If
        Catch ex As Exception
            WriteError("Sub frmEnzyme_FormClosing", ex)
        End Try
    End Sub
    Private Sub CleanUp()
        Try
            SaveSettings()
            ' The timer is disabled before its reference is dropped, so it raises no more Tick
            ' events during teardown.
            If Uhr IsNot Nothing Then Uhr.Enabled = False : Uhr = Nothing
            ' The protocol text is saved only when it is non-empty and the parent's CountBreak
            ' finds more than two breaks in it. It is then passed to SaveOriginal along with the
            ' fixed value 7.
            If Protokoll <> String.Empty Then
                Protokoll = Protokoll.Trim
                If Protokoll.EndsWith(ControlChars.CrLf, StringComparison.Ordinal) Then
                    Protokoll = Protokoll.Substring(0, Protokoll.Length - 2)
                    Protokoll = Protokoll.Trim
                End If
                If MyParent.CountBreak(Protokoll) > 2 Then
                    MyParent.SaveOriginal(Protokoll, 7)
                End If
            End If
            ' CheckCuvette runs only with a connected device, the same condition FormClosing uses
            ' for the barcode restart.
            If Not MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                CheckCuvette()
            End If
            Application.UseWaitCursor = False
            MyParent.ToolStripStatusLabel4.Text = "0 Byte"
            ' Each disposable is disposed and then set to Nothing. A repeated CleanUp call
            ' therefore skips it instead of disposing it twice, and the same pattern is used below
            ' for fonts and pens.
            If dsTestDaten IsNot Nothing Then dsTestDaten.Dispose() : dsTestDaten = Nothing
            If dtTestDaten IsNot Nothing Then dtTestDaten.Dispose() : dtTestDaten = Nothing
            drTestDaten = Nothing
            If dsMessErgebnis IsNot Nothing Then dsMessErgebnis.Dispose() : dsMessErgebnis = Nothing
            If dtMessErgebnis IsNot Nothing Then dtMessErgebnis.Dispose() : dtMessErgebnis = Nothing
            drMessErgebnis = Nothing
            If dsInfo IsNot Nothing Then dsInfo.Dispose() : dsInfo = Nothing
            If dtInfo IsNot Nothing Then dtInfo.Dispose() : dtInfo = Nothing
            Grau = Nothing
            EnzymPfad = Nothing
            ProbeVolumen = Nothing
            Wartezeit = Nothing
            LeerRawMeas = Nothing
            ProbeRawMeas = Nothing
            LeerRawREF = Nothing
            ProbeRawREF = Nothing
            dESacc = Nothing
            Status = Nothing
            CellErr = Nothing
            tmpVal = Nothing
            InputBox2 = Nothing
            LastMeasurment = Nothing
            LastPrintedRow = Nothing

            EnzymPfad = Nothing
            ProbeVolumen = Nothing
            Wartezeit = Nothing
            LeerRawMeas = Nothing
            ProbeRawMeas = Nothing
            LeerRawREF = Nothing
            ProbeRawREF = Nothing
            dESacc = Nothing
            Status = Nothing
            CellErr = Nothing
            tmpVal = Nothing
            InputBox2 = Nothing
            LastMeasurment = Nothing
            LastPrintedRow = Nothing

            ' The sample collection is emptied before its reference is released.
            If colSamples IsNot Nothing Then colSamples.Clear() : colSamples = Nothing
            ZellIvent = Nothing
            If Font16Bold IsNot Nothing Then Font16Bold.Dispose() : Font16Bold = Nothing
            If Font12 IsNot Nothing Then Font12.Dispose() : Font12 = Nothing
            If Font10 IsNot Nothing Then Font10.Dispose() : Font10 = Nothing
            If Font12BoldGreek IsNot Nothing Then Font12BoldGreek.Dispose() : Font12BoldGreek = Nothing
            If Font9Greek IsNot Nothing Then Font9Greek.Dispose() : Font9Greek = Nothing
            If Font10Bold IsNot Nothing Then Font10Bold.Dispose() : Font10Bold = Nothing
            If Font9 IsNot Nothing Then Font9.Dispose() : Font9 = Nothing
            If Font9Bold IsNot Nothing Then Font9Bold.Dispose() : Font9Bold = Nothing
            If Font12Bold IsNot Nothing Then Font12Bold.Dispose() : Font12Bold = Nothing
            If Font8 IsNot Nothing Then Font8.Dispose() : Font8 = Nothing

            If blackPen2 IsNot Nothing Then blackPen2.Dispose() : blackPen2 = Nothing
            If blackPen3 IsNot Nothing Then blackPen3.Dispose() : blackPen3 = Nothing
            If Pinsel IsNot Nothing Then Pinsel.Dispose() : Pinsel = Nothing

            ' The protocol builder is cleared and released only when it holds text; an empty
            ' builder keeps its reference.
            If tmpProtokol IsNot Nothing AndAlso tmpProtokol.Length > 0 Then tmpProtokol.Remove(0, tmpProtokol.Length) : tmpProtokol.Length = 0 : tmpProtokol = Nothing
            AnzahlReaktionen = Nothing
            AnzahlParameter = Nothing
            AnzahlProben = Nothing
            AnzahlMessungen = Nothing
            TestID = Nothing
            SelectedFactor = Nothing
            tmpParameter = Nothing
            tmpProbe = Nothing
            tmpReaktion = Nothing
            tmpi = Nothing
            tmpj = Nothing
            Einwaage = Nothing
            Verdünnung = Nothing
            Volumen = Nothing
            df1 = Nothing
            df2 = Nothing
            Formel = Nothing
            Epsilon = Nothing
            F1 = Nothing
            F2 = Nothing
            F3 = Nothing
            IsCalculated = Nothing
            IsActivated = Nothing
            IsFilled = Nothing
            StopWait = Nothing
            StartWatch = Nothing
            MessungLäuft = Nothing
            Abbrechen = Nothing
            IsAutomatic = Nothing
            Beenden = Nothing
            KorrekturF = Nothing
            ZeroRawMeas = Nothing
            ZeroRawREF = Nothing
            Ende = Nothing
            Seite = Nothing
            Dezimalzeichen = Nothing
            IsSystem = Nothing
            IsSaved = Nothing
            IsPrinted = Nothing
            LastTestIndex = Nothing
            LastchkDoppelStatus = Nothing
            LastchkManuellStatus = Nothing
            LastchkLactose15 = Nothing
            LastchkNurErsterParameter = Nothing
            Zeile12Bold = Nothing
            Zeile12 = Nothing
            Zeile10Bold = Nothing
            Zeile10 = Nothing
            Zeile9Bold = Nothing
            Zeile9 = Nothing
            AnzahlSeiten = Nothing
            NotChangeTable = Nothing
            GetControleResult = Nothing
            UseTempProtokoll = Nothing
            IsSimulation = Nothing
            LastRowIndex = Nothing

            ' These strings are first set to String.Empty and then to Nothing in the block below,
            ' so each one ends up as Nothing.
            tmpName = String.Empty
            InputBox = String.Empty
            Bestellnummer = String.Empty
            Wellenlänge = String.Empty
            Protokoll = String.Empty
            LastProtokoll = String.Empty
            Eingang = String.Empty
            FirstCuvette = String.Empty
            TestVersion = String.Empty
            AlterTitel = String.Empty

            tmpName = Nothing
            InputBox = Nothing
            Bestellnummer = Nothing
            Wellenlänge = Nothing
            Protokoll = Nothing
            LastProtokoll = Nothing
            Eingang = Nothing
            FirstCuvette = Nothing
            TestVersion = Nothing
            AlterTitel = Nothing

            ' MyParent is cleared last, because SaveSettings, CountBreak, SaveOriginal and the
            ' status label above all reach the parent through it. After this point, any call
            ' through MyParent, including WriteError, fails.
            MyParent = Nothing
            CI = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub
#End Region
#Region "Save Settings, Form Closing"
    ''' <summary>
    ''' Copies five checkbox states into the parent's _Messungen so the next enzyme measurement can
    ''' restore them. Errors are logged and not rethrown.
    ''' </summary>
    Private Sub SaveSettings()
        Try
            With MyParent
                ._Messungen.EnzymeDoppel = chkDoppel.Checked
                ._Messungen.EnzymeKontrolle = chkKontrolle.Checked
                ._Messungen.EnzymeEinzelnMessen = chkEinzeln.Checked
                ._Messungen.EnzymeKuevettenKennung = chkKennung.Checked
                ._Messungen.EnzymeNewOrder = chkNewOrder.Checked
            End With
        Catch ex As Exception
            WriteError("Sub SaveSettings", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True at once when the measurement is both saved and printed. Otherwise it plays the
    ''' exclamation sound and shows a Yes/No warning. The three If blocks below cover exactly the
    ''' remaining flag combinations, so Warning is always filled. For example, saved but not printed
    ''' selects the "NotPrinted" text. No, or an exception, returns False, which makes FormClosing
    ''' cancel the close.
    ''' </summary>
    Private Function CheckIfSaved() As Boolean
        Try
            If IsSaved And IsPrinted Then Return True
            Dim Antwort As Integer
            Dim Warning As String = String.Empty
            Dim Statusm As String = String.Empty
            System.Media.SystemSounds.Exclamation.Play()
            ' The warning title and texts come from the parent's language table, so they follow
            ' the selected UI language.
            Dim mboxTitel As String = MyParent._lang.GetLangVal("General", "MessageBox Warnung")
            If IsSaved And Not IsPrinted Then
                Warning = MyParent._lang.GetLangVal("frmEnzyme", "NotPrinted") 'Diese Messung wurde noch nicht ausgedruckt !

                Statusm = "User " & MyParent._MN_User.User_Name & " closed encymatic measuremtn without printing"
            End If
            If Not IsSaved And IsPrinted Then
                Warning = MyParent._lang.GetLangVal("frmEnzyme", "NotSaved")  'Diese Messung wurde noch nicht gespeichert !
                Statusm = "User " & MyParent._MN_User.User_Name & " closed encymatic measuremtn without saving"
            End If
            If Not IsSaved And Not IsPrinted Then
                Warning = MyParent._lang.GetLangVal("frmEnzyme", "NotSavedPrinted")
                Statusm = "User " & MyParent._MN_User.User_Name & " closed encymatic measuremtn without printingand saving"
            End If
            Antwort = Windows.Forms.MessageBox.Show(Warning, mboxTitel, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            ' On Yes, both flags are set to True so a later close goes through without asking
            ' again. The calculation flag is reset, and the user's decision is written through the
            ' parent's _Writer with a " --- " prefix.
            If Antwort = DialogResult.Yes Then
                IsSaved = True : IsPrinted = True
                IsCalculated = False
                LastPrintedRow.Initialize()
                MyParent._Writer.Save_Message = " --- " & Statusm
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteError("Function CheckIfSaved", ex)
            Return False
        End Try
    End Function
#End Region
#Region "Error"
    ''' <summary>
    ''' Prefixes the form name and the caller's name to the exception text and hands it to the
    ''' parent's WriteErrorM. Any failure here is swallowed, so logging never throws back into the
    ''' Catch block that called it. This includes the case where MyParent is still Nothing or has
    ''' already been cleared.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim st As String = "Form " & Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(st, e)
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Settings"
    ''' <summary>
    ''' IsActivated becomes True the first time the form is shown and is never set back to False
    ''' here.
    ''' </summary>
    Private Sub frmEnzyme_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If Not IsActivated Then IsActivated = True
    End Sub
    ''' <summary>
    ''' The Get side only returns the stored parent. The Set side also builds the form's working
    ''' objects, so it must be assigned before anything uses the timer, the data sets or MyParent.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            TestVersion = MyParent._Software.TestVersion
            tmpProtokol = New StringBuilder(1000)
            Uhr = New Timer
            dsTestDaten = New DataSet
            ' Both data sets use CI, which New sets to InvariantCulture, so data set operations
            ' follow that culture whatever the user's regional settings.
            dsTestDaten.Locale = CI
            dsMessErgebnis = New DataSet
            dsMessErgebnis.Locale = CI
            ' The decimal separator is read from the application's current culture, not from CI.
            ' Under a German culture it is ",", and under an English one it is ".". CType to Char
            ' takes the separator's first character.
            Dezimalzeichen = CType(System.Windows.Forms.Application.CurrentCulture.NumberFormat.NumberDecimalSeparator, Char)
            colSamples = New Microsoft.VisualBasic.Collection
            ' These arrays were created in New with fixed sizes, and Initialize is applied to each
            ' of them again here.
            EnzymPfad.Initialize()
            ProbeVolumen.Initialize()
            Wartezeit.Initialize()
            CellErr.Initialize()
            tmpVal.Initialize()
            LastPrintedRow.Initialize()
        End Set
    End Property
#End Region
#Region "New"
    ''' <summary>
    ''' The constructor assigns every field before InitializeComponent runs. Counts, TestID,
    ''' SelectedFactor, Formel, Epsilon and F1 to F3 start at -99 instead of 0. IsSaved and
    ''' IsPrinted start True, so closing an unused form passes CheckIfSaved without a prompt.
    ''' </summary>
    Sub New()
        MyParent = Nothing
        CI = System.Globalization.CultureInfo.InvariantCulture
        TestVersion = String.Empty
        Uhr = Nothing
        dsTestDaten = Nothing
        dtTestDaten = Nothing
        drTestDaten = Nothing
        dsMessErgebnis = Nothing
        dtMessErgebnis = Nothing
        drMessErgebnis = Nothing
        dsInfo = Nothing
        dtInfo = Nothing
        Protokoll = String.Empty
        LastProtokoll = String.Empty
        Eingang = String.Empty
        FirstCuvette = String.Empty
        AnzahlReaktionen = -99
        AnzahlParameter = -99
        AnzahlProben = -99
        AnzahlMessungen = -99
        TestID = -99
        SelectedFactor = -99
        tmpParameter = Nothing
        tmpProbe = Nothing
        tmpReaktion = Nothing
        tmpi = Nothing
        tmpj = Nothing
        Einwaage = Nothing
        Verdünnung = Nothing
        Volumen = Nothing
        Grau = Nothing
        df1 = Nothing
        df2 = Nothing
        Formel = -99
        Bestellnummer = String.Empty
        Wellenlänge = String.Empty
        Epsilon = -99
        F1 = -99
        F2 = -99
        F3 = -99
        IsCalculated = Nothing
        IsActivated = Nothing
        IsFilled = Nothing
        StopWait = Nothing
        StartWatch = Nothing
        MessungLäuft = Nothing
        Abbrechen = Nothing
        IsAutomatic = Nothing
        Beenden = Nothing
        ' VB array bounds are upper indexes, so New String(1) {} has two elements and New
        ' Double(2) {} has three.
        EnzymPfad = New String(1) {}
        AlterTitel = String.Empty
        ProbeVolumen = New Double(2) {}
        KorrekturF = Nothing
        ZeroRawMeas = Nothing
        ZeroRawREF = Nothing
        Ende = Nothing
        Seite = Nothing
        Wartezeit = New Integer(2) {}
        LeerRawMeas = Nothing
        ProbeRawMeas = Nothing
        LeerRawREF = Nothing
        ProbeRawREF = Nothing
        dESacc = Nothing
        LastMeasurment = Nothing
        Status = Nothing
        CellErr = New Integer(1) {}
        tmpVal = New Integer(1) {}
        Dezimalzeichen = Nothing
        InputBox = String.Empty
        InputBox2 = Nothing
        colSamples = Nothing
        IsSystem = Nothing
        ' Starting both flags as True means no warning appears until something sets IsSaved or
        ' IsPrinted to False.
        IsSaved = True
        IsPrinted = True
        LastTestIndex = 0
        LastchkDoppelStatus = Nothing
        LastchkManuellStatus = Nothing
        LastchkLactose15 = Nothing
        LastchkNurErsterParameter = Nothing
        ZellIvent = Nothing
        Font16Bold = Nothing
        Font12 = Nothing
        Font10 = Nothing
        Font12BoldGreek = Nothing
        Font9Greek = Nothing
        Font10Bold = Nothing
        Font9 = Nothing
        Font9Bold = Nothing
        Font12Bold = Nothing
        Font8 = Nothing
        Zeile12Bold = Nothing
        Zeile12 = Nothing
        Zeile10Bold = Nothing
        Zeile10 = Nothing
        Zeile9Bold = Nothing
        Zeile9 = Nothing
        blackPen2 = Nothing
        blackPen3 = Nothing
        Pinsel = Nothing
        AnzahlSeiten = Nothing
        LastPrintedRow = New Integer(2) {}
        NotChangeTable = Nothing
        tmpName = String.Empty
        GetControleResult = 0
        tmpProtokol = Nothing
        UseTempProtokoll = Nothing
        IsSimulation = Nothing
        LastRowIndex = 0

        ' InitializeComponent and the drawing objects sit in a Try block. A failure is logged
        ' through WriteError, and because MyParent is still Nothing at this point, that log call
        ' cannot reach the parent.
        Try
            InitializeComponent()
            ' FirstCuvette starts as the text "0", while the earlier assignment above had set it
            ' to String.Empty.
            FirstCuvette = "0"
            ' Grau is a light gray with all three channels at 230.
            Grau = Color.FromArgb(230, 230, 230)
            Font16Bold = New Font("Arial", 16, FontStyle.Bold)
            Font12 = New Font("Arial", 12, FontStyle.Regular)
            Font10 = New Font("Arial", 10, FontStyle.Regular)
            ' The Symbol font is used for the two Greek-letter fonts, whose glyphs map Latin
            ' character codes to Greek letters.
            Font12BoldGreek = New Font("Symbol", 12, FontStyle.Bold)
            Font9Greek = New Font("Symbol", 9, FontStyle.Regular)
            Font10Bold = New Font("Arial", 10, FontStyle.Bold)
            Font9 = New Font("Arial", 9, FontStyle.Regular)
            Font9Bold = New Font("Arial", 9, FontStyle.Bold)
            Font12Bold = New Font("Arial", 12, FontStyle.Bold)
            Font8 = New Font("Arial", 8)
            ' These pens and the brush, together with the fonts above, are the objects CleanUp
            ' disposes. They live for the whole life of the form rather than for a single paint or
            ' print call.
            blackPen2 = New Pen(Color.Black, 2)
            blackPen3 = New Pen(Color.Black, 3)
            Pinsel = New SolidBrush(Color.Black)
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub
#End Region
End Class
