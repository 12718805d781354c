' Holds the scan window's own state and the steps that run when the window closes. A caller must
' set SetMyParent first, because closing, error reporting and that setter itself all read the
' parent frmUVIS for scans, scan settings, language strings and status labels. The write-only
' properties only store label text and font choices in fields for later drawing. On closing,
' FormBeenden asks whether to delete the stored scans and warns about unsaved ones. If closing
' goes ahead, lamp-test state and the shown Graphics are cleared and the parent's toolstrips are
' switched back, while CleanUp disposes the fonts and Graphics and resets the window's fields.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Timers
Partial Friend Class frmScan
    Inherits System.Windows.Forms.Form

#Region "Designer"
    Public WithEvents txtSampleName As System.Windows.Forms.TextBox
    Public WithEvents cmdAddPLus As System.Windows.Forms.Button
    Public WithEvents cmdAddMinus As System.Windows.Forms.Button
    Public WithEvents cmdKinetik As System.Windows.Forms.Button
    Public WithEvents cmdLabel As System.Windows.Forms.Button
    Public WithEvents cmdPeakAnalyse As System.Windows.Forms.Button
    Public WithEvents cmdNeuScannen As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ScanContextMenu As System.Windows.Forms.ContextMenuStrip
    Public WithEvents toolmnExtinktion As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents toolmnTransmission As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents toolmnGRFadenkreuz As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents toolmnKLFadenkreuz As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents toolmnZeiger As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents toolmnEinstellungen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents toolmnBeschriften As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents chkNM As System.Windows.Forms.CheckBox
    Public WithEvents chkThickLine As System.Windows.Forms.CheckBox
    Public WithEvents lblFarbe As System.Windows.Forms.Label
    Public WithEvents cmdFarbe As System.Windows.Forms.Button
    Public WithEvents txtWL As System.Windows.Forms.TextBox
    Public WithEvents cmdCopyText As System.Windows.Forms.Button
    Public WithEvents trcResolutionFactor As System.Windows.Forms.TrackBar
    Public WithEvents Label7 As System.Windows.Forms.Label
#End Region

