' Runs the photometer's zero (blank) measurement for a regression statistics form, checks its
' table input, maps values to and from chart pixels, and writes settings and results out as text
' or as a method file. MeasureZero checks the inputs and locks the buttons, then drives the
' instrument through MyParent._Com1 in a fixed order: stop the barcode reader, go to the
' wavelength, prompt for the zero cuvette, check the cuvette, check quartz, read the zero, prompt
' for removal. Any failure goes through ShowNotOK and SwitchOffButton to restore the controls.
' GetMax sets the class-wide bounds Xmin/Xmax/Ymin/Ymax that Xstr, Ystr, Get_Inv_X and Get_Inv_Y
' share with FaktorX, FaktorY, bx, by and Höhe. SetOriginalData appends to the shared Daten
' builder after the grid and result labels have been filled.
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Text
Imports vb = Microsoft.VisualBasic

Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form

#Region "Variablen"

    'Zeichenflächen Grafik

    'Wertearrays

#End Region

#Region "Steuerelemente"

#End Region

#Region "Messung"

    ''' <summary>
    ''' Misst Nullküvette
    ''' </summary>
    Private Function MeasureZero(ByVal IsFromTable As Boolean) As Boolean

        ' Holds the selected grid cell, with X as the row index and Y as the column index, not a
        ' screen point.
        Dim Pos As New Point

        Try
            ' The measurement is started before any check, so every early exit below calls
            ' HaltMeasurement to end it again.
            MyParent.StartMeasurement()
           
            Dim ErrorMsg As String = String.Empty 'Fehlertext

            Dim ButtonOff As Boolean
            ' Val reads only the leading number of the text, so "340 nm" gives 340 and non-numeric
            ' text gives 0.
            Dim WL As Integer = Val(lstWellenlänge.Text)
            ' Stays False unless the disconnect controls were enabled and are switched off below;
            ' the failure paths pass it to SwitchOffButton.
            ButtonOff = False

            Try
                ' The fourth entry of the cuvette list is refused when the device's Hat40MM flag
                ' is False, before anything is sent to the photometer.
                If lstKüvette.SelectedIndex = 3 And Not MyParent._Geraet.Hat40MM Then
                    MyParent.HaltMeasurement(True)
                    ErrorMsg = MyParent._lang.GetLangVal("General", "No40mm")
                    MessageBox.Show(ErrorMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return False
                End If

                If lstWellenlänge.Text = String.Empty Then
                    MyParent.HaltMeasurement(True)
                    ErrorMsg = MyParent._lang.GetLangVal("General", "WrongWL1")
                    MessageBox.Show(ErrorMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return False
                End If

                ' Clears the device's out-of-range flag so a result from an earlier run does not
                ' carry over.
                MyParent._Geraet.OutOfRange = False
                'Beim Messvorgang darf der CurrentCell nicht verändert werden
                If IsFromTable = False Then
                    ' Moving CurrentCell to another row ends a pending edit, so the value being
                    ' typed is committed before CheckValues reads the grid. If no cell is
                    ' selected, or the grid has only one row while row 0 is selected, an exception
                    ' reaches the inner Catch and the method returns False.
                    Grid1.CausesValidation = True
                    Pos.X = Grid1.SelectedCells(0).RowIndex
                    Pos.Y = Grid1.SelectedCells(0).ColumnIndex
                    Grid1.CausesValidation = True
                    ' Jumps to column 2 of a row other than the selected one, row 1 when row 0 is
                    ' selected and row 0 otherwise, so the current cell really changes.
                    If Pos.X = 0 Then
                        Grid1.CurrentCell = Grid1.Rows(1).Cells(2)
                    Else
                        Grid1.CurrentCell = Grid1.Rows(0).Cells(2)
                    End If
                    Grid1.CausesValidation = False
                End If
            Catch ex As Exception
                Grid1.CausesValidation = False
                MyParent.HaltMeasurement(True)
                Return False
            End Try

            ' Invalid table values stop the run before any device command is sent.
            If Not CheckValues() Then
                MyParent.HaltMeasurement(True)
                Return False
            End If

            'Nullpipette einsetzen
            IstAbbruch = False
            ' Both cancel flags are reset here, so a cancel from an earlier run cannot end this
            ' one at its first check.
            MyParent._Software.Abbrechen = False 'Reset des Flags zum Abbruch der Messung
            ' ButtonOff records whether the disconnect controls were enabled. Every failure path below
            ' passes it to SwitchOffButton.
            If MyParent.btnTrennen.Enabled = True Then
                ' Only the disconnect controls that were enabled get disabled, so the failure
                ' paths re-enable exactly those.
                ButtonOff = True
                MyParent.btnTrennen.Enabled = False
                MyParent.mnTrennen.Enabled = False
            End If

            'Labels löschen
            ClearLabels()
            'R2 
            Me.lblR2.ForeColor = Color.Black
            ' The R² label colour follows |K(0)|: 0.9 or less is red, above 0.9 and below 0.97 is
            ' orange, and 0.97 or more is dark green. For example, K(0) = -0.95 gives 0.95, which
            ' is orange.
            If Math.Abs(K(0)) <= 0.9 Then Me.lblR2.ForeColor = Color.Red
            If Math.Abs(K(0)) > 0.9 And Math.Abs(K(0)) < 0.97 Then Me.lblR2.ForeColor = Color.Orange
            If Math.Abs(K(0)) >= 0.97 Then Me.lblR2.ForeColor = Color.DarkGreen

            ' Locks the blank choice, measure and print while the measurement runs and leaves only
            ' cancel usable. ShowNotOK undoes this.
            optWater.Enabled = False
            optBlind.Enabled = False
            cmdMessen.Enabled = False
            cmdAbbrechen.Enabled = True
            cmdDrucken.Enabled = False

            Dim Dt As String = String.Empty

            ' The wait cursor is set for the whole application, not only for this form.
            Application.UseWaitCursor = True
            MyParent._Com1.StopBarCode() 'Barcodeleser deaktivieren
            ' The photometer reports success through _Com1.Status, so Status is checked after
            ' every device call, and a false value ends the run with the same three-step cleanup.
            If Not MyParent._Com1.Status Then
                Dt = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Dt, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ShowNotOK(True)
                SwitchOffButton(ButtonOff)
                Return False
            End If

            ' The insert/remove message window is hidden before the monochromator moves, so no
            ' stale prompt stays on screen.
            MyParent._MNMessage.Hide()
            MyParent._Com1.GoToW(lstWellenlänge.Text, True, False)
            If Not MyParent._Com1.Status Then
                Dt = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Dt, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ShowNotOK(True)
                SwitchOffButton(ButtonOff)
                Return False
            End If

            ' Waits for the user to place the zero cuvette. A False result means the prompt was
            ' not confirmed, and the run ends.
            If Not MyParent.InsertZeroCuvetteInPhotometer(String.Empty) Then
                ShowNotOK(True)
                SwitchOffButton(ButtonOff)
                Return False
            End If

            ' Skipped when NoCuvTest is set, in which case Dt keeps the value it was given at its
            ' declaration and that value reaches FirstCuvette.
            If Not NoCuvTest Then
                Dt = MyParent._Com1.GetCuvette.Trim
                ' The code reported by the device is accepted if it occurs anywhere in the
                ' selected cuvette text. Only on a mismatch is CheckForCorrectCell asked.
                If lstKüvette.Text.IndexOf(Dt, StringComparison.Ordinal) < 0 Then
                    ' If that check also fails, the error box is shown and the code is read again.
                    ' The run goes on only if the new code now matches the selected text and is
                    ' not "0".
                    If Not MyParent._Com1.CheckForCorrectCell(lstKüvette.Text) Then
                        Dt = MyParent._lang.GetLangVal("frmUVIS", "MessageBox FalscheKuevette")
                        MessageBox.Show(Dt, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        'Abbrechen
                        Dt = MyParent._Com1.GetCuvette.Trim
                        If lstKüvette.Text.IndexOf(Dt, StringComparison.Ordinal) < 0 Or Dt = "0" Then
                            ShowNotOK(True)
                            SwitchOffButton(ButtonOff)
                            Return False
                        End If
                    End If
                End If
            End If
            ' Keeps the cuvette code of the zero measurement for later comparison with the sample
            ' cuvettes.
            FirstCuvette = Dt

            'Von der Wellenlänge und der gemessenen Küvettenart hängt es ab, ob Quarz abgefragt wird
            If WL < 295 Then
                ' Below 295 nm, a reported code of "14" only gives a warning and skips the quartz
                ' question. Any other code asks MyParent.IsQuartz, and when that is False the user
                ' decides whether to continue.
                If Dt = "14" Then
                    'Quarz nicht abfragen 
                    System.Media.SystemSounds.Hand.Play()
                    Dt = MyParent._lang.GetLangVal("General", "14mm")
                    MessageBox.Show(Dt, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    If Not MyParent.IsQuartz Then
                        System.Media.SystemSounds.Hand.Play()
                        ErrorMsg = MyParent._lang.GetLangVal("General", "NoQuartz")
                        ' DialogResult.No and MsgBoxResult.No have the same numeric value, so the
                        ' comparison holds after CInt.
                        Dim Result As Integer = CInt(MessageBox.Show(ErrorMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.YesNo, MessageBoxIcon.Stop))
                        ' Answering Yes continues the zero measurement despite the quartz warning.
                        If Result = MsgBoxResult.No Then
                            ShowNotOK(True)
                            SwitchOffButton(ButtonOff)
                            Return False
                        End If
                    End If
                End If
            End If

            ' The zero reading itself is taken only after the wavelength, cuvette and quartz
            ' checks have passed.
            Dt = MyParent._Com1.GetZero
            If Not MyParent._Com1.Status Then
                Dt = MyParent._lang.GetLangVal("General", "PhotometerError")
                MessageBox.Show(Dt, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ShowNotOK(True)
                SwitchOffButton(ButtonOff)
                Return False
            End If

            'Nullpipette rausnehmen
            ShowRemoveCell()
            ' Set after the removal prompt, even when ShowRemoveCell has already halted the
            ' measurement.
            ZeroIsMeasured = True
            Return True

        Catch ex As Exception
            ' An unexpected exception is only logged here, and execution falls through to Return
            ' False below.
            WriteError("Function MeasureZero, IsFromTable = " & IsFromTable.ToString, ex)
        Finally
            Pos = Nothing
        End Try

        Return False

    End Function

#End Region

#Region "Nach Druck vorbereiten"

    ''' <summary>
    ''' Originaldaten eintragen
    ''' </summary>
    Private Sub SetOriginalData()

        Try
            ' Appends to the shared Daten builder without clearing it, so the caller decides where
            ' this block goes in the report.
            Daten.Append(vbCrLf)
            Daten.Append(Label1.Text & " " & lstAnzahl.Text & vbCrLf)
            Daten.Append(MyParent._lang.GetLangVal("frmCreateMethod", "WL") & " " & lstWellenlänge.Text & vbCrLf)
            Daten.Append(MyParent._lang.GetLangVal("XML_Photometer", "Einheit") & " " & lstEinheit.Text & vbCrLf)
            Daten.Append(MyParent._lang.GetLangVal("PrintSM", "Reg") & " " & lstReg.Text & vbCrLf)
            Daten.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & " " & lstKüvette.Text & vbCrLf)
            If optWater.Checked Then
                Daten.Append(MyParent._lang.GetLangVal("frmStatistik", "Blind0") & " " & optWater.Text & vbCrLf)
            Else
                Daten.Append(MyParent._lang.GetLangVal("frmStatistik", "Blind1") & " " & optBlind.Text & vbCrLf)
            End If
            ' Written as fixed English text, unlike the other localised lines.
            If chkNull.Checked Then
                Daten.Append("Force through Zero = True" & vbCrLf)
            Else
                Daten.Append("Force through Zero = False" & vbCrLf)
            End If
            Daten.Append(vbCrLf)
            ' Column names are joined with four spaces and cell values with six, so the columns
            ' line up only roughly in the text.
            For X As Integer = 0 To Grid1.ColumnCount - 1
                If X = 0 Then
                    Daten.Append(Grid1.Columns(0).Name.ToString)
                Else
                    Daten.Append("    " & Grid1.Columns(X).Name.ToString)
                End If
            Next
            Daten.Append(vbCrLf)
            ' A cell whose Value is Nothing throws at ToString. The Catch only logs it, so the
            ' text appended so far stays in Daten.
            For X As Integer = 0 To Grid1.Rows.Count - 1
                For i As Integer = 0 To Grid1.ColumnCount - 1
                    If i = 0 Then
                        ' Reads every row, including the first, with no check for empty cells, so
                        ' the table is expected to be filled.
                        Daten.Append(Grid1.Rows(X).Cells(0).Value.ToString)
                    Else
                        Daten.Append("      " & Grid1.Rows(X).Cells(i).Value.ToString)
                    End If
                Next
                Daten.Append(vbCrLf)
            Next
            Daten.Append(vbCrLf)
            Daten.Append(vbCrLf)
            Daten.Append(Me.lblF0.Text & vbCrLf)
            Daten.Append(Me.lblF1.Text & vbCrLf)
            Daten.Append(Me.lblF2.Text & vbCrLf)
            Daten.Append(Me.lblF3.Text & vbCrLf)
            Daten.Append(Me.lblF4.Text & vbCrLf)
            Daten.Append(Me.lblVa.Text & vbCrLf)
            Daten.Append(Me.lblR2.Text & vbCrLf)
            Daten.Append(vbCrLf)

        Catch ex As Exception
            WriteError("Sub SetOriginalData", ex)
        End Try

    End Sub

