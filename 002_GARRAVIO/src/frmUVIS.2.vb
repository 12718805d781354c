' Scan-processing and helper routines of the main form: building a simulated test curve,
' sharpening a scan by subtracting a scaled CreateAbleitung result and re-weighting it later,
' smoothing measured points, formatting uncertainties by their first significant digit, picking
' original data files, trimming logs, encrypting ini files and choosing the XML encoding for the
' culture. EnhanceResolution fills the shared EnhancementData array, appends a scan flagged
' IsEnhanced and records its source in _EnhanceSourceScan. RedrawEnhanceResolution relies on all
' three, so it only does useful work after EnhanceResolution. Glaetten reads EPoint of the present
' scan and writes GPoint and TGPoint. AusOriginal2 calls OpenOriginalFile, which hands the path to
' _Original_Writer and waits for the software to be idle before the converted text is read.
Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms
Imports System.Text
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Xml.XPath
Imports System.Globalization

Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Declarations ********************************************************** "

    ' Index of the scan that the last resolution enhancement was computed from (-1 = none)
    Private _EnhanceSourceScan As Integer = -1

#End Region

#Region " *** declarations clsUVIS_Scans ******************************************** "

#End Region

#Region " *** declarations clsUVIS_Tools *** "

    ' Reinigung

#End Region

