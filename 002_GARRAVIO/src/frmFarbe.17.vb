' Holds the shared state of the frmFarbe form and prepares it for use. Many fields are two-slot
' arrays with indices 0 and 1, or jagged arrays whose inner sizes are set only in the constructor,
' so the jagged ones must not be indexed before it has run. The constructor creates fonts and file
' paths and shapes every jagged array. Any failure in it goes to WriteError, which forwards it to
' MyParent.WriteErrorM. Set_Text fills captions and tooltips from MyParent._lang, the Shown
' handler runs its one-time setup, and SetStartCondition puts the form back into an idle, editable
' state.
#Region "Imports"

Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml
Imports System.Text
Imports System.Globalization
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports GARRAVIO.frmUVIS

#End Region

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form
    Friend Verduennungsfaktor As Integer = 0
    Friend Faerbung(1)() As Double
    ''' <summary>
    ''' Captured once, when the form object is created, from the culture of the creating thread;
    ''' SetStartCondition formats its error text with it, so later changes to the thread culture do
    ''' not affect that formatting.
    ''' </summary>
    Public CI As CultureInfo = Thread.CurrentThread.CurrentCulture
    Friend RefName As String = String.Empty
    Friend RunList As Boolean = False
    Dim PhEurOutOfRange(1) As Boolean
    Dim AlleFarbzahlenZeigen As Boolean = False
    Dim boolSaveRefEnabled As Boolean = False
    Dim FavoritePath As String = String.Empty
    Dim NullIstSchonDa As Boolean = False
    Dim Test_Version As String = String.Empty


    'Klettmax=100%Grau !
    Dim KlettMax As Integer = 417
    ''' <summary>
    ''' These jagged arrays start with empty outer slots: 3 for RGB, HSB, HSL, YUV, DXYZ, dDXYZ and
    ''' Plab, 4 for CMYK, and 2 for LStern, aStern and bStern. The constructor gives each slot its
    ''' inner array.
    ''' </summary>
    Friend RGB(2)() As Integer
    Friend HSB(2)() As Double
    Friend HSL(2)() As Double
    Friend YUV(2)() As Double
    Friend CMYK(3)() As Double
    Friend DXYZ(2)() As Double
    Friend dDXYZ(2)() As Double
    Friend Plab(2)() As Double
    Friend LStern(1)() As Double
    Friend aStern(1)() As Double
    Friend bStern(1)() As Double

    ''' <summary>
    ''' Six-element arrays, indices 0 to 5, unlike the two-element arrays that follow.
    ''' </summary>
    Dim MetamerieIndexIlmFL(5) As Double
    Dim MetamerieIndexIlmA(5) As Double
    Dim MetamerieIndexObs(5) As Double
    Dim cStern(1) As Double
    Dim Hab(1) As Double
    Dim HI(1) As Double
    Dim YI(1) As Double
    Dim L99(1) As Double
    Dim a99(1) As Double
    Dim b99(1) As Double
    Dim C99(1) As Double
    Dim H99(1) As Double
    Dim L99_FL11(1) As Double
    Dim a99_FL11(1) As Double
    Dim b99_FL11(1) As Double
    Dim dL99(1) As Double
    Dim da99(1) As Double
    Dim db99(1) As Double
    Dim dC99(1) As Double
    Dim dH99(1) As Double

    ''' <summary>
    ''' fL, fa and fb are jagged like LStern, aStern and bStern, and the constructor gives them the
    ''' same inner length of Trubgrenze; the scalar arrays from fc onward stay plain two-element
    ''' arrays.
    ''' </summary>
    Dim fL(1)() As Double
    Dim fa(1)() As Double
    Dim fb(1)() As Double
    Dim fc(1) As Double
    Dim fHab(1) As Double
    Dim fHI(1) As Double
    Dim fYI(1) As Double

    Dim CIETint(1) As Double
    Dim CIEWhite(1) As Double
    Dim dCIETint(1) As Double
    Dim dCIEWhite(1) As Double

    Dim ustrich(1) As Double
    Dim vstrich(1) As Double
    Dim vstern(1) As Double
    Dim ustern(1) As Double
    Dim huv(1) As Double
    Dim cuv(1) As Double
    Dim Suv(1) As Double
    ''' <summary>
    ''' 46 values, indices 0 to 45, sized independently of the two-slot arrays around it.
    ''' </summary>
    Dim ColorRefValues(45) As Double


    Dim fustrich(1) As Double
    Dim fvstrich(1) As Double
    Dim fvstern(1) As Double
    Dim fustern(1) As Double
    Dim fhuv(1) As Double
    Dim fcuv(1) As Double
    Dim fSuv(1) As Double

    Dim HunterL(1) As Double
    Dim Huntera(1) As Double
    Dim Hunterb(1) As Double
    Dim HunterC(1) As Double
    Dim HunterH(1) As Double
    Dim fHL(1) As Double
    Dim fHa(1) As Double
    Dim fHb(1) As Double
    Dim fHC(1) As Double
    Dim fHH(1) As Double

    Dim ICUMSA(1) As Double
    Dim fICUMSA(1) As Double

    Dim KlettZahl1(1) As Double
    Dim KlettZahl2(1) As Double

    Dim GardnerFarbzahl(1) As Double

    Dim ASTMString(1) As String
    Dim ASTMWert(1) As Double

    Dim USPString(1) As String
    Dim USPAbstand(1) As Double
    Dim fUSPAbstand(1) As Double

    Dim PhEurString(1) As String
    Dim PhEurAbstand(1) As Double
    Dim fPhEurAbstand(1) As Double
    Friend CustomName As String = String.Empty
    Friend customX2 As Double = 0
    Friend customZ2 As Double = 0
    Friend customX10 As Double = 0
    Friend customZ10 As Double = 0


    Friend ExportRowIsSet As Boolean = False
    Friend IsCalculated As Boolean = False
    Friend Kor(2)() As Double ' Korrelationskoeffizient
    Friend Ext(2)() As Double ' Extinktionssnaherungsfaktor
    ''' <summary>
    ''' Three levels deep. The constructor gives each of the 3 outer slots two middle arrays, each
    ''' holding Trubgrenze doubles, so an element is read as FF(i)(j)(k) with i from 0 to 2, j 0 or
    ''' 1, and k from 0 to Trubgrenze - 1. The nine arrays below share this shape.
    ''' </summary>
    Friend FF(2)()() As Double ' F / (E1 - E2)
    Friend fFF(2)()() As Double ' f(F/(E1-E2))
    Friend FFFL(2)()() As Double ' F/(E1-E2) für FL11
    Friend fFFFL(2)()() As Double 'f(F/(E1-E2)) für FL11
    Friend FFDev(2)()() As Double ' F/(E1-E2) für Deviation Observer
    Friend fFFDev(2)()() As Double 'f(F/(E1-E2)) für Deviation observer
    Friend FFA(2)()() As Double ' F/(E1-E2) für A-Lichtart
    Friend fFFA(2)()() As Double ' f(F/(E1-E2)) für A-Lichtart
    Friend Fn(2)()() As Double ' normierte F/(E1-E2)
    Friend fFn(2)()() As Double ' normierte f(F/(E1-E2))
    Friend Trans(2)() As Double 'Transmission wird erst nach Normausrichten berechnet'
    Friend fFaerbung(1)() As Double
    Friend strFaerbung(1) As String
    Friend wTemperatur(1) As Double
    Friend pHWert(1) As Double
    Friend CIEFaktor As Double = 0
    Friend CIEFaktorFL11 As Double = 0
    Friend CIEFaktorDev As Double = 0
    Friend CIEFaktorA As Double = 0
    Friend VarPos As Integer = 0
    ''' <summary>
    ''' Both start at -99 instead of 0; DeltaGrenze and KuevettenIndex below use the same starting
    ''' value, while SavedRefDEIndex starts at -1.
    ''' </summary>
    Friend AktuellesLicht As Integer = -99
    Friend LetztesLicht As Integer = -99
    Friend Xn As Double = 0
    Friend Yn As Double = 0
    Friend Zn As Double = 0
    Friend XnFL11 As Double = 0
    Friend YnFL11 As Double = 0
    Friend ZnFL11 As Double = 0
    Friend XnDev As Double = 0
    Friend YnDev As Double = 0
    Friend ZnDev As Double = 0
    Friend XnA As Double = 0
    Friend YnA As Double = 0
    Friend ZnA As Double = 0
    Friend Truebung As Integer = 0
    Dim dL As Double = 0
    Dim da As Double = 0
    Dim db As Double = 0
    Dim du As Double = 0
    Dim dv As Double = 0
    Dim dC As Double = 0
    Dim dH As Double = 0
    Dim dCuv As Double = 0
    Dim dHuv As Double = 0
    Dim dHH As Double = 0
    Dim dE(5) As Double
    Dim dEuv As Double = 0
    Dim DeltaGrenze As Double = -99
    Dim FirstCuvette As String = String.Empty
    Dim Seite As Integer = 0
    Friend Messzaehler As Integer = 1
    Friend TestZaehler As Integer = 0
    Friend Scan(1) As String
    Friend EBC(1) As Double
    Friend dEBC(1) As Double
    Friend ASBC(1) As Double
    Friend dASBC(1) As Double
    Friend IodFarbZahl(1) As Double
    Friend fIodFarbZahl(1) As Double
    Friend PtCoFarbZahl(1) As Double
    Friend dPtCoFarbZahl(1) As Double
    Friend ADMIZahl(1) As Double
    Friend fADMIZahl(1) As Double
    Friend strPtCoFarbZahl(1) As String
    Friend SayboltString(1) As String
    Friend ADMIString(1) As String
    Dim Gardnerabweichung(1) As Double
    Dim ErlaubteAbweichung(1) As Double
    Dim GardnerFehler(1) As Double
    Dim GardnerRichtung(1) As Double
    Dim ActPos As Integer = 0
    ''' <summary>
    ''' Set True by frmFarbe_Shown on its first pass, which keeps that handler's setup from running
    ''' again while the flag stays True.
    ''' </summary>
    Dim IsActivated As Boolean = False

    Dim MaxRowIndex As Integer = 0


    Dim Integrale(2) As Double

    Dim Kuerzel As String = String.Empty
    Dim pFarbe As String = String.Empty
    Dim mFarbe As String = String.Empty
    Dim TristimulusPrefix As String = String.Empty
    Dim ChromaticityPrefix As String = String.Empty
    Dim StartWL As String = String.Empty
    Dim AlterName As String = String.Empty

    Dim Intern As Boolean = False

    Dim RefIsSelected As Boolean = False
    Dim ShowSecret As Boolean = False

    Dim CuvetteIsSet As Boolean = False

    Dim CieLabRefPfad As String = String.Empty

    Dim Decimals As Integer = 0

    Dim TestIsMeasured As Boolean = False

    Dim Counter As Integer = 0

    Dim AnzahlSeiten As Integer = 1

    Dim KuevettenIndex As Integer = -99


    Dim MessungLaeuft As Boolean = False
    Dim Abbrechen As Boolean = False

    ''' <summary>
    ''' 21 outer slots, each given three booleans (indices 0 to 2) by the constructor; until then
    ''' every outer slot is Nothing.
    ''' </summary>
    Dim HeaderIsWritten(20)() As Boolean

    ''' <summary>
    ''' 60 names, indices 0 to 59; the array is allocated here, but its entries stay Nothing until
    ''' filled.
    ''' </summary>
    Dim RefFieldNames(59) As String
    Dim SavedRefDEIndex As Integer = -1

    Dim IsSaved As Boolean = True
    Dim UncheckChkDelta As Boolean = True

    Dim FlowCellCounter As Integer = 0
    Dim ListIsActive As Boolean = False


    Friend StandardMeasurement As New frmUVIS.StandardMeasurement

    Dim PM As String = "±"

    ''' <summary>
    ''' Three slots, indices 0 to 2. Neither the declaration nor the constructor creates the
    ''' StringBuilder objects, so each slot is Nothing until assigned.
    ''' </summary>
    Dim Reports(2) As StringBuilder

    Sub New()

        ' All setup sits in one Try, so an exception at any step is logged through WriteError and
        ' the constructor still returns. Fields after the failing step keep their declared state,
        ' for example a jagged array whose inner slots are still Nothing.
        Try
            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            Font16 = New Font("Arial", 16, FontStyle.Bold)
            Font16IT = New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
            Font12IT = New Font("Arial", 12, FontStyle.Bold Or FontStyle.Italic)
            Font12Normal = New Font("Arial", 12, FontStyle.Regular)
            Font12Bold = New Font("Arial", 12, FontStyle.Bold)
            Font10Bold = New Font("Arial", 10, FontStyle.Bold)
            Font10 = New Font("Arial", 10, FontStyle.Regular)
            Font9BoldItalic = New Font("Arial", 9, FontStyle.Bold Or FontStyle.Italic)
            Font9Bold = New Font("Arial", 9, FontStyle.Bold)
            Font9Normal = New Font("Arial", 10, FontStyle.Regular)
            Font8 = New Font("Arial", 8, FontStyle.Regular)

            ' Assigns a fresh instance after InitializeComponent, replacing the one created by the
            ' field initializer, which runs before the constructor body.
            StandardMeasurement = New frmUVIS.StandardMeasurement

            ' Both paths append a fixed part that begins with a backslash to Data_Path, so
            ' Data_Path is expected without a trailing separator; with one, the result has a
            ' doubled backslash.
            FavoritePath = Data_Path & "\ini\favorites.xml"
            pFarbe = "---"
            mFarbe = "---"
            ' StartWL holds the number as a string, not as an Integer.
            StartWL = "360"
            CieLabRefPfad = Data_Path & "\cielab\cielabrefs.xml"

            Dim DimCount As Integer

            ' First pass covers the two outer slots of each two-slot jagged array. Faerbung and
            ' fFaerbung get 4 doubles (0 to 3). fL, fa, fb, LStern, aStern and bStern get
            ' Trubgrenze doubles, so with Trubgrenze = 10 the last valid index is 9.
            For DimCount = 0 To 1
                ReDim Faerbung(DimCount)(3)
                ReDim fFaerbung(DimCount)(3)
                ReDim fL(DimCount)(Trubgrenze - 1)
                ReDim fa(DimCount)(Trubgrenze - 1)
                ReDim fb(DimCount)(Trubgrenze - 1)
                ReDim LStern(DimCount)(Trubgrenze - 1)
                ReDim aStern(DimCount)(Trubgrenze - 1)
                ReDim bStern(DimCount)(Trubgrenze - 1)
            Next
            ' Each of the three outer slots gets a two-element array, except for Plab, whose slots
            ' each get 14 doubles (0 to 13).
            For DimCount = 0 To 2
                ReDim RGB(DimCount)(1)
                ReDim HSB(DimCount)(1)
                ReDim HSL(DimCount)(1)
                ReDim YUV(DimCount)(1)
                ReDim DXYZ(DimCount)(1)
                ReDim dDXYZ(DimCount)(1)
                ReDim Kor(DimCount)(1)
                ReDim Ext(DimCount)(1)
                ReDim Trans(DimCount)(1)
                ReDim Plab(DimCount)(13)
            Next
            ' CMYK has four outer slots, so it needs its own loop over 0 to 3; each slot gets two
            ' doubles.
            For DimCount = 0 To 3
                ReDim CMYK(DimCount)(1)
            Next
            ' Built in two steps because ReDim sizes only one level of a jagged array. First each
            ' outer slot gets an array of two empty middle slots, then the inner loop gives each
            ' middle slot Trubgrenze doubles. Without the first step, FF(DimCount) would be
            ' Nothing and the inner ReDim would throw.
            For DimCount = 0 To 2
                ReDim FF(DimCount)(1)
                ReDim fFF(DimCount)(1)
                ReDim FFFL(DimCount)(1)
                ReDim fFFFL(DimCount)(1)
                ReDim FFDev(DimCount)(1)
                ReDim fFFDev(DimCount)(1)
                ReDim FFA(DimCount)(1)
                ReDim fFFA(DimCount)(1)
                ReDim Fn(DimCount)(1)
                ReDim fFn(DimCount)(1)
                For f As Integer = 0 To 1
                    ReDim FF(DimCount)(f)(Trubgrenze - 1)
                    ReDim fFF(DimCount)(f)(Trubgrenze - 1)
                    ReDim FFFL(DimCount)(f)(Trubgrenze - 1)
                    ReDim fFFFL(DimCount)(f)(Trubgrenze - 1)
                    ReDim FFDev(DimCount)(f)(Trubgrenze - 1)
                    ReDim fFFDev(DimCount)(f)(Trubgrenze - 1)
                    ReDim FFA(DimCount)(f)(Trubgrenze - 1)
                    ReDim fFFA(DimCount)(f)(Trubgrenze - 1)
                    ReDim Fn(DimCount)(f)(Trubgrenze - 1)
                    ReDim fFn(DimCount)(f)(Trubgrenze - 1)
                Next
            Next

            ' HeaderIsWritten has 21 outer slots, 0 to 20, and each receives three booleans that
            ' start False.
            For DimCount = 0 To 20
                ReDim HeaderIsWritten(DimCount)(2)
            Next

            ' These calls run after all ReDim loops, so they act on the arrays in their final
            ' shape; newly created arrays already hold 0, False or Nothing.
            EBC.Initialize()
            dEBC.Initialize()
            ASBC.Initialize()
            dASBC.Initialize()
            IodFarbZahl.Initialize()
            fIodFarbZahl.Initialize()
            PtCoFarbZahl.Initialize()
            dPtCoFarbZahl.Initialize()
            ADMIZahl.Initialize()
            fADMIZahl.Initialize()
            strPtCoFarbZahl.Initialize()
            SayboltString.Initialize()
            ADMIString.Initialize()
            Gardnerabweichung.Initialize()
            ErlaubteAbweichung.Initialize()
            GardnerFehler.Initialize()
            GardnerRichtung.Initialize()
            HeaderIsWritten.Initialize()
            RefFieldNames.Initialize()
            Integrale.Initialize()
            RGB.Initialize()
            HSB.Initialize()
            HSL.Initialize()
            YUV.Initialize()
            CMYK.Initialize()
            DXYZ.Initialize()
            dDXYZ.Initialize()
            Plab.Initialize()
            LStern.Initialize()
            aStern.Initialize()
            bStern.Initialize()
            MetamerieIndexIlmFL.Initialize()
            MetamerieIndexIlmA.Initialize()
            MetamerieIndexObs.Initialize()
            cStern.Initialize()
            Hab.Initialize()
            HI.Initialize()
            YI.Initialize()
            L99.Initialize()
            a99.Initialize()
            b99.Initialize()
            C99.Initialize()
            H99.Initialize()
            L99_FL11.Initialize()
            a99_FL11.Initialize()
            b99_FL11.Initialize()
            dL99.Initialize()
            da99.Initialize()
            db99.Initialize()
            dC99.Initialize()
            dH99.Initialize()

            fL.Initialize()
            fa.Initialize()
            fb.Initialize()
            fc.Initialize()
            fHab.Initialize()
            fHI.Initialize()
            fYI.Initialize()
            CIETint.Initialize()
            CIEWhite.Initialize()
            dCIETint.Initialize()
            dCIEWhite.Initialize()
            ustrich.Initialize()
            vstrich.Initialize()
            vstern.Initialize()
            ustern.Initialize()
            huv.Initialize()
            cuv.Initialize()
            Suv.Initialize()
            ColorRefValues.Initialize()
            fustrich.Initialize()
            fvstrich.Initialize()
            fvstern.Initialize()
            fustern.Initialize()
            fhuv.Initialize()
            fcuv.Initialize()
            fSuv.Initialize()
            HunterL.Initialize()
            Huntera.Initialize()
            Hunterb.Initialize()
            HunterC.Initialize()
            HunterH.Initialize()
            fHL.Initialize()
            fHa.Initialize()
            fHb.Initialize()
            fHC.Initialize()
            fHH.Initialize()
            ICUMSA.Initialize()
            fICUMSA.Initialize()
            KlettZahl1.Initialize()
            KlettZahl2.Initialize()
            GardnerFarbzahl.Initialize()
            ASTMString.Initialize()
            ASTMWert.Initialize()
            USPString.Initialize()
            USPAbstand.Initialize()
            fUSPAbstand.Initialize()
            PhEurString.Initialize()
            PhEurAbstand.Initialize()
            fPhEurAbstand.Initialize()
            Kor.Initialize()
            Ext.Initialize()
            FF.Initialize()
            fFF.Initialize()
            FFFL.Initialize()
            fFFFL.Initialize()
            FFDev.Initialize()
            fFFDev.Initialize()
            FFA.Initialize()
            fFFA.Initialize()
            Fn.Initialize()
            fFn.Initialize()

            Trans.Initialize()
            Faerbung.Initialize()
            fFaerbung.Initialize()
            strFaerbung.Initialize()
            wTemperatur.Initialize()
            pHWert.Initialize()

            dE.Initialize()
        Catch ex As Exception
            ' The caller name passed here appears in the logged message, so the log shows which
            ' method failed.
            WriteError("Sub New", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one message from the form name, the caller text and the full exception text, then
    ''' hands it to MyParent.WriteErrorM together with the exception. Any error raised while logging
    ''' is caught and dropped, so a method's own Catch block never throws back through this call.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrorMessage As String = "Form " & Me.Name & ", " & Caller & vbCrLf & e.ToString
            MyParent.WriteErrorM(ErrorMessage, e)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmFarbe_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If IsActivated = False Then
                txtProbe.Focus()
                IsActivated = True

                ' Copies the Enabled state of cmdLIS from OnlineFenster, but only when that window
                ' exists and is not disposed; otherwise cmdLIS keeps the state it already had.
                If OnlineFenster Is Nothing = False AndAlso OnlineFenster.IsDisposed = False Then

                    cmdLIS.Enabled = OnlineFenster.cmdLIS.Enabled
                End If

                ' With at least one row in ListTable, the list option is turned on and made
                ' available; with an empty table, both properties are left unchanged.
                If ListTable.Rows.Count > 0 Then
                    chkUseList.Checked = True
                    chkUseList.Enabled = True
                End If


            End If
        Catch ex As Exception
            WriteError("Sub frmFarbe_Shown", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each caption and tooltip is looked up through MyParent._lang.GetLangVal by a section and a
    ''' key. Several keys come from the sections of other forms or from General, so those entries
    ''' are shared with other windows.
    ''' </summary>
    Friend Sub Set_Text()
        Try

            Me.Text = MyParent._lang.GetLangVal("frmFarbe", "Me.Text")
            If OnlineFenster Is Nothing = False AndAlso OnlineFenster.IsDisposed = False Then
                ' The title is passed to OnlineFenster before Test_Version is appended below, so
                ' that window receives the title without the suffix.
                OnlineFenster.Parent_Title = Me.Text
            End If

            If Test_Version <> String.Empty Then
                Me.Text &= "    " & Test_Version
                ' A non-empty Test_Version also replaces the whole report text with that string
                ' and a line break, so anything already in txtReport is lost.
                txtReport.Text = Test_Version & vbCrLf
            End If

            lblProbe.Text = MyParent._lang.GetLangVal("General", "Probe")
            lblKüvettenmaterial.Text = MyParent._lang.GetLangVal("frmFarbe", "CellMaterial")
            ' Cell path lengths are fixed texts and are not translated.
            lblCal50.Text = "50 mm"
            lblCal20.Text = "20 mm"
            lblCal14.Text = "14 mm"
            lblCal40.Text = "40 mm"
            lblCal10.Text = "10 mm"
            lblCal2.Text = "2 mm"
            lblErgebnis1.Text = String.Empty
            lblErgebnis2.Text = String.Empty
            lblSelRef.Text = String.Empty
            lblKüvette.Text = MyParent._lang.GetLangVal("frmScandaten", "Label2") & ":"
            GroupBox1.Text = MyParent._lang.GetLangVal("frmFarbe", "Integration")
            GroupBox2.Text = MyParent._lang.GetLangVal("frmFarbe", "GroupBox2")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmStandard", "Ergebnis")
            BoxFarbe.Text = MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe")
            ' In flow cell mode, the group caption gets the localized flow-cell text added after a
            ' spaced dash.
            If MyParent._Color_Settings.FlowCellMode Then
                BoxFarbe.Text &= "  -  " & MyParent._lang.GetLangVal("frmRGB", "chkFlowCellMode")
            End If
            BoxSettings.Text = MyParent._lang.GetLangVal("frmUVIS", "ToolTipIcon Settings")
            GroupBox4.Text = MyParent._lang.GetLangVal("frmFarbe", "LightSource") & " / " & MyParent._lang.GetLangVal("frmFarbe", "Observer")
            GroupBox5.Text = MyParent._lang.GetLangVal("frmFarbe", "GroupBox5")

            chkNeu1.Text = MyParent._lang.GetLangVal("frmFarbe", "chkNeu")
            chkDelta.Text = MyParent._lang.GetLangVal("frmFarbe", "Delta")

            chkUseList.Text = MyParent._lang.GetLangVal("General", "UseBatchList")

            chkKuevettenkennung.Text = MyParent._lang.GetLangVal("frmScandaten", "chkKuevette")
            chkPresentReport.Text = MyParent._lang.GetLangVal("frmFarbe", "chkPresentReport")

            ' Fixed caption, not taken from the language table.
            chkLAB.Text = "CERT"

            'ToolTips
            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmBioanalytik", "ToolTipOK"))
            ToolTip1.SetToolTip(chkNeu1, MyParent._lang.GetLangVal("frmMultiWL", "chkNeu_ToolTip"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(txtProbe, MyParent._lang.GetLangVal("frmFarbe", "ToolTipProbe"))


            ToolTip1.SetToolTip(cmdSaveRef, MyParent._lang.GetLangVal("frmFarbe", "ToolTipSaveRef"))
            ToolTip1.SetToolTip(cmdCreateRef, MyParent._lang.GetLangVal("frmFarbe", "ToolTipCreateRef"))
            ToolTip1.SetToolTip(cmdDeleteRef, MyParent._lang.GetLangVal("frmFarbe", "ToolTipDeleteRef"))
            ToolTip1.SetToolTip(txtRefName, MyParent._lang.GetLangVal("frmFarbe", "ToolTipRefName"))
            ToolTip1.SetToolTip(lstRef, MyParent._lang.GetLangVal("frmFarbe", "ToolTipRefs"))
            ToolTip1.SetToolTip(cmdShowColor, MyParent._lang.GetLangVal("frmFarbe", "ToolTipcmdShowColor"))
            ToolTip1.SetToolTip(chkRGB, MyParent._lang.GetLangVal("frmFarbe", "ToolTipchkRGB"))
            ToolTip1.SetToolTip(cmdNormfarbtafel, MyParent._lang.GetLangVal("frmFarbe", "ToolTipNormTafel"))
            ToolTip1.SetToolTip(PictureBox1, MyParent._lang.GetLangVal("frmFarbe", "ToolTipNormTafel"))
            ToolTip1.SetToolTip(chkUseList, MyParent._lang.GetLangVal("General", "ToolTipUseBatchList"))

            ToolTip1.SetToolTip(cmdStop, MyParent._lang.GetLangVal("General", "ToolTipStopBatchList"))
            ToolTip1.SetToolTip(cmdDeleteFromList, MyParent._lang.GetLangVal("frmFarbe", "cmdDeleteFromList"))
            ToolTip1.SetToolTip(cmdAddToList, MyParent._lang.GetLangVal("frmFarbe", "cmdAddToList"))
            ToolTip1.SetToolTip(cmdWeiter, MyParent._lang.GetLangVal("frmFarbe", "cmdWeiter"))
            ToolTip1.SetToolTip(cmdSpektrum, MyParent._lang.GetLangVal("frmFarbe", "Spektrum"))
            ToolTip1.SetToolTip(cmdLIS, MyParent._lang.GetLangVal("frmOnline", "ToolTipcmdLIS"))

        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Weg decides whether the sample name survives: only 1 keeps txtProbe, and any other value
    ''' clears it. The reset then runs in the same order every time: previous name cleared, progress
    ''' bar hidden, controls re-enabled by Enablen, wait cursor turned off, busy flag of
    ''' MyParent._Software cleared, and focus returned to txtProbe.
    ''' </summary>
    Friend Sub SetStartCondition(ByVal Weg As Integer)
        Try
            If Weg <> 1 Then
                txtProbe.Text = String.Empty
            End If

            AlterName = String.Empty

            ProgressBar1.Visible = False

            Enablen()

            ' Application.UseWaitCursor applies to every open form, so clearing it here also
            ' clears a wait cursor set by any other window.
            Application.UseWaitCursor = False
            MyParent._Software.IsBusy = False
            txtProbe.Focus()

        Catch ex As Exception
            ' Weg is formatted with CI, so the logged value follows the culture captured when the
            ' form was created.
            WriteError("Sub SetStartCondition, Weg = " & Weg.ToString(CI), ex)
        End Try


    End Sub

End Class