#End Region

#Region "Tabelleneingaben"

    ''' <summary>
    ''' Erste Zelle ist leer
    ''' </summary>
    Private Function IsFirstRowEmpty() As Boolean

        ' Returns False both for a filled first row and when row 0 or its cell value is missing,
        ' since the exception path also gives False.
        Try
            'erste Zeile leer
            Dim row As DataGridViewRow = Grid1.Rows(0)
                ' Only column 1 of the first row is checked.
                If row.Cells(1).Value.ToString = String.Empty Then
                    Return True
                Else
                    Return False
                End If

        Catch ex As Exception
            WriteError("Function IsFirstRowEmpty", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Tabelle vollständig
    ''' </summary>
    Private Function IsTableComplete() As Boolean

        Try
            ' Starting at -1 means a single empty field already raises the count to 0. The test
            ' below is therefore "no empty field at all".
            Dim kLeer As Integer = -1

            'Alle Zeilen auf leere Felder überprüfen
            For l As Integer = 0 To Grid1.Rows.Count - 1
                ' Columns 1 and 2 are required in every row. A Value of Nothing throws instead of
                ' counting as empty, and the Catch then returns False.
                If Grid1.Rows(l).Cells(1).Value.ToString = String.Empty Then
                    kLeer += 1
                End If
                If Grid1.Rows(l).Cells(2).Value.ToString = String.Empty Then
                    kLeer += 1
                End If
            Next
            'kLeer enthält Anzahl leerer Felder
            If kLeer > -1 Then
                ' Any value of 0 or more means at least one empty field was found.
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            WriteError("Function IsTableComplete", ex)
            Return False
        End Try

    End Function