#Region " *** clsUVIS_Scans *********************************************************** "

    ''' <summary>
    ''' Replaces both ByRef arrays with 401 points (indices 0 to 400): wavelengths 360.0 to 400.0 in
    ''' 0.1 steps, and a straight line whose slope depends on peakheight.
    ''' </summary>
    Friend Sub SimulateScanAbl(ByRef w1() As Double, ByRef w2() As Double) 'V7.0.0

        Try

            ' Taken from the drawing object's current maximum, so the simulated values scale with
            ' what is displayed.
            Dim peakheight As Double = _PDraw.Maximum_Y_Value ' maximale Peakhöhe ist Parameter für Peakfunktion

            ReDim w1(400)
            ReDim w2(400)

            For xy As Integer = 0 To 400

                ' Inputwellenlänge
                w1(xy) = (360 + 0.1 * xy)

                ' This is the slope of −(w − 380)²/200 × peakheight. Example: at 360 it is 40/200
                ' = 0.2 × peakheight, at 380 it is 0 and at 400 it is −0.2 × peakheight.
                w2(xy) = ((-2 * (w1(xy) - 380)) / (200)) * peakheight

                ' runden auf 3 Stellen nach dem Komma (Entsprechung zu KnickPlatz-System)
                w2(xy) = Math.Round(w2(xy), 3)

            Next

        Catch myException As Exception
            ' On an exception the arrays keep whatever was written so far, and the error is only
            ' logged.
            WriteError("lsUVIS_Scans, Sub SimulateScan", myException)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a sharpened copy of scan prScan and appends it as a new scan, leaving the source scan
    ''' unchanged. The smoothing checkbox selects GPoint or EPoint as input. RedrawEnhanceResolution
    ''' later reads the same field by the same checkbox.
    ''' </summary>
    Friend Sub EnhanceResolution(ByVal prScan As Integer)

        Try

            ' Fixed at 2 for the first pass; later weights come in through
            ' RedrawEnhanceResolution's myFactor.
            Dim Factor As Double = 2                    ' Faktor für Schwächung der Ableitung (kann vom Benutzer entsprechend variiert werden)

            Dim y1() As Double = Nothing

            ' OriginalDaten glätten und an Knickplatz-Werte anpassen (wird in tmpData gespeichert, um Smart Clean Tool anzupassen)
            If _Scan_Fenster.chkGlaetten.Checked = True Then
                ' CreateAbleitung is applied twice: first from the source points into y1, then
                ' from y1 into the shared EnhancementData, which stays in place for later redraws.
                CreateAbleitung(y1, _Scans(prScan).GPoint)
            Else
                CreateAbleitung(y1, _Scans(prScan).EPoint)
            End If

            ' Ableitung der geglätteten bzw. gerundeten Daten
            CreateAbleitung(EnhancementData, y1)

            ' Ableitung wird von den geglätteten bzw. gerundeten Daten abgezogen, um eine Schärfung des Bildes zu erreichen

            If _Scan_Fenster.chkGlaetten.Checked = True Then

                ' y1's upper bound from CreateAbleitung sets the range, so the source points and
                ' EnhancementData must have at least that many elements. Example: GPoint 0.500,
                ' EnhancementData 0.100, Factor 2 gives 0.300.
                For i As Integer = 0 To y1.GetUpperBound(0)

                    y1(i) = _Scans(prScan).GPoint(i) - Factor * EnhancementData(i)

                    y1(i) = Math.Round(y1(i), 3)

                Next

            Else
                For i As Integer = 0 To y1.GetUpperBound(0)

                    y1(i) = _Scans(prScan).EPoint(i) - Factor * EnhancementData(i)

                    y1(i) = Math.Round(y1(i), 3)

                Next

            End If


            ' The hash covers the x values and the sharpened y values and is passed to CreateScan
            ' with them.
            Dim myShaHash As String = CreateHash(_Scans(prScan).XPoint, y1)
            Dim newFarbe As System.Drawing.Color = System.Drawing.Color.DeepPink

            ' The title numbers the source one-based: prScan 0 shows as "Scan(1)". The new scan
            ' also takes the source's detector name and a fixed DeepPink colour.
            CreateScan(_Scans(prScan).XPoint, y1, "Resolution Enhancement", _
            "Resolution Enhancement Scan(" & (prScan + 1).ToString(CI) & ")", myShaHash, -99, _Scans(prScan).DetectorName, True, newFarbe)

            ' CreateScan appends, so the new scan is taken as the last entry.
            ' RedrawEnhanceResolution later reads its source from the entry kept here.
            _EnhanceSourceScan = prScan
            ' prScan is ByVal, so reassigning it only affects this method. It must come after the
            ' _EnhanceSourceScan assignment, or the source index would be lost.
            prScan = _Scans.GetUpperBound(0)
            ' RedrawEnhanceResolution finds this scan by this flag when it is called without an
            ' index.
            _Scans(prScan).IsEnhanced = True

            DrawScan(1, -99)

            ' The factor controls are enabled only once EnhancementData exists.
            ' RedrawEnhanceResolution disables them again when it finds no enhanced scan.
            _Scan_Fenster.trcResolutionFactor.Enabled = True                    'V 5.1.0 Enable factor trackbar
            _Scan_Fenster.Label7.Enabled = True

        Catch myException As Exception
            WriteError("lsUVIS_Scans, Sub EnhanceResolution", myException)
        End Try

    End Sub

    ''' <summary>
    ''' Recomputes the enhanced scan's points in place with a new factor and redraws. Returns the
    ''' scan index used, or 0 when no enhanced scan is found or an exception occurs.
    ''' </summary>
    Friend Function RedrawEnhanceResolution(ByVal myFactor As Double, ByVal prscan As Integer) As Integer
        ' wird aufgerufen, wenn MouseWheel-Event im Scan-Fenster ausgelöst wurde

        Try

            ' An index below 1 means search: the first scan flagged IsEnhanced is taken. A found
            ' index of 0 still counts as none in the next check, since 0 is also the not-found
            ' value.
            If prscan < 1 Then
                For q As Integer = 0 To _Scans.GetUpperBound(0)
                    If _Scans(q).IsEnhanced = True Then
                        prscan = q
                        Exit For
                    End If
                Next
            End If

            If prscan < 1 Then
                _Scan_Fenster.trcResolutionFactor.Enabled = False           'V 5.1.0 Disable factor trackbar
                _Scan_Fenster.Label7.Enabled = False
                Return 0
            End If

            ' The source is the scan recorded by EnhanceResolution. If none was recorded (−1), the
            ' scan just before the enhanced one is used. Example: enhanced scan 4 with no record
            ' reads from scan 3.
            Dim srcScan As Integer = If(_EnhanceSourceScan >= 0, _EnhanceSourceScan, prscan - 1)

            If _Scan_Fenster.chkGlaetten.Checked = True Then

                ' The loop runs over EnhancementData, so both point arrays must be at least that
                ' long. Example: myFactor 3, source 0.500 and EnhancementData 0.100 give 0.200,
                ' whatever factor was used before.
                For i As Integer = 0 To EnhancementData.GetUpperBound(0)

                    ' Each point is recomputed from the source scan rather than from the current
                    ' value, so repeated wheel events do not accumulate.
                    _Scans(prscan).GPoint(i) = _Scans(srcScan).GPoint(i) - myFactor * EnhancementData(i)
                    _Scans(prscan).GPoint(i) = Math.Round(_Scans(prscan).GPoint(i), 3)

                Next

            Else

                ' EnhancementData was derived from the field chosen by the checkbox at
                ' EnhanceResolution time. If the checkbox changed since then, this loop rewrites
                ' the other field against that data.
                For i As Integer = 0 To EnhancementData.GetUpperBound(0)

                    _Scans(prscan).EPoint(i) = _Scans(srcScan).EPoint(i) - myFactor * EnhancementData(i)
                    _Scans(prscan).EPoint(i) = Math.Round(_Scans(prscan).EPoint(i), 3)

                Next

            End If

            DrawScan(1, -99)

            Return prscan

        Catch myException As Exception
            WriteError("lsUVIS_Scans, Sub RedrawEnhanceResolution", myException)
        End Try

        ' Reached only after an exception that WriteError has already logged.
        Return 0

    End Function

    ''' <summary>
    ''' Formats an uncertainty as "(±value)", rounded up to one significant digit, and stores the
    ''' decimals used in _Messungen.FehlerStellen. The sign is dropped. NaN and 0 both give "(0)"
    ''' but set 0 and 3 decimals respectively.
    ''' </summary>
    Friend Function GetError(ByVal I As Double) As String
        ' legt abhängig von der Signifikanz den Fehler fest

        Try

            If Double.IsNaN(I) = True Then
                _Messungen.FehlerStellen = 0
                Return "(0)"
            End If

            If I < 0 Then
                I = -1 * I
            End If

            If I = 0 Then
                ' Signifikanz: 3 Stellen nach dem Komma
                _Messungen.FehlerStellen = 3
                Return "(0)"
            End If

            If I = 1 Then
                _Messungen.FehlerStellen = 1
                Return "(±" + I.ToString(CI).Trim & ")"
            End If

            ' Values above 1 become whole numbers; adding 0.4 rounds up any fraction of about 0.1
            ' or more. Math.Round uses banker's rounding at exact halves. Example: 2.3 → 2.7 → 3,
            ' while 2.05 → 2.45 → 2.
            If I > 1 Then
                I = Math.Round(I + 0.4, 0)
                _Messungen.FehlerStellen = 1
                Return "(±" + I.ToString(CI).Trim & ")"
            End If

            ' For 0 < I < 1 the format gives 4 to 10 decimals, and the loop finds the position of
            ' the first significant digit by skipping '0', '.' and ','. Example: 0.0234 gives
            ' "0.0234", with its first digit at position 3.
            Dim s As String = I.ToString("0.0000######", CI).Trim
            Dim myChar As String = String.Empty
            Dim tmp As Integer = -99

            For pos As Integer = 0 To s.Length - 1

                myChar = s.Substring(pos, 1)

                If myChar <> "." And myChar <> "0" And myChar <> "," Then
                    tmp = pos
                    Exit For
                End If

            Next

            ' Subtracting 1 for the leading "0." turns the position into that digit's decimal
            ' place: 3 → 2 for 0.0234. If no significant digit fits in 10 decimals, tmp stays −99
            ' and is clamped to 0.
            tmp -= 1

            If tmp < 0 Then tmp = 0

            _Messungen.FehlerStellen = tmp

            ' x is the leading significant digit, and minus adds 4 units of the next place so that
            ' rounding goes up. Example: 0.0234 gives x = 2, minus = 0.004 and Math.Round(0.0274,
            ' 2) = 0.03.
            Dim x As Double = I * (10 ^ tmp)
            x = Int(x)
            Dim minus As Double = 4 / 10 ^ (tmp + 1)

            ' A leading 9 rounds up into the next place, so one decimal fewer is used: 0.092 gives
            ' Math.Round(0.096, 1) = 0.1. FehlerStellen was set before this step and keeps 2.
            If x = 9 Then
                tmp -= 1
            End If

            I = Math.Round(I + minus, tmp)

            Return "(±" & I.ToString(CI).Trim & ")"

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Function GetError, I = " & I.ToString(CI), myException)
            Return "(ERR)"
        End Try

    End Function

    ''' <summary>
    ''' Gaussian weight for offset Z and width W, scaled by 10; Glaetten divides its sum by 10
    ''' again. The weight is largest at Z = 0 and falls with exp(−Z²/(2W²)). If an exception occurs,
    ''' W itself is returned.
    ''' </summary>
    Private Function GAUSS(ByVal Z As Integer, ByVal W As Double) As Double
        ' Glättung eines Frequenzbereiches
        ' Z = Anzahl der Messwerte vom aktuellen Messwert
        ' W = gewünschte Glättung

        Try

            Return 10 * (1 / (W * PI3) * Math.Exp(-(Z ^ 2 / (2 * W ^ 2))))

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Function GAUSS, Z = " & Z.ToString(CI) & ", W = " & W.ToString(CI), myException)
            Return W
        End Try

    End Function

    ''' <summary>
    ''' Smooths the present scan's EPoint into GPoint in zones whose windows grow toward the middle
    ''' and shrink at both ends, then derives TGPoint. GPoint's upper bound sets the range. The head
    ''' zone reads EPoint(0) to EPoint(15), so shorter scans raise an exception that is only logged.
    ''' </summary>
    Private Sub Glaetten()

        Try

            Dim ItemCount As Integer        'UBOUND(Scans)
            Dim n As Double                 'Wert
            Dim f As Double

            With _Scans(_Scan_Values.PresentScan)

                n = 0
                ItemCount = .GPoint.GetUpperBound(0) 'UBOUND(Scans)


                ' Punkte 1 bis 2 glätten: Mittelung
                n += .EPoint(0)         '1
                n += 0.5 * .EPoint(1)     '0.5
                ' Each weighted sum is divided by the sum of its weights (1.5 here, 2 for the next
                ' two points), so a constant signal stays unchanged.
                .GPoint(0) = Math.Round(n / 1.5, 3)

                n = 0.5 * .EPoint(0)          '0.5
                n += .EPoint(1)               '1
                n += 0.5 * .EPoint(2)         '0.5
                .GPoint(1) = Math.Round(n / 2, 3)

                n = 0.5 * .EPoint(1)          '0.5
                n += .EPoint(2)               '1
                n += 0.5 * .EPoint(3)         '0.5
                .GPoint(2) = Math.Round(n / 2, 3)

                ' die nächsten 10 Punkte glätten: quadratische Mittelung
                For i As Integer = 3 To 12
                    ' Triangular weights 0.25, 0.5, 0.75, 1, 0.75, 0.5, 0.25 add up to 4, hence n
                    ' / 4. Example: seven inputs of 0.8 give 3.2 / 4 = 0.8.
                    n = 0.25 * .EPoint(i - 3)    '0.25
                    n += 0.5 * .EPoint(i - 2)    '0.5
                    n += 0.75 * .EPoint(i - 1)    '0.75
                    n += .EPoint(i)                   '1
                    n += 0.75 * .EPoint(i + 1)    '0.75
                    n += 0.5 * .EPoint(i + 2)    '0.5
                    n += 0.25 * .EPoint(i + 3)    '0.25
                    .GPoint(i) = Math.Round(n / 4, 3)
                Next i

                '======================================================================================================

                ' die nächsten Punkte glätten: GAUSS'sche Mittelung
                For myIndex As Integer = Mitteln To ItemCount - Mitteln
                    ' Gaussian window of ±Mitteln points, with the scan's Smooth_Factor as width.
                    ' The weights are not divided by their own sum, only by the 10 built into
                    ' GAUSS. The loop starts at index Mitteln, so it overwrites part of the
                    ' quadratic zone when Mitteln is 12 or less.
                    f = 0
                    For i As Integer = -Mitteln To Mitteln '        -Mitteln bis +Mitteln für die Glättung
                        f += GAUSS(i, .Smooth_Factor) * .EPoint(myIndex + i)
                    Next
                    .GPoint(myIndex) = Math.Round(f / 10, 3)
                Next myIndex

                ' die vorletzten 10 Punkte glätten: quadratische Mittelung
                For k As Integer = ItemCount - Mitteln + 1 To ItemCount - 3

                    ' The tail zone begins right after the Gaussian zone's last index (ItemCount −
                    ' Mitteln). It stops three points before the end so that k + 3 stays in range.
                    n = 0.25 * .EPoint(k - 3)    '0.25
                    n += 0.5 * .EPoint(k - 2)    '0.5
                    n += 0.75 * .EPoint(k - 1)    '0.75
                    n += .EPoint(k)                   '1
                    n += 0.75 * .EPoint(k + 1)    '0.75
                    n += 0.5 * .EPoint(k + 2)    '0.5
                    n += 0.25 * .EPoint(k + 3)    '0.25
                    .GPoint(k) = Math.Round(n / 4, 3)

                Next k

                ' Punkte am Ende glätten
                n = 0.5 * .EPoint(ItemCount - 3)   '0.5
                ' The last three points mirror the first three: 0.5/1/0.5 divided by 2 twice, then
                ' 1/0.5 divided by 1.5.
                n += .EPoint(ItemCount - 2)        '1
                n += 0.5 * .EPoint(ItemCount - 1)  '0.5
                .GPoint(ItemCount - 2) = Math.Round(n / 2, 3)

                n = 0.5 * .EPoint(ItemCount - 2)   '0.5
                n += .EPoint(ItemCount - 1)        '1
                n += 0.5 * .EPoint(ItemCount)      '0.5
                .GPoint(ItemCount - 1) = Math.Round(n / 2, 3)

                n = .EPoint(ItemCount)              '1
                n += 0.5 * .EPoint(ItemCount - 1)  '0.5
                .GPoint(ItemCount) = Math.Round(n / 1.5, 3)

                f = 0
                For j As Integer = 0 To .GPoint.GetUpperBound(0)
                    ' TGPoint is 100 / 10^GPoint, computed from the already rounded values: 0
                    ' gives 100, 1 gives 10 and 2 gives 1.
                    f = 10 ^ .GPoint(j)
                    f = 100 / f
                    .TGPoint(j) = Math.Round(f, 3)
                Next

            End With

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Sub Glaetten", myException)
        End Try

    End Sub

    Friend Sub ScaleImage(ByRef grfx As Graphics, ByRef img As System.Drawing.Image, ByVal rect As System.Drawing.Rectangle)

        Dim imageSize As SizeF = Nothing

        Try

            ' Size in pixels (a new Bitmap has resolution 0 under Mono), scaled so the width
            ' equals rect.Width while keeping the aspect ratio. The height is not limited to
            ' rect.Height. Example: 600 × 300 px with rect.Width 400 is drawn 400 × 200.
            imageSize = New SizeF(img.Width, img.Height)

            ' Integer divided by Single is Single division, so a zero-width image gives an
            ' infinite factor instead of a DivideByZeroException.
            Dim percentage As Single = rect.Width / imageSize.Width
            imageSize.Width = imageSize.Width * percentage
            imageSize.Height = imageSize.Height * percentage

            ' Draw the image.
            grfx.DrawImage(img, _
                rect.X, rect.Y, _
                imageSize.Width, _
                imageSize.Height)

            grfx.DrawImage(img, rect.X, rect.Y, _
              imageSize.Width, imageSize.Height)

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Sub ScaleImage", myException)
        Finally
            imageSize = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' On failure the whole content string goes into the error log entry, however long it is.
    ''' </summary>
    Friend Sub SaveOriginal(ByVal Inhalt As String, ByVal type As Integer)
        ' speichert Originaldaten im Klassenobjekt

        Try

            _Original_Writer.OriginalType = type
            _Original_Writer.SetOriginalString = Inhalt

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Sub SaveOriginal, Inhalt = " + Inhalt + ", type = " + type.ToString(CI), myException)
        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick an original data file and returns its path. Returns an empty string when
    ''' cancelled, missing or rejected by name. The dialog's own path and file checks are off, so
    ''' existence is tested afterwards with File.Exists.
    ''' </summary>
    Private Function OpenOriginalFile(ByVal Source As Integer, ByVal Filter As String) As String

        Dim myFile As String = String.Empty

        Try

            Using myOpener As New OpenFileDialog

                myOpener.FileName = String.Empty
                myOpener.CheckPathExists = False
                myOpener.AddExtension = False
                myOpener.CheckFileExists = False
                myOpener.ValidateNames = True
                myOpener.Title = _lang.GetLangVal("frmUVIS", "SaveFileDialog Original Open")

                ' The Filter text is placed inside wildcards for both extensions: Filter "ABC"
                ' shows "*ABC*.nc; *ABC*.cdf".
                myOpener.Filter = "Original (*.nc)|*" & Filter & "*.nc; *" & Filter & "*.cdf"

                myOpener.InitialDirectory = OriginalOpenPfad
                myOpener.FilterIndex = 0

                Dim myResult As DialogResult = myOpener.ShowDialog()

                If myResult = DialogResult.Cancel Or myResult = DialogResult.Abort Then
                    Return String.Empty
                End If

                myFile = myOpener.FileName

            End Using

            If File.Exists(myFile) = False Then
                MessageBox.Show(_lang.GetLangVal("frmUVIS", "NoSuchFile"), _lang.GetLangVal("General", "MessageBox Fehler"),
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return String.Empty
            End If

            ' For Source > 0 the full path must contain "export", "online" or "offline", compared
            ' ordinally and so case-sensitively. AusOriginal2 always passes 1.
            If Source > 0 Then
                If myFile.IndexOf("export", StringComparison.Ordinal) = -1 And myFile.IndexOf("online", StringComparison.Ordinal) = -1 And myFile.IndexOf("offline", StringComparison.Ordinal) = -1 Then
                    MessageBox.Show(_lang.GetLangVal("frmUVIS", "WrongOriginal"), _lang.GetLangVal("General", "MessageBox Fehler"),
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return String.Empty
                End If
            End If

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Function OpenOriginalFile, Source = " & Source.ToString(CI) & ", Filter = " & Filter, myException)
        End Try

        ' Reached on success or after a logged exception. The early Returns above leave
        ' _Original_Writer's path unchanged, but after an exception myFile may be empty or
        ' unchecked.
        _Original_Writer.SetFilePath = myFile

        ' 20080721 - Das Laden kann ranzig lange dauern, deshalb hier noch mal init-Magic, v.a., für FTP erforderlich
        While _Software.IsBusy = True
            ' DoEvents keeps the form processing messages while it waits, so other UI events can
            ' run before this returns. Callers read _Original_Writer's results only after the loop
            ' ends.
            Application.DoEvents()
        End While

        Return myFile

    End Function

    Private Sub CheckLogFileLength(ByVal Pfad As String)
        ' prüft die Länge einer ausgewählten Log-Datei

        Dim tmp1 As String = String.Empty                   ' enthaltene Daten
        Dim tmp2 As Integer = 0                             ' Anzahl Bytes

        ' 20080221 Speicherplatz kritisch: es ist hier noch ein anderer Verursacher am Werk, der viel mehr als 1000 Zeilen in die Log
        ' pumpt. 

        'V.7.0.0
        Try
            If File.Exists(Pfad) = True Then

                tmp1 = _Writer.ReadText(Pfad, FileMode.Open, Encoding.GetEncoding("windows-1252"))

                ' The text is read as windows-1252, a single-byte code page, so the character
                ' count matches the file's byte count and the limit is about 5 MB.
                tmp2 = tmp1.Length

                ' max. 5 MB Log-Größe
                If tmp2 > 5000000 Then

                    ' nur die ersten 100000 Zeichen der Datei nehmen
                    tmp1 = tmp1.Substring(0, 100000)

                    ' letzten Zeilenumbruch finden
                    tmp2 = tmp1.LastIndexOf(ChrW(10))

                    ' nur bis zum letzten vollständigen Zeilenumbruch nehmen
                    tmp1 = tmp1.Substring(0, tmp2 + 1)

                    ' Original wegwerfen und neu schreiben
                    File.Delete(Pfad)

                    ' The part kept is the start of the file. If the first 100000 characters hold
                    ' no line feed, LastIndexOf gives −1 and the rewritten log is empty.
                    _Writer.SaveText(tmp1, Pfad, FileMode.Create, Encoding.GetEncoding("windows-1252"))

                    _Writer.Save_Message = "   --- " & Pfad & " cut to 100000 Bytes"

                End If

            End If

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Sub CheckLogFileLength, Pfad = " + Pfad, myException)
        End Try

    End Sub

    ''' <summary>
    ''' Encrypts or decrypts the ini file in place and returns True only when the file was
    ''' rewritten. Encryption runs only when Is_File_Encrypted returned 1, decryption only when it
    ''' returned 0. Any other combination returns False and leaves the file alone.
    ''' </summary>
    Friend Function EncryptIni(ByVal inipath As String, ByVal Encrypt As Boolean) As Boolean

        Dim tmp As String       'temporäre String-Variable
        Dim ErrMess As String = String.Empty
        Dim Ok As Boolean
        Dim Pruefsumme As String = String.Empty
        ' This check, and the read below, happen outside the Try, so their exceptions reach the
        ' caller.
        Dim is_encrypted As Integer = _Encryptor.Is_File_Encrypted(inipath, IniCodepage)

        Ok = False

        'check for ini file
        tmp = _Writer.ReadText(inipath, FileMode.Open, IniCodepage) 'v7.0.0

        If tmp = String.Empty Then
            Return False
        End If

        Try

            'VERSCHLÜSSELN: fügt hinter den Daten eine Prüfsumme an
            If Encrypt = True And is_encrypted = 1 Then

                _Encryptor.Set_Data = tmp
                _Encryptor.Encrypt()
                Ok = True

            End If

            'ENTSCHLÜSSELN: Prüfsumme abschneiden, um GZip-Fehler zu vermeiden, die Prüfsumme ist hier NICHT die Prüfsumme
            'des GZip-Algo, sondern ein Anhängsel von mir, das Probleme von Texterkennung und Encoding umgehen soll
            If Encrypt = False And is_encrypted = 0 Then

                ' The suffix added on encryption is two ChrW(1) plus a hash, and cutting one
                ' character before the last marker removes both markers. Example: "DATA", ChrW(1),
                ' ChrW(1), "HASH" gives the last marker at 5, Pruefsumme "HASH" and data "DATA".
                Dim tmp2 As Integer = tmp.LastIndexOf(ChrW(1))
                If tmp2 > -1 Then
                    Pruefsumme = tmp.Substring(tmp2 + 1)
                    tmp = tmp.Substring(0, tmp2 - 1)
                End If

                _Encryptor.Set_Data = tmp
                _Encryptor.Decrypt()
                Ok = True

            End If

            If Ok = True Then

                tmp = _Encryptor.Get_Data

                If tmp <> String.Empty Then

                    If Encrypt = True And is_encrypted > -1 Then

                        ' The hash is computed over the encrypted text, and the suffix goes after
                        ' it.
                        Pruefsumme = ChrW(1) + ChrW(1) + CreateHash(tmp)
                        tmp += Pruefsumme

                    End If

                    If File.Exists(inipath) Then
                        File.Delete(inipath)
                    End If

                    ' The rewrite always uses windows-1252, independent of IniCodepage.
                    _Writer.SaveText(tmp, inipath, FileMode.Create, Encoding.GetEncoding("windows-1252"))

                Else

                    ErrMess = "clsUVIS_Tools.vb Partial Class frmUVIS, Function EncryptIni, "

                    If Encrypt = True And is_encrypted > -1 Then
                        ErrMess += "encryption"
                    Else
                        ErrMess += "decryption"
                    End If

                    ErrMess += " failed : string is empty" + ChrW(13) + ChrW(10)

                    WriteError(ErrMess)

                    Return False

                End If

            Else

                Return False

            End If

            Return True

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Function EncryptIni, inipath = " + inipath + ", Encrypt = " + Encrypt.ToString, myException)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Opens an original data file matching the project name in Filter and shows its converted text
    ''' in a new online window. Only one online window may exist; if CheckOpenWindow reports
    ''' frmOnline, nothing is loaded.
    ''' </summary>
    Private Sub AusOriginal2(ByVal Filter As String)
        ' Filter = Projektname

        Try

            If CheckOpenWindow("frmOnline") > -99 Then
                System.Media.SystemSounds.Hand.Play()
                MessageBox.Show(_lang.GetLangVal("frmUVIS", "OnlineIsOpen"), _
                   _lang.GetLangVal("General", "MessageBox Hinweis"), _
                   MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' eine Datei laden und deserialisieren
            Dim myfile As String = OpenOriginalFile(1, Filter)

            If myfile = String.Empty Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            Else

                ' Is_Error is read after OpenOriginalFile's idle wait. The dialog's button result
                ' is ignored, and any choice ends the action.
                If _Original_Writer.Is_Error Then
                    ' wurde ein error geworfen, dann die Aktion abbrechen
                    Dim tmp As String = _lang.GetLangVal("clsOriginal", "GeneralError")
                    MessageBox.Show(tmp, _lang.GetLangVal("General", "MessageBox Fehler"), _
                        MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error)
                    Exit Sub
                End If

                Dim csv As String = _Original_Writer.Get_CDF_Text
                Dim title As String = _lang.GetLangVal("frmOnline", "Me.Text") + " - " + myfile

                ' The CDF text is passed as the window's data, with a title that contains the file
                ' path.
                MakeNewOnlineWindow(0, False, True, title, csv, String.Empty)  'V 5.0.3

                If Not _Original_Writer.Is_Error Then
                    _Writer.Save_Message = "   --- original data opened for reconstruction"
                End If

            End If

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Sub AusOriginal2, Filter = " + Filter, myException)
        End Try

    End Sub

    ''' <summary>
    ''' Derives MonthPos from the localized date format and XMLencoding from the culture string.
    ''' Example: "dd.MM.yyyy" gives 3. "MM/dd/yyyy" gives 0, which is outside 1 to 8 and becomes 5.
    ''' </summary>
    Friend Sub SetCulture()

        Try

            Dim g As String = _lang.GetLangVal("General", "DateFormat")
            MonthPos = g.IndexOf("M", StringComparison.Ordinal)

            ' falls Monat nicht gefunden
            If MonthPos > 8 Or MonthPos < 1 Then
                MonthPos = 5
            End If

            _Software.MNCultureString = _lang.GetLangVal("General", "CultureInfo")

            ' The checks run in order and a later match overwrites an earlier one; a culture
            ' matching none keeps the previous XMLencoding. A culture shorter than three
            ' characters makes Is_Latin_1 throw, and the Catch falls back to en-US and utf-8.
            If Is_Latin_1(_Software.MNCultureString) = True Then XMLencoding = "windows-1252"
            If Is_Latin_2(_Software.MNCultureString) = True Then XMLencoding = "iso-8859-2"
            If Is_Latin_4(_Software.MNCultureString) = True Then XMLencoding = "iso-8859-4"
            If _Software.MNCultureString = "el-GR" Then XMLencoding = "iso-8859-7"
            If _Software.MNCultureString = "tr-TR" Then XMLencoding = "iso-8859-9"

            _Writer.Save_Message = " --- set XML encodig to " & XMLencoding

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Sub SetCulture", myException)
            _Software.MNCultureString = "en-US"
            XMLencoding = "utf-8"
        End Try

    End Sub

    ''' <summary>
    ''' True for the listed cultures and for any culture beginning with "en-" or "es-". There is no
    ''' Try here, so a string shorter than 3 characters makes Substring throw to the caller.
    ''' </summary>
    Private Shared Function Is_Latin_1(ByVal T As String) As Boolean

        ' hier nur den genauen Sprachenraum Latin 1 überprüfen
        ' Afrikanisch, West-Europäisch, Nord-Europäisch und Ost Mitteleuropäisch (teilweise)

        Dim tmp As Boolean = False

        If T = "de-DE" Or T = "fr-FR" Or T = "en-US" Or T = "es-ES" Then tmp = True
        If T = "it-IT" Or T = "nl-NL" Or T = "af-ZA" Or T = "pt-PT" Then tmp = True
        If T = "fr-BE" Or T = "nl-BE" Or T = "de-BE" Or T = "de-AT" Then tmp = True
        If T = "de-CH" Or T = "fr-CH" Or T = "it-CH" Or T = "id-ID" Then tmp = True
        If T = "sv-SE" Or T = "fi-FI" Or T = "no-NO" Or T = "da-DK" Or T = "is-IS" Then tmp = True

        If T.Substring(0, 3) = "en-" Or T.Substring(0, 3) = "es-" Then tmp = True 'Latin America

        Return tmp

    End Function

    ''' <summary>
    ''' Only exact, case-sensitive matches count; there is no prefix rule here.
    ''' </summary>
    Private Shared Function Is_Latin_2(ByVal T As String) As Boolean

        ' hier nur den genauen Sprachpunkt für Latin 2 überprüfen
        ' der übliche Raum Central European wird nicht verwendet
        ' sl-SL für Slovenien und Croatia

        Dim tmp As Boolean = False

        If T = "hr-HR" Or T = "hu-HU" Or T = "pl-PL" Or T = "cs-CZ" Then tmp = True
        If T = "sk-SK" Or T = "sl-SL" Or T = "sq-AL" Then tmp = True

        Return tmp

    End Function

    Private Shared Function Is_Latin_4(ByVal T As String) As Boolean

        ' hier nur den genauen Sprachpunkt für Latin 4 überprüfen
        ' baltische Sprachen der ehem. Balten-Saaten (Teil Estlands, Lettlands und Litauens)

        Dim tmp As Boolean = False

        If T = "et-EE" Or T = "lt-LT" Or T = "lv-LV" Then tmp = True

        Return tmp

    End Function

    ''' <summary>
    ''' Only 10, 14, 20, 40 and 50 can match the configured CuvetteType, and CuvetteType −1 accepts
    ''' any string. Example: cuv "20" with CuvetteType 20 gives True; with 14 it gives False.
    ''' </summary>
    Private Function IsCorrectCuvette(ByVal cuv As String) As Boolean

        ' ob die eingesteckte Küvette der voreingestellten Einstellung entspricht,
        ' gibt True zurück, wenn nicht False --- Funktion wird noch nirgends verwendet

        Dim myBool As Boolean = False

        Try

            If cuv = "10" And _tData.CuvetteType = 10 Then myBool = True
            If cuv = "14" And _tData.CuvetteType = 14 Then myBool = True
            If cuv = "20" And _tData.CuvetteType = 20 Then myBool = True
            If cuv = "40" And _tData.CuvetteType = 40 Then myBool = True
            If cuv = "50" And _tData.CuvetteType = 50 Then myBool = True

            If _tData.CuvetteType = -1 Then myBool = True

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Function IsCorrectCuvette, cuv = " & cuv, myException)
        End Try

        Return myBool

    End Function

    ''' <summary>
    ''' A fresh raw reading above 350 counts as quartz. A failed reading (Status False) shows the
    ''' photometer error and returns False. An exception from GetNewMeasRawValue leaves rawValue at
    ''' 0, so the result is False as well.
    ''' </summary>
    Friend Function IsQuartz() As Boolean
        ' prüft anhand des Rohwerts, ob eine Quarzküvette eingesetzt ist

        Dim rawValue As Integer
        Dim myBool As Boolean = False

        rawValue = 0

        Try

            rawValue = _Com1.GetNewMeasRawValue()

            If Not _Com1.Status Then
                ShowPhotometerError()
                Return False
            End If

        Catch myException As Exception
            WriteError("clsUVIS_Tools2, Function IsQuartz", myException)
        End Try

        If rawValue > 350 Then myBool = True

        Return myBool

    End Function

#End Region

End Class