#Region "Variablen"

    Friend _ScanKinetic As Boolean = False
    Private _FontsAreSet As Boolean = False

    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture 'Variable um mit "." zu runden

    ''' <summary>
    ''' Nothing for an Integer is 0, so this starts as a 0 by 0 size.
    ''' </summary>
    Private RSize As New Size(Nothing, Nothing)
    Private Rect As New Rectangle
    Private Result As New frmUVIS.ScanLabel

    ''' <summary>
    ''' Stays -99 until SetMyParent copies the parent's PresentScan into it.
    ''' </summary>
    Private prscan As Integer = -99

    Private IsVergleich As Boolean = False
    ''' <summary>
    ''' Starts True and is read and written only through the Blocked property here.
    ''' </summary>
    Private IsBlocked As Boolean = True

    Private Stützpunkt As Integer = -1
    Private MouseIndex As Integer = 0
    Private KorX As Integer = 0
    Private KorY As Integer = 0
    Private NullPunkt As Integer = 0
    Private AlterTitel As String = String.Empty
    Private Teil1 As String = String.Empty
    Private Teil2 As String = String.Empty
    Private Teil3 As String = String.Empty
    Private ScanLabelText As String = String.Empty
    ''' <summary>
    ''' Default suffix only: SetMyParent replaces it with a space plus the language string under
    ''' frmStatistik/Spalte2, so after the parent is set it no longer reads " Ext.".
    ''' </summary>
    Private lExt As String = " Ext."

    Private ScanLabelFontName As String = String.Empty


#End Region

#Region "Properties"
    Friend Property Blocked() As Boolean
        Get
            Return IsBlocked
        End Get
        Set(ByVal value As Boolean)
            IsBlocked = value
        End Set
    End Property

    ''' <summary>
    ''' This and the F_ properties below only store the value in a field; setting them does not
    ''' redraw anything.
    ''' </summary>
    Friend WriteOnly Property Label_Text() As String
        Set(ByVal Value As String)
            ScanLabelText = Value
        End Set
    End Property

    Friend WriteOnly Property F_Name() As String
        Set(ByVal Value As String)
            ScanLabelFontName = Value
        End Set
    End Property

    Friend WriteOnly Property F_Size() As Single
        Set(ByVal Value As Single)
            ScanLabelSize = Value
        End Set
    End Property

    Friend WriteOnly Property F_Vertical() As Boolean
        Set(ByVal Value As Boolean)
            ScanLabelIsVertical = Value
        End Set
    End Property

    Friend WriteOnly Property F_Deleted() As Boolean
        Set(ByVal Value As Boolean)
            ScanLabelDeleted = Value
        End Set
    End Property

    Friend WriteOnly Property F_Style() As Integer
        Set(ByVal Value As Integer)
            ScanLabelStyle = FontStyle.Regular
            ' Codes 0 to 5 map to one style each, and 5 combines Bold with Italic; any other code,
            ' for example -1 or 7, falls back to Regular.
            Select Case Value
                Case 0
                    ScanLabelStyle = FontStyle.Regular
                Case 1
                    ScanLabelStyle = FontStyle.Bold
                Case 2
                    ScanLabelStyle = FontStyle.Italic
                Case 3
                    ScanLabelStyle = FontStyle.Underline
                Case 4
                    ScanLabelStyle = FontStyle.Strikeout
                Case 5
                    ScanLabelStyle = FontStyle.Bold Or _
                                        FontStyle.Italic
                Case Else
                    ScanLabelStyle = FontStyle.Regular
            End Select

        End Set
    End Property
    Friend WriteOnly Property F_Color() As Color
        Set(ByVal Value As Color)
            ScanLabelColor = Value
        End Set
    End Property


#End Region

#Region "OnClosing"
    Private Sub frmScan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If FormBeenden(sender, e) Then
                ' Closing is allowed only when FormBeenden returns True, which it also does after
                ' an exception inside it.
                e.Cancel = False
                MyParent._Messungen.LetzterLampentest = -99
                ' The shown image goes with this window, so its Graphics must not outlive it.
                If MyParent._PDraw.btGR IsNot Nothing Then MyParent._PDraw.btGR.Dispose() : MyParent._PDraw.btGR = Nothing
                ' Beendet and the lamp-test flag are set only while the form object has not been
                ' disposed yet.
                If Not Me.IsDisposed Then
                    Beendet = True
                    MyParent._Geraet.IstLampentest = False
                End If
            Else
                ' Cancelling keeps the window open and returns before the second block, so the
                ' scan toolstrip stays visible.
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            WriteError("Sub frmScan_FormClosing", ex)

        End Try
        ' Runs in its own Try, so an exception in the first block still lets the parent swap its
        ' toolstrips back; the separate caller tag tells the two error sources apart in the log.
        Try
            MyParent.Hide_Scan_ToolStrip()
            MyParent.Show_Other_ToolStrip()
        Catch ex As Exception
            WriteError("Sub frmScan_FormClosing II", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the window may close; only declining the unsaved-scans warning returns
    ''' False.
    ''' </summary>
    Private Function FormBeenden(ByVal sender As System.Object, ByVal e As System.EventArgs) As Boolean
        Dim fertig As Boolean = True
        Dim temp As String = String.Empty

        Dim result As Integer = 0
        Try
            ' A zoomed view (Zoom_Level above 0) is undone first, through the same handler as the
            ' zoom-out button.
            If MyParent._Scan_Settings.Zoom_Level > 0 Then cmdAusZoomen_Click(sender, e)
            ' With no scans stored, no dialog appears and the result stays True.
            If MyParent.Get_Scans_Length > 0 Then
                temp = MyParent._lang.GetLangVal("frmScan", "formClosing")
                result = MessageBox.Show(temp, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                ' Answering No here keeps all scans and still lets the window close; only the
                ' second dialog can block closing.
                If result = DialogResult.Yes Then
                    temp = String.Empty
                    Dim all_saved As Boolean = True
                    Dim I As Integer
                    ' Each scan that is neither saved nor a lamp line adds one warning line naming
                    ' its index; for example, unsaved scans 0 and 2 give two lines, one with 0 and
                    ' one with 2.
                    For I = 0 To MyParent._Scans.GetUpperBound(0)
                        'Prüfen, ob alle Spektren abgespeichert wurden
                        If Not MyParent._Scans(I).IsSaved And Not MyParent._Scans(I).IsLampLine Then
                            temp += MyParent._lang.GetLangVal("frmUVIS", "Finalize Warnung 1") + " " + I.ToString(CI) + " " + MyParent._lang.GetLangVal("frmUVIS", "Finalize Warnung 2") + ControlChars.NewLine
                            all_saved = False
                        End If
                    Next I
                    ' Lamp lines never count as unsaved, so a set of saved scans plus lamp lines
                    ' closes without this second warning.
                    If (all_saved = False) Then
                        temp += ControlChars.NewLine
                        temp += MyParent._lang.GetLangVal("frmUVIS", "MessageBox Close2")
                        result = MessageBox.Show(temp, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        ' Returns False at once, so the scans are not deleted, the status labels
                        ' below are not reset, and the close handler cancels the close.
                        If result = DialogResult.No Then
                            fertig = False
                            Return fertig
                        End If
                    End If
                    ' IsSystem is True only for the duration of the parent's delete-all handler
                    ' and is reset right after it returns normally.
                    MyParent._Software.IsSystem = True
                    MyParent.mnAlleScansLoeschen_Click(sender, e)
                    MyParent._Software.IsSystem = False

                    ' After deletion, scaling and scan flags return to their starting state:
                    ' automatic X and Y scaling, the next scan treated as new, and no zoom image.
                    MyParent._Scan_Settings.Automatic_Scale_X = True
                    MyParent._Scan_Settings.Automatic_Scale_Y = True

                    MyParent._Scan_Settings.Is_New_Scan = True
                    MyParent._Scan_Settings.Is_Zoom_Image = False
                End If
            End If
            ' Reached whether scans were deleted, kept or absent, but skipped on the early return
            ' above.
            MyParent.ToolStripStatusLabel4.Text = "0 Byte"
        Catch ex As Exception
            WriteError("Function FormBeenden", ex)
        End Try
        ' An exception inside the Try leaves fertig True, so an error never blocks closing.
        If fertig Then MyParent.ToolStripStatusLabel12.Text = "F = 1"

        Return fertig
    End Function
#End Region

#Region "Dispose"
    ''' <summary>
    ''' Disposes the Graphics and the small font created in New, then drops references and resets
    ''' fields; assigning Nothing to a Boolean, Integer or structure sets it to its default value
    ''' (False, 0 or an empty structure).
    ''' </summary>
    Private Sub CleanUp()
        Try
            If grO IsNot Nothing Then
                grO.Dispose()
                grO = Nothing
            End If

            If klfont IsNot Nothing Then
                klfont.Dispose()
                klfont = Nothing
            End If

            Result = Nothing
            Kinetikfenster = Nothing
            Methodenfenster = Nothing

            RSize = Nothing
            Rect = Nothing
            ptsStart = Nothing

            MousePoint = Nothing
            P1 = Nothing
            P2 = Nothing

            f1 = Nothing
            f2 = Nothing

            pred = Nothing

            ScanLabelColor = Nothing

            ScanLabelSize = Nothing

            ScanLabelStyle = Nothing

            ScanLabelIsVertical = Nothing

            ScanLabelDeleted = Nothing


            IsVergleich = Nothing
            AutoX = Nothing
            AutoY = Nothing
            IsNullLinie = Nothing
            IsBlocked = Nothing
            IsInLabelMode = Nothing
            LabelIsHit = Nothing
            IsSinglePeak = Nothing
            Beendet = Nothing
            IsScroll = Nothing
            Me.IsActivated = Nothing
            _ScanKinetic = Nothing
            _FontsAreSet = Nothing

            Stützpunkt = Nothing
            MouseIndex = Nothing
            KorY = Nothing
            NullPunkt = Nothing
            Zeitpunkt = Nothing
            AnzeigeZeit = Nothing
            prscan = Nothing
            MouseA1 = Nothing
            MouseA2 = Nothing
            MouseClickY = Nothing
            MouseDifX = Nothing
            MouseDify = Nothing
            IntervalX = Nothing
            IntervalY = Nothing
            xs = Nothing
            ys = Nothing
            xe = Nothing
            ye = Nothing
            W = Nothing
            MouseB = Nothing
            MouseF = Nothing

            ' Strings are first set to empty and then to Nothing, so they end up as Nothing.
            AlterTitel = String.Empty
            Teil1 = String.Empty
            Teil2 = String.Empty
            Teil3 = String.Empty
            ScanLabelText = String.Empty
            ScanLabelFontName = String.Empty
            lExt = String.Empty

            AlterTitel = Nothing
            Teil1 = Nothing
            Teil2 = Nothing
            Teil3 = Nothing
            ScanLabelText = Nothing
            ScanLabelFontName = Nothing
            lExt = Nothing
            ' With MyParent cleared, any later WriteError call fails on the parent and ends in its
            ' own empty Catch.
            MyParent = Nothing
            CI = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overloads Form.Dispose() and runs Dispose(True), which calls CleanUp. Any exception is
    ''' swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch
        End Try
    End Sub
#End Region

#Region "New, SetMyParent"
    ''' <summary>
    ''' klfont (Arial, 7 point) is created here and released in CleanUp; pred is bound to
    ''' Is_In_Range so the range test can be passed around as a delegate.
    ''' </summary>
    Friend Sub New()
        Try
            InitializeComponent()
            klfont = New Font("ARIAL", 7)
            pred = AddressOf Is_In_Range
            IsActivated = False
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Besides storing the parent, the setter takes snapshots of the present scan index and the
    ''' automatic X and Y scale flags, so later changes in the parent reach prscan, AutoX and AutoY
    ''' only when the property is set again. A Nothing value fails on the first member access, and
    ''' this setter has no Catch.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
            prscan = MyParent._Scan_Values.PresentScan
            AutoX = MyParent._Scan_Settings.Automatic_Scale_X
            AutoY = MyParent._Scan_Settings.Automatic_Scale_Y
            lExt = " " + MyParent._lang.GetLangVal("frmStatistik", "Spalte2")
        End Set
    End Property
#End Region

#Region "Fehlerbehandlung"
    ''' <summary>
    ''' Builds one message from the form name, the caller tag and the full exception text, then
    ''' hands it with the exception to the parent's error writer; any failure here, including a
    ''' missing parent, is dropped, so reporting an error never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim s As String = "Form " & Me.Name & ", " & Caller & ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(s, e)
        Catch Exp As Exception

        End Try
    End Sub
#End Region
End Class