#End Region

#Region "Diagramm"

    ''' <summary>
    ''' Mausbewegung zum Schreiben der Koordinaten auf das Bild
    ''' </summary>
    Private Sub Picture1_MouseMove(ByVal sender As Object, ByVal args As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        ' Coordinates are shown only after a calculation, because FaktorX, FaktorY and the axis
        ' bounds are set only then.
        If IsCalculated Then WriteMousePosition(args.X, args.Y)
    End Sub

    ''' <summary>
    ''' Ermittelt Anzahl Messpunkte (ohne ignorierte)
    ''' </summary>
    Private Function GetAllPoints() As Integer

        Dim iA As Integer = 0

        Try
            ' Counts the points whose UseY flag is set. If UseY is not allocated, the error is
            ' logged and 0 is returned.
            For i As Integer = 0 To UseY.GetUpperBound(0)
                If UseY(i) Then iA += 1
            Next

        Catch ex As Exception
            WriteError("Function GetAllPoints", ex)
        End Try

        Return iA

    End Function

    ''' <summary>
    ''' Löscht Variablen und Hintergrund
    ''' </summary>
    Private Sub ClearVariables()

        ' Resetting IsCalculated first also turns off the mouse coordinate display until the next
        ' calculation.
        Try
            IsCalculated = False
            Det.Force_Zero = False
            ' Only indices 0 to 3 are cleared, which needs each of these arrays to have at least
            ' four elements.
            For i As Integer = 0 To 3
                A(i) = 0.0
                B(i) = 0.0
                C(i) = 0.0
                D(i) = 0.0
                E(i) = 0.0
                F(i) = 0.0
                K(i) = 0.0
                V(i) = 0.0
                SF0(i) = 0.0
                SF1(i) = 0.0
                Sx(i) = 0.0
                Sy(i) = 0.0
                Sxy(i) = 0.0
                verfSt(i) = 0.0
                verfVarKo(i) = 0.0
            Next
            ' FFaktor is jagged, with 4 rows of 5 coefficients, and every entry must already be
            ' allocated.
            For i As Integer = 0 To 3
                For j As Integer = 0 To 4
                    FFaktor(i)(j) = 0.0
                Next
            Next

        Catch ex As Exception
            WriteError("Sub ClearVariables", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Neuberechnung
    ''' </summary>
    Private Sub DrawNew()

        ' Recalculates only when a result already exists, so a change made before the first
        ' calculation draws nothing.
        If IsCalculated Then
            ClearVariables()
            NeuBerechnen()
        End If

    End Sub

    ''' <summary>
    '''  Max/Min X und Y ermitteln
    ''' </summary>
    Private Sub GetMax()
        Try
            ' Sentinel start values. Any real point within ±99999 replaces them on the first pass.
            Ymax = -99999
            Xmax = -99999
            Ymin = 99999
            Xmin = 99999

            Dim i As Integer

            ' Y(i)(0) is the point's X value and Y(i)(1) its Y value. Only the first Messpunkte
            ' points are scanned.
            For i = 0 To Messpunkte - 1
                If Y(i)(0) > Xmax Then Xmax = Y(i)(0)
                If Y(i)(1) > Ymax Then Ymax = Y(i)(1)
                If Y(i)(0) < Xmin Then Xmin = Y(i)(0)
                If Y(i)(1) < Ymin Then Ymin = Y(i)(1)
            Next

            ' Each bound is pushed outward by half a unit of a precision that depends on its size,
            ' then rounded. For example, Xmax = 0.437 is 0.1 or more, so Round(0.487, 1) gives
            ' 0.5. Xmin = 0.0042 is below 0.01, so Round(0.0037, 3) gives 0.004.
            Select Case Math.Abs(Xmax)
                Case Is < 0.001 : Xmax = Math.Round(Xmax + 0.00005, 4)
                Case Is < 0.01 : Xmax = Math.Round(Xmax + 0.0005, 3)
                Case Is < 0.1 : Xmax = Math.Round(Xmax + 0.005, 2)
                Case Else : Xmax = Math.Round(Xmax + 0.05, 1)
            End Select

            Select Case Math.Abs(Xmin)
                Case Is < 0.001 : Xmin = Math.Round(Xmin - 0.00005, 4)
                Case Is < 0.01 : Xmin = Math.Round(Xmin - 0.0005, 3)
                Case Is < 0.1 : Xmin = Math.Round(Xmin - 0.005, 2)
                Case Else : Xmin = Math.Round(Xmin - 0.05, 1)
            End Select

            ' Same padding for the Y axis. Math.Round uses round-half-to-even by default, so a
            ' value landing exactly on a midpoint goes to the even digit.
            Select Case Math.Abs(Ymax)
                Case Is < 0.001 : Ymax = Math.Round(Ymax + 0.00005, 4)
                Case Is < 0.01 : Ymax = Math.Round(Ymax + 0.0005, 3)
                Case Is < 0.1 : Ymax = Math.Round(Ymax + 0.005, 2)
                Case Else : Ymax = Math.Round(Ymax + 0.05, 1)
            End Select

            Select Case Math.Abs(Ymin)
                Case Is < 0.001 : Ymin = Math.Round(Ymin - 0.00005, 4)
                Case Is < 0.01 : Ymin = Math.Round(Ymin - 0.0005, 3)
                Case Is < 0.1 : Ymin = Math.Round(Ymin - 0.005, 2)
                Case Else : Ymin = Math.Round(Ymin - 0.05, 1)
            End Select

        Catch ex As Exception
            WriteError("Sub GetMax", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Skaliertes X für Diagramm X/Y erzeugen
    ''' </summary>
    Private Function Xstr(ByVal X As Double) As Single

        Dim XScaled As Double = 0.0
        Dim XPixel As Single = 0.0F

        Try
            ' Linear mapping from data units to pixels: for Xmin = 0, FaktorX = 100 and bx = 40, X
            ' = 0.5 lands at pixel 90. Get_Inv_X reverses this formula.
            XScaled = (X - Xmin) * FaktorX
            XPixel = CSng(XScaled + bx)

        Catch ex As Exception
            WriteError("Function Xstr, X = " & X.ToString(CI) & " , F = " & FaktorX.ToString(CI), ex)
        End Try

        Return XPixel

    End Function

    ''' <summary>
    ''' Skaliertes Y für Diagramm X/Y erzeugen
    ''' </summary>
    ''' <param name="YY">Y-Wert</param>
    Private Function Ystr(ByVal YY As Double) As Single
       
        Dim YScaled As Double = 0.0
        Dim YPixel As Single = 0.0F

        Try
            ' Screen Y grows downward, so the scaled value is subtracted from the plot height
            ' Höhe.
            YScaled = (YY - Ymin) * FaktorY
            ' For Höhe = 300, by = 20, Ymin = 0 and FaktorY = 200, YY = 1 lands at pixel 300 - 200
            ' + 20 = 120.
            YPixel = CSng(Höhe - YScaled + by)

        Catch ex As Exception
            WriteError("Function Ystr, YY = " & YY.ToString(CI) & " , FaktorY = " & FaktorY.ToString(CI), ex)
        End Try

        Return YPixel

    End Function

    ''' <summary>
    ''' Grafik löschen
    ''' </summary>
    Private Sub ClearImage()

        Try
            ' The new bitmap is attached to Picture1 before the old bitmap and its Graphics are
            ' disposed, so the control never shows a disposed image.
            Dim oldBmp As Bitmap = bmp
            Dim oldGr As Graphics = btgr
            ' Sized to the PictureBox at this moment. After a resize, the image is rebuilt only
            ' when this method runs again.
            bmp = New Bitmap(Picture1.Width, Picture1.Height)
            btgr = Graphics.FromImage(bmp)
            btgr.Clear(Color.White)
            Picture1.Image = bmp
            If oldGr IsNot Nothing Then oldGr.Dispose()
            If oldBmp IsNot Nothing Then oldBmp.Dispose()

        Catch ex As Exception
            WriteError("Sub ClearImage", ex)
        End Try

    End Sub

#End Region

#Region "Prüfen der Werte"

    ''' <summary>
    ''' Werte prüfen
    ''' </summary>
    Private Function CheckValues() As Boolean

        Dim AlleOK As Boolean = True
        Dim CResult As Double = 0.0
        Dim T As String = String.Empty

        Try
            ' The table is valid only if every row has a usable value in column 2. A bad row does
            ' not stop the loop, so the column-4 limits are still applied to the rows after it.
            For row As Integer = 0 To Grid1.Rows.Count - 1

                ' A DBNull in column 2 fails the check. A Value of Nothing throws instead, and the
                ' Catch sets the result to False.
                If IsDBNull(Grid1.Rows(row).Cells(2).Value) Then
                    AlleOK = False
                Else

                    T = Grid1.Rows(row).Cells(2).Value.ToString.Trim
                    ' Val does not throw on text, so non-numeric input turns into 0 instead of
                    ' failing the check.
                    CResult = Val(T)

                    If Double.IsNaN(CResult) Or Double.IsInfinity(CResult) Then
                        AlleOK = False
                    End If

                    ' Limits the column-4 value: negative values become 1, values above 10 become
                    ' 10, and 0 through 10 stay unchanged. Two separate If lines mean a value is
                    ' changed at most once.
                    If CInt(Grid1.Rows(row).Cells(4).Value) < 0 Then Grid1.Rows(row).Cells(4).Value = 1
                    If CInt(Grid1.Rows(row).Cells(4).Value) > 10 Then Grid1.Rows(row).Cells(4).Value = 10

                End If

            Next
            ' Repaints only when all rows passed, so the changed column-4 values show at once.
            If AlleOK Then Grid1.Refresh()

        Catch ex As Exception
            WriteError("Function CheckValues", ex)
            AlleOK = False
        End Try

        Return AlleOK

    End Function

    ''' <summary>
    ''' Anzeigen der skalierten Mauskoordinaten
    ''' </summary>
    Private Sub WriteMousePosition(ByVal XX As Integer, ByVal YY As Integer)

        ' The X value carries the concentration unit from lstEinheit, and the Y value carries the
        ' suffix held in ext.
        Dim X As String = Get_Inv_X(XX) & " " & lstEinheit.Text
        Dim Y As String = Get_Inv_Y(YY) & " " & ext

        Me.lblPos.Text = X & " / " & Y

    End Sub

    ''' <summary>
    ''' Gibt X- Koordinate in Original-Koordinaten zurück
    ''' </summary>
    Private Function Get_Inv_X(ByVal X As Integer) As String

        Try
            ' Before any scale factor has been set, the raw pixel is shown, which also avoids
            ' dividing by zero.
            If FaktorX = 0 Then Return X.ToString(CI)

            ' Reverses Xstr: pixel 90 with bx = 40, FaktorX = 100 and Xmin = 0 gives 0.5, rounded
            ' to RoundX digits.
            Dim x2 As Double = X - bx
            x2 = Math.Round(x2 / FaktorX + Xmin, RoundX)
            Return x2.ToString(CI)

        Catch ex As Exception
            WriteError("Function Get_Inv_X, X = " & X.ToString(CI), ex)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Gibt Y- Koordinate in Original-Koordinaten zurück
    ''' </summary>
    Private Function Get_Inv_Y(ByVal YY As Integer) As String

        Try
            ' Same guard as for X, so a zero factor never divides.
            If FaktorY = 0 Then Return YY.ToString(CI)

            Dim y2 As Double = 0.0
            ' Reverses Ystr: pixel 120 with Höhe = 300, by = 20, FaktorY = 200 and Ymin = 0 gives
            ' 1. Y is always rounded to three digits.
            y2 = Höhe + by - YY
            y2 = Math.Round(y2 / FaktorY + Ymin, 3)
            Return y2.ToString(CI)

        Catch ex As Exception
            WriteError("Function Get_Inv_Y, YY = " & YY.ToString(CI), ex)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Stellenanzahl für X berechnen um AL Fehler zu vermeiden
    ''' </summary>
    Private Function GetRoundX() As Integer

        ' The number of digits shrinks as Xmax grows: Xmax = 25 gives 2 and Xmax = 2500 gives 0.
        If Xmax >= 1 And Xmax < 10 Then Return 3
        If Xmax >= 10 And Xmax < 100 Then Return 2
        If Xmax >= 100 And Xmax < 1000 Then Return 1
        If Xmax >= 1000 Then Return 0
        If Xmax < 1 And Xmax > 0.1 Then Return 3
        If Xmax <= 0.1 And Xmax > 0.01 Then Return 4
        ' Zero and negative Xmax also land here, with 5 digits, because of the test Xmax <= 0.01.
        If Xmax <= 0.01 Then Return 5

        ' The ranges above cover every real value, so only a NaN Xmax reaches this default.
        Return 2

    End Function

    ''' <summary>
    ''' Register leeren
    ''' </summary>
    Private Sub ClearLabels()

        ' lstReg indices 0 to 3 select polynomial degrees 1 to 4. Any other index falls back to
        ' the linear formula.
        Select Case lstReg.SelectedIndex
            Case 0
                ' The intercept A is shown only when water is the blank and chkNull is not
                ' checked. In every other case the curve is forced through zero.
                If optWater.Checked = True And chkNull.Checked = False Then
                    txtFormel.Text = "Y = B * X + A"
                Else
                    txtFormel.Text = "Y = B * X"
                End If
            Case 1
                If optWater.Checked = True And chkNull.Checked = False Then
                    txtFormel.Text = "Y = C * X^2 + B * X + A"
                Else
                    txtFormel.Text = "Y = C * X^2 + B * X"
                End If
            Case 2
                If optWater.Checked = True And chkNull.Checked = False Then
                    txtFormel.Text = "Y=D*X^3+C*X^2+B*X+A"
                Else
                    txtFormel.Text = "Y=D*X^3+C*X^2+B*X"
                End If
            Case 3
                If optWater.Checked = True And chkNull.Checked = False Then
                    txtFormel.Text = "Y=E*x^4+D*X^3+C*X^2+B*X+A"
                Else
                    txtFormel.Text = "Y=E*x^4+D*X^3+C*X^2+B*X"
                End If
            Case Else
                If optWater.Checked = True And chkNull.Checked = False Then
                    txtFormel.Text = "Y = B * X + A"
                Else
                    txtFormel.Text = "Y = B * X"
                End If
        End Select

        ' Resets the result labels to their captions, which SetOriginalData would otherwise print
        ' with stale values.
        Me.lblF0.Text = " F0 = "
        Me.lblF1.Text = " F1 = "
        Me.lblF2.Text = " F2 = "
        Me.lblF3.Text = " F3 = "
        Me.lblF4.Text = " F4 = "
        Me.lblVa.Text = " S(xo) = "
        Me.lblR2.Text = " R^2 = "

        lblPos.Text = String.Empty

    End Sub

#End Region

#Region "Messung halten"

    ''' <summary>
    ''' Anzeige der Nullküvette entfernen
    ''' </summary>
    Private Sub ShowRemoveCell()

        ' RemoveCuvetteFromPhotometer returning False means the removal prompt was not confirmed,
        ' so the run is halted and the controls are unlocked as in ShowNotOK(True).
        If Not MyParent.RemoveCuvetteFromPhotometer Then

            MyParent.HaltMeasurement(True)
            optWater.Enabled = True
            optBlind.Enabled = True
            ' In simulation mode the measure button stays disabled.
            If Not chkSimulation.Checked Then cmdMessen.Enabled = True
            cmdAbbrechen.Enabled = False
            cmdDrucken.Enabled = True

            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Anzeige der Nullküvette setzen
    ''' </summary>
    ''' <param name="Comment">Anzuzeigender Text</param>
    Private Sub ShowInsertCell(ByVal Comment As String)

        'Nachtrag
        MyParent._MNMessage.txtLabel.Text = Comment
        ' Places the caret after the text, so the end of a long message is visible.
        MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length 'ans Ende

        MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
        System.Media.SystemSounds.Asterisk.Play()
        MyParent._MNMessage.Show()
        MyParent._MNMessage.BringToFront()

    End Sub

    ''' <summary>
    ''' Anzeigen Ende Messung
    ''' </summary>
    Private Sub ShowNotOK(ByVal Halt As Boolean)

        ' Callers pass False when the measurement has already been halted, so it is not halted
        ' twice.
        If Halt Then MyParent.HaltMeasurement(True)

        optWater.Enabled = True
        optBlind.Enabled = True
        ' Same simulation rule as in ShowRemoveCell: Messen is re-enabled only for a real device.
        If Not chkSimulation.Checked Then cmdMessen.Enabled = True
        cmdAbbrechen.Enabled = False
        cmdDrucken.Enabled = True

    End Sub

#End Region

#Region "Zeichnen Statistik"

    ''' <summary>
    ''' Speichert die Methode als XML-Datei
    ''' </summary>
    Private Function SaveToXMLFile2() As Boolean

        Dim ErrorMsg As String = String.Empty

        ' A method without a wavelength is not saved. The wavelength field is marked red and no
        ' dialog is opened.
        If lstWellenlänge.Text.Trim = String.Empty Then
            MyParent.SetControlRed(lstWellenlänge, String.Empty)
            Return False
        End If

        Try
            Dim Caption As String = MyParent._lang.GetLangVal("frmStatistik", "SaveFileDialog Save Method")
            Dim Filter As String = MyParent._lang.GetLangVal("frmStatistik", "SaveFileDialog Filter Method")
            Dim Extension As String = "*.xml"
            ' GetSavePath returns both the dialog result and the chosen path. The last folder,
            ' MyParent.Statistik_Save_Path, is used as the start folder.
            Dim RetValue As frmUVIS.OpenPathResult = MyParent._Writer.GetSavePath(Caption, Filter, Extension, MyParent.Statistik_Save_Path, "", 0, False)

            ' Cancelling the dialog returns False without any message.
            If RetValue.Result = DialogResult.OK Then
                If RetValue.Path = String.Empty Then
                    System.Media.SystemSounds.Hand.Play()
                    Return False
                End If
                ' Existing files are never overwritten. The user has to choose a new name.
                If System.IO.File.Exists(RetValue.Path) Then
                    System.Media.SystemSounds.Hand.Play()
                    ErrorMsg = MyParent._lang.GetLangVal("General", "FileExists")
                    MessageBox.Show(ErrorMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return False
                End If
                'Speichere Methoden Datei
                Dim ret As Boolean = SaveXMLMethod(RetValue.Path)
                ' The last path and file name are taken from _Writer even when SaveXMLMethod
                ' returned False.
                MyParent.Statistik_Save_Path = MyParent._Writer.Last_Path
                MyParent.Last_File_Name = MyParent._Writer.Last_File
                MyParent.Last_File_Path = MyParent._Writer.Last_Path
                Return ret
            Else
                Return False
            End If

        Catch ex As Exception
            WriteError("Sub SaveToXMLFile", ex)
            Return False
        End Try

    End Function

#End Region

End Class
