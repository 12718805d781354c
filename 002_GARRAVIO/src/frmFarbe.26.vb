' Builds the export records of a colour measurement and tracks which cuvette label is marked as
' current. SaveExportDataset turns one result text into a row of ExportTable and passes it to
' OnlineFenster.Set_Test_Table. CreateExTable must run before ExportMeasurement, which adds one
' row per call to ExTable from the FF, Fn, LStern, aStern and bStern arrays. The label
' double-click handlers and SetGrey share FirstCuvette and the label styles: one label is shown
' bold green, all others grey. ExportMeasurement later reads FirstCuvette for its cuvette column.
#Region " Imports "

Imports System.Globalization

#End Region

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

    ' ReSharper disable InconsistentNaming


#Region " Declarations "

    ''' <summary>
    ''' The comments give each member's integer value. The cuvette order differs from Kuevette,
    ''' where MM2 is 5 rather than 9, so the two enums cannot be converted into each other by their
    ''' integer values.
    ''' </summary>
    Friend Enum Schicht
        MM_10       '0
        MM_14       '1
        MM_20       '2
        MM_40       '3
        MM_50       '4
        MM_32_5     '5
        MM_RGB      '6
        ZOLL_5_14   '7
        ZOLL_1      '8
        MM_2        '9
    End Enum

    ''' <summary>
    ''' Holds one Double array per cuvette path length. NullIstGemessen has matching flags plus the
    ''' extra NN00.
    ''' </summary>
    Private Structure ZeroValues
        Dim MM2() As Double
        Dim MM10() As Double
        Dim MM14() As Double
        Dim MM20() As Double
        Dim MM40() As Double
        Dim MM50() As Double
    End Structure

    Friend Structure NullIstGemessen
        Dim NN00 As Boolean
        Dim NN2 As Boolean
        Dim NN10 As Boolean
        Dim NN14 As Boolean
        Dim NN20 As Boolean
        Dim NN40 As Boolean
        Dim NN50 As Boolean
    End Structure

#Region " Klett-Trübung "
#End Region

#End Region

#Region " Eigenschaften "

    ''' <summary>
    ''' Values run from 0 for MM10 to 5 for MM2.
    ''' </summary>
    Friend Enum Kuevette As Integer
        MM10
        MM14
        MM20
        MM40
        MM50
        MM2
    End Enum

    Friend Enum Licht As Integer
        A
        D65
        C
        D50
        D55
        D75
        E
        Custom
        FL11
    End Enum

    ''' <summary>
    ''' Has 21 members, numbered 0 for Lab to 20 for ISO7887_3.
    ''' </summary>
    Friend Enum Farbzahl As Integer
        Lab
        Luv
        XYZ
        x_y_z
        Hunter
        Platin
        Gardner
        Saybold
        Iod
        Klett
        ASTM
        ADMI
        EBC
        ICUMSA
        Yellowness
        HessIves
        PH_EUR
        PH_US
        DIN
        Dichte
        ISO7887_3
    End Enum

#End Region

#Region " Variables "

#End Region


#Region " Export der Daten "

    ''' <summary>
    ''' Nothing is exported when no scale is selected or the test was not measured; both checks run
    ''' before any work, so no row is built in those cases.
    ''' </summary>
    Private Sub SaveExportDataset(ByVal Value As String, ByVal Unit As String)

        ' *******************************************
        ' Prüft den Testwert und generiert ggf den
        ' ExportEintrag mit den unterschiedlichen
        ' Ergebnissen
        ' *******************************************

        If lstFarbmessung.Text = String.Empty Then Exit Sub

        If TestIsMeasured = False Then Exit Sub
        '--------- ASTM -------
        Dim DotVal As Double = 0.0

        Dim Zusatzwert As String = String.Empty

        ' Val reads only a period as the decimal sign, so "12,5" must become "12.5" first; with
        ' the comma it would give 12.
        Value = Value.Replace(",", ".")
        Value = Value.Replace(";", "/")

        Try

            ' Values carrying a marker ([, <, >, ---) or a negative number are kept only as text
            ' in Zusatzwert, with numeric value 0 and one decimal. For example, "-3" or ">500"
            ' both export 0 with the text beside it.
            If Value.IndexOf("[", StringComparison.Ordinal) > -1 _
            Or Value.IndexOf("<", StringComparison.Ordinal) > -1 _
            Or Value.IndexOf(">", StringComparison.Ordinal) > -1 _
            Or Val(Value) < 0 _
            Or Value.IndexOf("---", StringComparison.Ordinal) > -1 Then

                Zusatzwert = Value

                DotVal = 0.0

                Decimals = 1

            ElseIf Value.IndexOf("L ", StringComparison.Ordinal) > -1 _
            Or Value.IndexOf("D 8", StringComparison.Ordinal) > -1 Then
                ' In the ASTM case the first four characters of Unit are kept as the unit and the
                ' rest is read as a number for ASTMWert. For example, "ASTM12" gives Unit "ASTM"
                ' and ASTMWert(12). A Unit shorter than four characters throws here; the Catch
                ' logs it and no row is written.
                Zusatzwert = Value

                Dim ASTMunitString As String = Unit.Substring(4)

                Unit = Unit.Substring(0, 4)

                Dim Unitnumber As Integer = CInt(Val(ASTMunitString))

                DotVal = ASTMWert(Unitnumber)

                Decimals = 1
            Else

                Zusatzwert = String.Empty

                ' Val takes the leading number and ignores trailing text, so "12.5 mg" gives 12.5
                ' and text with no leading digits gives 0.
                DotVal = Val(Value) 'Unterscheidung zwischen Punkt und Komma

                Decimals = MyParent.GetDecimals(Value)

            End If

            txtProbe.Text = txtProbe.Text.Trim

            ExportRow = ExportTable.NewRow

            ' The row id is 601 for list index 0, 602 for index 1, and so on.
            ExportRow.Item(0) = (600 + lstFarbmessung.SelectedIndex + 1).ToString(CI).Trim
            ' ReSharper disable PossibleNullReferenceException
            Dim FarbmessungName As String = lstFarbmessung.Text.Trim
            ' ReSharper restore PossibleNullReferenceException
            If lstFarbmessung.SelectedIndex < 6 Or lstFarbmessung.SelectedIndex = 19 Then
                ' Only list indexes 0 to 5 and 19 get the illuminant and observer appended, giving
                ' for example "<name> D65/10°".
                FarbmessungName &= " " & lstLicht.Text.Trim

                If rbt2Grad.Checked Then
                    FarbmessungName &= "/2°"
                Else
                    FarbmessungName &= "/10°"
                End If
            End If

            ExportRow.Item(1) = FarbmessungName
            ExportRow.Item(2) = txtProbe.Text
            ExportRow.Item(3) = MyParent.Get_Date_String
            ExportRow.Item(4) = MyParent.Get_Time_String
            ExportRow.Item(5) = TestZaehler
            ExportRow.Item(6) = DotVal
            ExportRow.Item(7) = Unit
            ExportRow.Item(8) = Zusatzwert
            ExportRow.Item(9) = "0"
            ExportRow.Item(Trubgrenze) = MyParent._MN_User.User_Name
            ExportRow.Item(11) = MyParent._Geraet.LetzteSeriennummer
            ExportRow.Item(12) = Decimals
            ExportRow.Item(13) = True ' Eintrag in Excel-Statistiktabelle
            ExportRow.Item(16) = String.Empty
            ExportRow.Item(17) = String.Empty

            ' ******************** Küvettenstatistik
            ' die beiden Werte muessen in den Export-Sets uebergeben werden,
            ' fehlende Wert sind 0 (null)

            ExportRow.Item(21) = False 'wird sowieso nicht gebraucht
            ' Columns 22 and 23 are filled only for a positive Truebung. Otherwise they keep
            ' whatever the new row holds by default.
            If Truebung > 0 Then
                ExportRow.Item(22) = Truebung
                ExportRow.Item(23) = Trubgrenze
            End If
            ' The return value of Set_Test_Table is stored in ExportRowIsSet. Clearing ExportRow
            ' afterwards means the next call always starts from a fresh row.
            ExportRowIsSet = OnlineFenster.Set_Test_Table(ExportRow)
            ExportRow = Nothing

        Catch ex As Exception
            ' The logged Value is the text after the comma and semicolon replacement, not the text
            ' as passed in.
            WriteError("Sub SaveExportDataset, Value = " & Value.ToString & _
            ", Unit = " & Unit.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the empty result table that cmdExcel and cmdOpenOffice export. ExportMeasurement
    ''' fills it by column position, so the order is fixed.
    ''' </summary>
    Private Sub CreateExTable()
        Try
            ExTable = New DataTable
            ExTable.Locale = CI
            ExTable.Columns.Add("Index", System.Type.GetType("System.Int32"))       '0
            ExTable.Columns.Add("Name", System.Type.GetType("System.String"))       '1
            ExTable.Columns.Add("Scale", System.Type.GetType("System.String"))      '2
            ExTable.Columns.Add("Illuminant", System.Type.GetType("System.String")) '3
            ExTable.Columns.Add("Observer", System.Type.GetType("System.String"))   '4
            ExTable.Columns.Add("Cuvette", System.Type.GetType("System.String"))    '5
            ExTable.Columns.Add("X", System.Type.GetType("System.Double"))          '6
            ExTable.Columns.Add("Y", System.Type.GetType("System.Double"))          '7
            ExTable.Columns.Add("Z", System.Type.GetType("System.Double"))          '8
            ' Column names are compared without case, so the chromaticity columns cannot be
            ' called x and y beside X and Y.
            ExTable.Columns.Add("x (xyY)", System.Type.GetType("System.Double"))    '9
            ExTable.Columns.Add("y (xyY)", System.Type.GetType("System.Double"))    '10
            ExTable.Columns.Add("L*", System.Type.GetType("System.Double"))         '11
            ExTable.Columns.Add("a*", System.Type.GetType("System.Double"))         '12
            ExTable.Columns.Add("b*", System.Type.GetType("System.Double"))         '13
            ExTable.Columns.Add("Result", System.Type.GetType("System.String"))     '14
            ExTable.Columns.Add("Dilution", System.Type.GetType("System.Int32"))    '15
            ExTable.Columns.Add("Date", System.Type.GetType("System.String"))       '16
            ExTable.Columns.Add("Time", System.Type.GetType("System.String"))       '17
            ExTable.Columns.Add("Operator", System.Type.GetType("System.String"))   '18
            ExTable.Columns.Add("SN", System.Type.GetType("System.String"))         '19
        Catch ex As Exception
            WriteError("Sub CreateExTable", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the measurement at position Dif into ExTable: the values of the measured cuvette
    ''' (KuevettenIndex) and, as Result, the text that lblErgebnis1 shows for the selected scale.
    ''' </summary>
    Private Sub ExportMeasurement(ByVal Dif As Integer)
        ' Dif selects the measurement and KuevettenIndex the cuvette in every array below. An
        ' index out of range, or an ExTable that CreateExTable never built, throws; the Catch logs
        ' it and no row is added.
        Try
            ExRow = ExTable.NewRow()
            ' The index is the row count before the add, so rows are numbered 0, 1, 2.
            ExRow(0) = ExTable.Rows.Count
            ExRow(1) = txtProbe.Text.Trim
            ExRow(2) = lstFarbmessung.Text.Trim
            ExRow(3) = lstLicht.Text.Trim
            If rbt2Grad.Checked Then
                ExRow(4) = "2°"
            Else
                ExRow(4) = "10°"
            End If
            ' FirstCuvette is set by the label double-click handlers, so "20" becomes "20 mm".
            ExRow(5) = FirstCuvette & " mm"
            ' X, Y and Z are rounded to two decimals. The chromaticity values are rounded to four,
            ' and L*, a* and b* are stored as they are.
            ExRow(6) = Math.Round(FF(0)(Dif)(KuevettenIndex), 2)
            ExRow(7) = Math.Round(FF(1)(Dif)(KuevettenIndex), 2)
            ExRow(8) = Math.Round(FF(2)(Dif)(KuevettenIndex), 2)
            ExRow(9) = Math.Round(Fn(0)(Dif)(KuevettenIndex), 4)
            ExRow(10) = Math.Round(Fn(1)(Dif)(KuevettenIndex), 4)
            ExRow(11) = LStern(Dif)(KuevettenIndex)
            ExRow(12) = aStern(Dif)(KuevettenIndex)
            ExRow(13) = bStern(Dif)(KuevettenIndex)
            ' Result copies the label text as shown at this moment, so lblErgebnis1 must already
            ' show the result for Dif.
            ExRow(14) = lblErgebnis1.Text
            ExRow(15) = Verduennungsfaktor
            ExRow(16) = MyParent.Get_Date_String
            ExRow(17) = MyParent.Get_Time_String
            ExRow(18) = MyParent._MN_User.User_Name
            ExRow(19) = MyParent._Geraet.LetzteSeriennummer
            ExTable.Rows.Add(ExRow)
        Catch ex As Exception
            WriteError("Sub ExportMeasurement, Dif = " & Dif.ToString(CI), ex)
        End Try
    End Sub

#End Region


#Region " Event-Funktionen "


    ''' <summary>
    ''' Unlike the other cuvette labels, this one reacts only when chkKuevettenkennung is unchecked.
    ''' It does not call SetGrey and does not change FirstCuvette.
    ''' </summary>
    Private Sub lblCal2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCal2.DoubleClick

        If chkKuevettenkennung.Checked = True Then Exit Sub

        ' ******************************************************************************
        ' Anzeige der aktuellen Küvette fett in grüner Schrift und
        ' Steuerung der aktuellen Küvette für das Kalibrieren
        ' ******************************************************************************

        Dim GrunColor As Color = Color.FromArgb(0, 210, 0)

        ' The state is read from the label colour itself. Green made with FromArgb(0, 210, 0) at
        ' the line below compares equal, so each double click flips between grey with _Is_2_mm
        ' False and green with _Is_2_mm True.
        If lblCal2.ForeColor = GrunColor Then

            lblCal2.Font = New Font("Arial", 8, FontStyle.Regular)
            lblCal2.ForeColor = Color.FromArgb(150, 150, 150)
            MyParent._Is_2_mm = False
        Else

            lblCal2.Font = New Font("Arial", 10, FontStyle.Bold)
            lblCal2.ForeColor = Color.FromArgb(0, 210, 0)
            MyParent._Is_2_mm = True
        End If
    End Sub

    Private Sub lblCal10_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCal10.DoubleClick

        ' These handlers work only while chkKuevettenkennung is checked, the opposite condition to
        ' lblCal2.
        If chkKuevettenkennung.Checked = False Then Exit Sub


        ' ******************************************************************************
        ' Anzeige der aktuellen Küvette fett in grüner Schrift und
        ' Steuerung der aktuellen Küvette für das Kalibrieren
        ' ******************************************************************************
        SetGrey()

        ' This string ends up in the Cuvette column written by ExportMeasurement.
        FirstCuvette = "10"

        lblCal10.Font = New Font("Arial", 10, FontStyle.Bold)
        lblCal10.ForeColor = Color.FromArgb(0, 210, 0)


    End Sub

    Private Sub lblCal50_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCal50.DoubleClick

        If chkKuevettenkennung.Checked = False Then Exit Sub


        ' ******************************************************************************
        ' Anzeige der aktuellen Küvette fett in grüner Schrift und
        ' Steuerung der aktuellen Küvette für das Kalibrieren
        ' ******************************************************************************
        SetGrey()

        FirstCuvette = "50"

        lblCal50.Font = New Font("Arial", 10, FontStyle.Bold)
        lblCal50.ForeColor = Color.FromArgb(0, 210, 0)


    End Sub

    Private Sub lblCal40_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCal40.DoubleClick

        If chkKuevettenkennung.Checked = False Then Exit Sub


        ' ******************************************************************************
        ' Anzeige der aktuellen Küvette fett in grüner Schrift und
        ' Steuerung der aktuellen Küvette für das Kalibrieren
        ' ******************************************************************************
        SetGrey()

        FirstCuvette = "40"

        lblCal40.Font = New Font("Arial", 10, FontStyle.Bold)
        lblCal40.ForeColor = Color.FromArgb(0, 210, 0)


    End Sub

    Private Sub lblCal20_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCal20.DoubleClick

        If chkKuevettenkennung.Checked = False Then Exit Sub


        ' ******************************************************************************
        ' Anzeige der aktuellen Küvette fett in grüner Schrift und
        ' Steuerung der aktuellen Küvette für das Kalibrieren
        ' ******************************************************************************
        SetGrey()

        FirstCuvette = "20"

        lblCal20.Font = New Font("Arial", 10, FontStyle.Bold)
        lblCal20.ForeColor = Color.FromArgb(0, 210, 0)


    End Sub

    Private Sub lblCal14_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCal14.DoubleClick

        If chkKuevettenkennung.Checked = False Then Exit Sub


        ' ******************************************************************************
        ' Anzeige der aktuellen Küvette fett in grüner Schrift und
        ' Steuerung der aktuellen Küvette für das Kalibrieren
        ' ******************************************************************************
        SetGrey()

        FirstCuvette = "14"

        lblCal14.Font = New Font("Arial", 10, FontStyle.Bold)
        lblCal14.ForeColor = Color.FromArgb(0, 210, 0)


    End Sub

#End Region

#Region " BackColor "

    ''' <summary>
    ''' Resets all six cuvette labels to 8 pt regular grey, including lblCal2. It leaves
    ''' MyParent._Is_2_mm unchanged, so after this call the next double click on lblCal2 turns it
    ''' green and sets the flag to True whatever it was before.
    ''' </summary>
    Private Sub SetGrey()

        ' ******************************** Schreibt die Küvette in Grau
        lblCal50.Font = New Font("Arial", 8, FontStyle.Regular)
        lblCal20.Font = New Font("Arial", 8, FontStyle.Regular)
        lblCal40.Font = New Font("Arial", 8, FontStyle.Regular)
        lblCal14.Font = New Font("Arial", 8, FontStyle.Regular)
        lblCal10.Font = New Font("Arial", 8, FontStyle.Regular)
        lblCal2.Font = New Font("Arial", 8, FontStyle.Regular)


        lblCal50.ForeColor = Color.FromArgb(150, 150, 150)
        lblCal20.ForeColor = Color.FromArgb(150, 150, 150)
        lblCal40.ForeColor = Color.FromArgb(150, 150, 150)
        lblCal14.ForeColor = Color.FromArgb(150, 150, 150)
        lblCal10.ForeColor = Color.FromArgb(150, 150, 150)
        lblCal2.ForeColor = Color.FromArgb(150, 150, 150)


    End Sub


#End Region

End Class
