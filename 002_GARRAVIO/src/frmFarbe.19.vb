' Part of the colour-measurement form. It keeps a favourites table of saved setting combinations,
' derives the white point and the spectral weighting arrays for the chosen light source and
' observer, opens a chromaticity chart window, and exports the result table. Favourites live in
' dtFavoriten and are shown through dvFavoriten, whose filtered order must match the list box
' positions. The lstLicht index and the rbt2Grad option drive Get_XYZnull and PrepareIntegral with
' the same index meanings. CheckFavoriteList has to run before cmdAddToList, because a new row
' writes the audit columns and DataRow.Item throws for a column the table lacks.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports Microsoft.Office.Interop
Imports GARRAVIO.clsService

Partial Friend Class frmFarbe
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Jagged array indexed by spectral row, each entry holding three observer weights taken from
    ''' dtGrad. It is only indexed here, never allocated, so it must already hold at least
    ''' MaxRowIndex+1 rows of three elements before PrepareIntegral runs; otherwise the indexing
    ''' throws and PrepareIntegral returns False.
    ''' </summary>
    Private SpektralWerte()() As Double

#Region "Function and Sub to Manage Favorite List"
    ''' <summary>
    ''' Upgrades the favourites schema in place and can be called repeatedly. Each audit column is
    ''' added only when missing, and only then are the existing rows backfilled, so running it twice
    ''' changes nothing. Backfilled rows get the current date string, creator "SYSTEM", a single
    ''' space for deleted_by and deleted_on, and False for deleted. An exception is logged and not
    ''' rethrown, so columns added before the failure stay in the table.
    ''' </summary>
    Private Sub CheckFavoriteList()
        Dim dCol As DataColumn = Nothing

        Try
            ' --- Check if table is Ok. If not, then re-create it. See, if we already created before
            ' --- "created" column, which is not in the decription. But this helps us not to re-set
            ' --- all stuff
            If Not dtFavoriten.Columns.Contains("created") Then
                ' -- Do create the column created, which is of type String
                dCol = New DataColumn("created", Type.GetType("System.String"))
                ' A freshly added column holds DBNull in every existing row, which is why each
                ' block below loops over the rows and fills them.
                dtFavoriten.Columns.Add(dCol)

                ' -- and set all columns to the machines date at presentation
                For i As Integer = 0 To dtFavoriten.Rows.Count - 1
                    dtFavoriten.Rows(i).Item("created") = MyParent.Get_Date_String
                Next
            End If ' END : If Not dtFavoriten.Columns.Contains("created") Then

            ' --- Check on creator id, which we call created_by (it may be customized, but it
            ' --- should agree with the created_by column in colorimetry table)
            If Not dtFavoriten.Columns.Contains("created_by") Then
                ' -- Do create the column created_by (may be a different name, but this is an internal
                ' -- default)
                dCol = New DataColumn("created_by", Type.GetType("System.String"))
                dtFavoriten.Columns.Add(dCol)

                ' -- unfortunately, an id of the destroying user is unavailable; the later two
                ' -- columns are set when he destroys a color favorite.
                For i As Integer = 0 To dtFavoriten.Rows.Count - 1
                    dtFavoriten.Rows(i).Item("created_by") = "SYSTEM"
                Next
            End If ' END : If Not dtFavoriten.Columns.Contains("created_by") Then

            ' --- and handle the three delete collumns
            If Not dtFavoriten.Columns.Contains("deleted_by") Then
                ' -- Do create the column deleted_by (may be a different name, but this is an internal
                ' -- default)
                dCol = New DataColumn("deleted_by", Type.GetType("System.String"))
                dtFavoriten.Columns.Add(dCol)

                ' -- columns are set when he destroys a color favorite.
                For i As Integer = 0 To dtFavoriten.Rows.Count - 1
                    ' A single space is used rather than an empty string, which matches what
                    ' cmdAddToList writes for new rows, so old and new undeleted rows look alike.
                    dtFavoriten.Rows(i).Item("deleted_by") = " "
                Next
            End If ' END : If Not dtFavoriten.Columns.Contains("deleted_by") Then


            If Not dtFavoriten.Columns.Contains("deleted_on") Then
                ' -- Do create the column deleted_on (may be a different name, but this is an internal
                ' -- default)
                dCol = New DataColumn("deleted_on", Type.GetType("System.String"))
                dtFavoriten.Columns.Add(dCol)

                ' -- columns are set when he destroys a color favorite.
                For i As Integer = 0 To dtFavoriten.Rows.Count - 1
                    dtFavoriten.Rows(i).Item("deleted_on") = " "
                Next
            End If ' END : If Not dtFavoriten.Columns.Contains("deleted_on") Then

            If Not dtFavoriten.Columns.Contains("deleted") Then
                ' -- Do create the column deleted (may be a different name, but this is an internal
                ' -- default)
                dCol = New DataColumn("deleted", Type.GetType("System.Boolean"))
                ' The Boolean type matters: the views built in the click handlers filter with
                ' "[deleted] = False", which compares this column as a boolean.
                dtFavoriten.Columns.Add(dCol)

                ' -- Fill them all with FALSE (none is deleted)
                For i As Integer = 0 To dtFavoriten.Rows.Count - 1
                    dtFavoriten.Rows(i).Item("deleted") = False
                Next
            End If ' END : If Not dtFavoriten.Columns.Contains("deleted") Then

        Catch ex As Exception
            WriteError("Sub CheckFavoriteList", ex)
        Finally
            dCol = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list box from dvFavoriten in view order, so list position i always refers to
    ''' dvFavoriten.Item(i). cmdDeleteFromList relies on this mapping to find the row to flag.
    ''' </summary>
    Private Sub FillFavoriteList()
        Dim FavName As String

        Try
            If lstFavoriten.Items.Count > 0 Then
                lstFavoriten.Items.Clear()
            End If

            FavName = String.Empty
            For i As Integer = 0 To dvFavoriten.Count - 1
                FavName = dvFavoriten.Item(i).Row("favorite_name").ToString()
                lstFavoriten.Items.Add(FavName)
            Next i

            ' Clears the selection and disables the reset button after a refresh, so no favourite
            ' appears active until the user picks one again.
            lstFavoriten.SelectedIndex = -1
            cmdDisableFavorite.Enabled = False

        Catch ex As Exception
            WriteError("Sub FillFavoriteList", ex)

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Caches the white point for the current light source and observer in the shared Xn, Yn and
    ''' Zn. The chart handler reads these to build the scale tables and the WhitePoint. On an
    ''' exception it returns False and leaves the previous values in place.
    ''' </summary>
    Private Function PrepareCieLab() As Boolean
        Try
            Dim XYZ() As Double = Get_XYZnull()

            Xn = XYZ(0)
            Yn = XYZ(1)
            Zn = XYZ(2)

        Catch ex As Exception
            WriteError("Function PrepareCieLab", ex)
            Return False
        End Try

        Return True
    End Function

#Region "Routines To Get The Light Source"
    ''' <summary>
    ''' Uses the current light-source selection. With nothing selected, SelectedIndex is -1, which
    ''' matches no branch of the overload, so the result is {0, 0, 0}.
    ''' </summary>
    Friend Function Get_XYZnull() As Double()
        Return Get_XYZnull(lstLicht.SelectedIndex)
    End Function

    ''' <summary>
    ''' Returns the X, Y and Z of the white point: row 0, 1 and 2 of Plab give X, Y and Z, and the
    ''' second index picks the illuminant/observer column. In most branches the 2° observer uses an
    ''' even column and the 10° observer the following odd one. For example, Index 1 with 10°
    ''' selected returns Plab(0)(1), Plab(1)(1) and Plab(2)(1). Index 6 returns 100 for all three
    ''' values regardless of observer. Index 7 takes the custom X and Z with Y fixed at 100. Any
    ''' index outside 0 to 8 leaves the zeros of the new array.
    ''' </summary>
    Friend Function Get_XYZnull(ByVal Index As Integer) As Double()
        Dim values(2) As Double

        values.Initialize()

        If Index = 0 Then 'A
            If rbt2Grad.Checked = True Then
                values(0) = Plab(0)(4)
                values(1) = Plab(1)(4)
                values(2) = Plab(2)(4)
            Else
                values(0) = Plab(0)(5)
                values(1) = Plab(1)(5)
                values(2) = Plab(2)(5)
            End If
        End If

        If Index = 1 Then 'D65
            If rbt2Grad.Checked = True Then
                values(0) = Plab(0)(0)
                values(1) = Plab(1)(0)
                values(2) = Plab(2)(0)
            Else
                values(0) = Plab(0)(1)
                values(1) = Plab(1)(1)
                values(2) = Plab(2)(1)
            End If
        End If

        If Index = 2 Then 'C
            If rbt2Grad.Checked = True Then
                values(0) = Plab(0)(2)
                values(1) = Plab(1)(2)
                values(2) = Plab(2)(2)
            Else
                values(0) = Plab(0)(3)
                values(1) = Plab(1)(3)
                values(2) = Plab(2)(3)
            End If
        End If

        If Index = 3 Then 'D50
            If rbt2Grad.Checked = True Then
                values(0) = Plab(0)(6)
                values(1) = Plab(1)(6)
                values(2) = Plab(2)(6)
            Else
                values(0) = Plab(0)(7)
                values(1) = Plab(1)(7)
                values(2) = Plab(2)(7)
            End If
        End If

        If Index = 4 Then 'D55
            If rbt2Grad.Checked = True Then
                values(0) = Plab(0)(8)
                values(1) = Plab(1)(8)
                values(2) = Plab(2)(8)
            Else
                values(0) = Plab(0)(9)
                values(1) = Plab(1)(9)
                values(2) = Plab(2)(9)
            End If
        End If

        If Index = 5 Then 'D75
            If rbt2Grad.Checked = True Then
                values(0) = Plab(0)(Trubgrenze)
                values(1) = Plab(1)(Trubgrenze)
                values(2) = Plab(2)(Trubgrenze)
            Else
                values(0) = Plab(0)(11)
                values(1) = Plab(1)(11)
                values(2) = Plab(2)(11)
            End If
        End If

        If Index = 6 Then 'F1
            values(0) = 100
            values(1) = 100
            values(2) = 100
        End If

        If Index = 7 Then 'Custom
            If rbt2Grad.Checked = True Then
                values(0) = customX2
                values(1) = 100
                values(2) = customZ2
            Else
                values(0) = customX10
                values(1) = 100
                values(2) = customZ10
            End If
        End If

        If Index = 8 Then 'FL11
            If rbt2Grad.Checked = True Then
                values(0) = Plab(0)(12)
                values(1) = Plab(1)(12)
                values(2) = Plab(2)(12)
            Else
                values(0) = Plab(0)(13)
                values(1) = Plab(1)(13)
                values(2) = Plab(2)(13)
            End If
        End If

        Return values
    End Function

    Friend Function Get_xyzn() As Double()
        Dim XYZ() As Double = Get_XYZnull()
        Dim xyzn(2) As Double

        xyzn(2) = XYZ(2) / (XYZ(0) + XYZ(1) + XYZ(2))

        Return xyzn
    End Function
#End Region

    ''' <summary>
    ''' Copies MaxRowIndex+1 rows of the FL11 intensity column and the dx/dy/dz observer deviations
    ''' into shared arrays, using the shared field row as a cursor. Both tables need at least that
    ''' many rows, or an exception stops the loop part way, is logged, and yields False with the
    ''' arrays only partly updated. Under Option Strict Off each cell converts implicitly to Double,
    ''' so a DBNull cell throws.
    ''' </summary>
    Private Function PrepareMetamericIndex() As Boolean
        Try
            For i As Integer = 0 To MaxRowIndex
                row = dtFL11.Rows(i)
                StrahlungFL11(i) = row.Item("Int")

                row = dtDevObs.Rows(i)
                DevObserver(i)(0) = row.Item("dx")
                DevObserver(i)(1) = row.Item("dy")
                DevObserver(i)(2) = row.Item("dz")

            Next i

        Catch ex As Exception
            WriteError("Function PrepareMetamericIndex", ex)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Loads the spectral power of the selected source into Strahlung and the observer functions
    ''' into SpektralWerte, using the same index meanings as Get_XYZnull so the weighting agrees
    ''' with the white point. StrahlungA is filled from column SA every time, whichever source is
    ''' chosen. Index 6 gives a flat 100, and index 7 copies CustomS. Index 8 copies StrahlungFL11,
    ''' so PrepareMetamericIndex must have filled that array first, or stale or zero values are
    ''' used.
    ''' </summary>
    Private Function PrepareIntegral() As Boolean
        Try
            For i As Integer = 0 To MaxRowIndex
                row = dtSF.Rows(i)

                StrahlungA(i) = row.Item("SA")
            Next

            ' Index 0 reuses the StrahlungA values loaded just above instead of reading dtSF
            ' again.
            If lstLicht.SelectedIndex = 0 Then
                For i As Integer = 0 To MaxRowIndex
                    Strahlung(i) = StrahlungA(i)
                Next
            End If

            If lstLicht.SelectedIndex = 1 Then
                For i As Integer = 0 To MaxRowIndex
                    row = dtSF.Rows(i)

                    Strahlung(i) = row.Item("SD65")
                Next
            End If

            If lstLicht.SelectedIndex = 2 Then
                For i As Integer = 0 To MaxRowIndex
                    row = dtSF.Rows(i)

                    Strahlung(i) = row.Item("SC")
                Next
            End If

            If lstLicht.SelectedIndex = 3 Then
                For i As Integer = 0 To MaxRowIndex
                    row = dtSF.Rows(i)

                    Strahlung(i) = row.Item("SD50")
                Next
            End If

            If lstLicht.SelectedIndex = 4 Then
                For i As Integer = 0 To MaxRowIndex
                    row = dtSF.Rows(i)

                    Strahlung(i) = row.Item("SD55")
                Next
            End If

            If lstLicht.SelectedIndex = 5 Then
                For i As Integer = 0 To MaxRowIndex
                    row = dtSF.Rows(i)

                    Strahlung(i) = row.Item("SD75")
                Next
            End If

            If lstLicht.SelectedIndex = 6 Then
                For i As Integer = 0 To MaxRowIndex
                    Strahlung(i) = 100
                Next
            End If

            If lstLicht.SelectedIndex = 7 Then 'Custom
                For i As Integer = 0 To MaxRowIndex
                    Strahlung(i) = CustomS(i)
                Next
            End If

            If lstLicht.SelectedIndex = 8 Then 'FL11
                For i As Integer = 0 To MaxRowIndex
                    Strahlung(i) = StrahlungFL11(i)
                Next
            End If

            ' The observer option picks the 2° columns (X2, Y2, Z2) or the 10° columns (X10, Y10,
            ' Z10) of dtGrad.
            If rbt2Grad.Checked = True Then
                For i As Integer = 0 To MaxRowIndex
                    row = dtGrad.Rows(i)

                    SpektralWerte(i)(0) = row.Item("X2")
                    SpektralWerte(i)(1) = row.Item("Y2")
                    SpektralWerte(i)(2) = row.Item("Z2")
                Next
            Else
                For i As Integer = 0 To MaxRowIndex
                    row = dtGrad.Rows(i)

                    SpektralWerte(i)(0) = row.Item("X10")
                    SpektralWerte(i)(1) = row.Item("Y10")
                    SpektralWerte(i)(2) = row.Item("Z10")
                Next
            End If

        Catch ex As Exception
            WriteError("Sub PrepareIntegral", ex)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Handles both the picture double-click and the chart button. It builds the observer spectrum
    ''' and picks a standard scale table by lstFarbmessung index. It then opens a new
    ''' frmNormfarbtafel as an MDI child and feeds it its inputs in stages, waiting for Busy to
    ''' clear between stages. For example, index 5 calls Get_Pt_Table(Xn, Zn, FirstCuvette) and
    ''' labels it "Hazen / PtCo".
    ''' </summary>
    Private Sub PictureBox1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PictureBox1.DoubleClick, cmdNormfarbtafel.Click
        Dim i As Integer
        ' Sized by dtGrad's row count but filled only up to MaxRowIndex. Entries past that index
        ' keep the {0, 0, 0} set in the loop below, and a MaxRowIndex beyond the row count throws.
        Dim Spektrum(dtGrad.Rows.Count - 1)() As Double
        Dim Farbpunkt() As Double
        Dim Message As String
        Dim NormTafel()() As Double = Nothing

        Try
            Message = String.Empty
            For i = 0 To dtGrad.Rows.Count - 1
                Spektrum(i) = New Double() {0, 0, 0}
            Next

            ' Without a measurement, Xn, Yn and Zn may not match the current light source, so they
            ' are refreshed before the scale tables and the white point use them.
            If Not IsCalculated Then PrepareCieLab()

            ' Indices not tested here leave NormTafel as Nothing and Message empty, so no scale
            ' table is handed to the chart further down.
            If lstFarbmessung.SelectedIndex = 6 Then 'Gardner
                NormTafel = Farbrechner.Get_Gardner_Table
                Message = "Gardner"
            End If

            If lstFarbmessung.SelectedIndex = 8 Then 'Iodine
                NormTafel = Farbrechner.Iodine(Xn, Zn, FirstCuvette)
                Message = "Iodine"
            End If

            If lstFarbmessung.SelectedIndex = 5 Then 'Hazen PtCo
                NormTafel = Farbrechner.Get_Pt_Table(Xn, Zn, FirstCuvette)
                Message = "Hazen / PtCo"
            End If

            If lstFarbmessung.SelectedIndex = 16 Then 'Hazen Ph. Eur. Erweiterung 07.02.07
                NormTafel = Farbrechner.Get_Ph_Eur_Table(Xn, Zn)
                Message = "Ph. Eur."
            End If

            If lstFarbmessung.SelectedIndex = 7 Then 'Saybolt
                NormTafel = clsColor.Get_Saybolt_Table
                Message = "Saybolt"
            End If

            If lstFarbmessung.SelectedIndex = 10 Then 'ASTM
                NormTafel = clsColor.Get_ASTM_Table
                Message = "ASTM"
            End If

            If lstFarbmessung.SelectedIndex = 11 Then 'ADMI
                NormTafel = Farbrechner.Get_ADMI_Table(Xn, Yn, FirstCuvette)
                Message = "ADMI"
            End If

            If rbt2Grad.Checked = True Then
                For i = 0 To MaxRowIndex
                    row = dtGrad.Rows(i)
                    Spektrum(i)(0) = row.Item("X2")
                    Spektrum(i)(1) = row.Item("Y2")
                    Spektrum(i)(2) = row.Item("Z2")
                Next
            Else
                For i = 0 To MaxRowIndex
                    row = dtGrad.Rows(i)
                    Spektrum(i)(0) = row.Item("X10")
                    Spektrum(i)(1) = row.Item("Y10")
                    Spektrum(i)(2) = row.Item("Z10")
                Next
            End If

            ' A new chart instance is created on each call and replaces the reference held in
            ' Farbtafel.
            Farbtafel = New frmNormfarbtafel

            Farbtafel.SetMyParent = MyParent

            Farbtafel.MdiParent = MyParent
            Farbtafel.SetMyParentForm = Me

            Farbtafel.StartPosition = FormStartPosition.Manual
            Farbtafel.Location = New Point(0, 0)
            ' Without a measurement the chart starts at L 100, a 0, b 0 and later converts Lab to
            ' Yxy. Otherwise the last element of Messung supplies Y, x and y, formatted with the
            ' CI culture, and the chart later converts Yxy to Lab.
            If Not IsCalculated Then
                Farbtafel.txtL.Text = "100.00"
                Farbtafel.txtA.Text = "0.00"
                Farbtafel.txtB.Text = "0.00"
            Else
                With Messung(Messung.GetUpperBound(0))
                    Farbtafel.txtGY.Text = .Y.ToString("##0.00", CI)
                    Farbtafel.txtX.Text = .xx.ToString("##0.0000", CI)
                    Farbtafel.txtY.Text = .yy.ToString("##0.0000", CI)
                End With
            End If
            Farbtafel.Max_Y = 100
            Farbtafel.Show()
            If MyParent._Software.UseFontChecker Then
                MyParent.CheckFormFonts(Farbtafel.Controls, Farbtafel.Text)
            End If

            ' DoEvents keeps the message loop running while the chart sets itself up. The next
            ' input is only assigned once Busy reports False, and the same wait follows each later
            ' stage.
            Do
                Application.DoEvents()
            Loop While Farbtafel.Busy

            Farbtafel.Sample = txtProbe.Text

            If rbt2Grad.Checked Then
                Farbtafel.Observer = "CIE 1931 2°"
            Else
                Farbtafel.Observer = "CIE 1964 10°"
            End If

            ' -99 in AktuellesLicht means no source was set explicitly. The list index is then
            ' passed on with indices 1 and 2 swapped. For example, list index 1 gives Light_Source
            ' 2, index 2 gives 1, and any other index passes through unchanged.
            If AktuellesLicht = -99 Then
                If lstLicht.SelectedIndex = 1 Then
                    Farbtafel.Light_Source = 2
                ElseIf lstLicht.SelectedIndex = 2 Then
                    Farbtafel.Light_Source = 1
                Else
                    Farbtafel.Light_Source = lstLicht.SelectedIndex
                End If
            Else
                Farbtafel.Light_Source = AktuellesLicht
            End If

            Farbtafel.Results = Messung
            Farbtafel.Spectrum = Spektrum

            Do
                Application.DoEvents()
            Loop While Farbtafel.Busy

            If Message <> String.Empty Then
                Farbtafel.Scale_Name = Message
                ' The scale table is stored under the scale's own list index and is only passed
                ' when a scale branch above matched.
                Farbtafel.Norm_Color_Table(lstFarbmessung.SelectedIndex) = NormTafel
            End If

            ' This array is reused below as the reference point, where up to all three of its
            ' elements are overwritten.
            Farbpunkt = New Double() {Xn, Yn, Zn}
            Farbtafel.WhitePoint = Farbpunkt

            Do
                Application.DoEvents()
            Loop While Farbtafel.Busy

            If Not IsCalculated Then
                Farbtafel.Lab_To_Yxy()
            Else
                ' In delta mode, the reference point comes from Fn at the current cuvette index
                ' when VarPos is 1 and no reference is selected. A selected reference takes
                ' priority and uses elements 5 to 7 of ColorRefValues. If neither case applies,
                ' the white point values are passed on.
                If chkDelta.Checked Then
                    If VarPos = 1 And Not RefIsSelected Then
                        Farbpunkt(0) = Fn(0)(0)(KuevettenIndex)
                        Farbpunkt(1) = Fn(1)(0)(KuevettenIndex)
                        Farbpunkt(2) = Fn(2)(0)(KuevettenIndex)
                    End If
                    If RefIsSelected Then
                        Farbpunkt(0) = ColorRefValues(5)
                        Farbpunkt(1) = ColorRefValues(6)
                        Farbpunkt(2) = ColorRefValues(7)
                    End If
                    Farbtafel.ReferencePoint = Farbpunkt
                End If
                Farbtafel.Yxy_To_Lab(True)

            End If

            Do
                Application.DoEvents()
            Loop While Farbtafel.Busy

            ' Only after every input has been delivered does the chart get its CIE 1931 option and
            ' leave loading mode.
            Farbtafel.rdbCIE1931.Checked = True
            Farbtafel.Is_Loading = False

        Catch ex As Exception
            WriteError("Sub Sub PictureBox1_DoubleClick", ex)
        Finally
            Spektrum = Nothing
            NormTafel = Nothing
            Spektrum = Nothing
            NormTafel = Nothing
        End Try
    End Sub

#Region "CommandButtonClick that handles the clickevent of buttons"
    'Favoritenliste
    Private Sub cmdAddToList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddToList.Click
        ' Builds a favourite row from the current form settings. An empty or cancelled name beeps
        ' and exits before NewRow. The cell-size prompts can also abort with a beep; in that case
        ' the new row was never added, so nothing changes. On success the row goes into the table
        ' and the list, and the view is rebuilt with the deleted filter.
        Dim FavRow As DataRow = Nothing
        Dim FavoritenName As String
        Dim CellSize As String
        Dim FavText As String
        Dim outText As String

        Try
            FavoritenName = String.Empty
            FavText = MyParent._lang.GetLangVal("frmFarbe", "FavoritenNamen")
            Using TIB As New clsTopMostInputBox()
                TIB.SetMyParent = MyParent
                FavoritenName = TIB.Show(FavText, "Favorite Name", lstFarbmessung.Text).Trim()
            End Using
            If FavoritenName = String.Empty Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            FavRow = dtFavoriten.NewRow

            ' Appends the scale name when the given name does not already contain it, using an
            ' ordinal comparison. For example, "Daily" with scale "Gardner" becomes "Daily
            ' (Gardner)".
            If FavoritenName.IndexOf(lstFarbmessung.Text, StringComparison.Ordinal) < 0 Then
                FavoritenName = FavoritenName & " (" & lstFarbmessung.Text & ")"
            End If

            With FavRow
                .Item("favorite_name") = FavoritenName
                .Item("lst_color") = lstFarbmessung.SelectedIndex
                .Item("lst_light") = lstLicht.SelectedIndex
                .Item("lst_integration") = lstIntegration.SelectedIndex
                .Item("lst_klett") = lstKlettFilter.SelectedIndex
                .Item("cell_determination") = chkKuevettenkennung.Checked
                .Item("only_present_protocol") = chkPresentReport.Checked
                .Item("use_sample_list") = chkUseList.Checked
                .Item("rgb") = chkRGB.Checked
                .Item("lab") = chkLAB.Checked
                .Item("is_two_grad") = rbt2Grad.Checked

                CellSize = String.Empty
                ' With cell detection on, a detected size whose Val is below 10 triggers a prompt;
                ' Val of non-numeric text is 0, so it prompts too. Without detection, a
                ' FirstCuvette below 2 prompts, otherwise its trimmed text is stored. An empty
                ' prompt result or "-99" aborts.
                If chkKuevettenkennung.Checked = True Then
                    CellSize = MM_Is_Set()
                    If Val(CellSize) < 10 Then
                        'Falls Qualitätsfallen / Woche oder Quali/Flow
                        CellSize = Get_Cell_Size()
                        If CellSize <> String.Empty And CellSize <> "-99" Then
                            .Item("cell_size") = CellSize
                        Else
                            System.Media.SystemSounds.Hand.Play()
                            Exit Sub
                        End If
                    Else
                        .Item("cell_size") = CellSize
                    End If
                Else 'KeineKuevettenkennung
                    If Val(FirstCuvette) < 2 Then
                        CellSize = Get_Cell_Size()
                        If CellSize <> String.Empty And CellSize <> "-99" Then
                            .Item("cell_size") = CellSize
                        Else
                            System.Media.SystemSounds.Hand.Play()
                            Exit Sub
                        End If
                    Else
                        .Item("cell_size") = FirstCuvette.Trim
                    End If
                End If
                .Item("created") = MyParent.Get_Date_String
                .Item("created_by") = MyParent._MN_User.User_Name
                .Item("deleted_by") = " "
                .Item("deleted_on") = " "
                .Item("deleted") = False
            End With
            dtFavoriten.Rows.Add(FavRow)

            ' --- adds the selected Favorite to list
            lstFavoriten.Items.Add(FavoritenName)

            ' Commits the pending row states in the table before a new view is built from it.
            dtFavoriten.AcceptChanges()
            ' Replacing the view ensures dvFavoriten includes the new row and the deleted filter
            ' is applied again. With no sort set, the view keeps table order, so the row appended
            ' to the list stays at the matching position.
            dvFavoriten = New DataView(dtFavoriten)
            ' --- Now, the new data view has to filter the deleted
            dvFavoriten.RowFilter = "[deleted] = False"

            outText = " --- user " & MyParent._MN_User.User_Name _
                     & " saved color favorite " & FavoritenName
            MyParent._Writer.Save_Message = outText
            MyParent._Log_Writer.WriteLog(outText, 4, 1090)

        Catch ex As Exception
            WriteError("Sub cmdAddToList_Click", ex)
        Finally
            row = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Soft-deletes the selected favourite. Holding exactly Ctrl as an authenticated administrator
    ''' runs UndeleteFavorites instead. Otherwise a selection, administrator rights and a Yes
    ''' confirmation are required. The row stays in the table with its deleted_by, deleted_on and
    ''' deleted columns filled, and the filtered view then hides it.
    ''' </summary>
    Private Sub cmdDeleteFromList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteFromList.Click
        Dim iAnswer As Integer
        ' renamed row to tDataRow, to avoid confusion with frmAdmin.row which
        ' is of type DataGridViewRow ==> Get_Cell_Size Error 
        Dim tDataRow As DataRow = Nothing
        Dim saveMessage As String
        Dim NachrichtenText As String = String.Empty
        Dim DeleteText As String = String.Empty
        Dim DeleteName As String = String.Empty


        Try
            ' Comparison binds tighter than And, so this reads (ModifierKeys = Control) And admin
            ' And authenticated. Ctrl combined with another modifier does not match.
            If Control.ModifierKeys = Keys.Control And MyParent._MN_User.Is_Administrator And MyParent._MN_User.Is_Authenticated Then
                ' --- Here, you may re-activate the deleted favorities
                UndeleteFavorites()
                Exit Sub
            End If

            ' --- here, we hold a string for the Message strings; added later with 7.0.0.35
            Dim outText As String = String.Empty
            If lstFavoriten.SelectedIndex < 0 Then Exit Sub
            ' --- Keep the text of the favorite to delete it
            DeleteName = lstFavoriten.Text
            If MyParent._MN_User.Is_Administrator = False Then
                ' --- User have no rights to delete a favorite
                NachrichtenText = MyParent._lang.GetLangVal("frmFarbe", "NoRights")
                MessageBox.Show(NachrichtenText, _
                                MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' --- Here, MNUser have administrator rights to delete a favorite
            DeleteText = MyParent._lang.GetLangVal("frmFarbe", "Favoriten Loeschen")
            iAnswer = MessageBox.Show( _
                                DeleteText, _
                                MyParent._lang.GetLangVal("General", "MessageBox Warnung"), _
                                MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Exclamation)
            If iAnswer = DialogResult.No Then Exit Sub

            ' --- Delete the value in the database and remove from list
            ' --- the selected index in the list is the same as the one in the view
            ' --- because of some differences in lstFavoriten and dvFavoriten, we created
            ' --- a row with "index at lstFavoriten" and "name at dvFavoriten". These might differ
            ' --- when the user destroys the first one ==> deletes the wrong one from database.
            tDataRow = dvFavoriten.Item(lstFavoriten.SelectedIndex).Row
            saveMessage = "frmFarbe : User " & MyParent._MN_User.User_Name _
                              & " deleted favorite " & lstFavoriten.Text.Trim
            MyParent._Writer.Save_Message = saveMessage
            ' --- because now, we do not destroy the record, here we can fill the three
            ' --- deleting columns and use them within an undelete routine for admin user
            tDataRow.Item("deleted_by") = MyParent._MN_User.User_Name
            tDataRow.Item("deleted_on") = MyParent.Get_Date_String
            tDataRow.Item("deleted") = True
            dtFavoriten.AcceptChanges()

            outText = " --- user " & MyParent._MN_User.User_Name _
                     & " deleted color favorite " & DeleteName
            MyParent._Writer.Save_Message = outText
            MyParent._Log_Writer.WriteLog(outText, 4, 1095)

            ' --- after deleting the record we have to create a new view of fresh data, 
            ' --- because deleting the record calls for deleting at db and at the data view.
            ' --- To fix this issue and to hopefully NOT to get exceptions, a new fresh view
            ' --- is created and filled to the list.
            dvFavoriten = New DataView(dtFavoriten)
            ' Rebuilding the view and then the list keeps list positions aligned with the filtered
            ' rows, now that the flagged row is hidden.
            dvFavoriten.RowFilter = "[deleted] = False"
            FillFavoriteList()

        Catch ex As Exception
            WriteError("Sub cmdDeleteFromList_Click", ex)
        Finally
            row = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Resets the favourite selection and calls SetGrey. The list index is cleared after the text,
    ''' so no favourite remains selected.
    ''' </summary>
    Private Sub cmdDisableFavorite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDisableFavorite.Click
        cmdDisableFavorite.Enabled = False
        lstFavoriten.Text = String.Empty
        lstFavoriten.SelectedIndex = -1
        SetGrey()
    End Sub

    Private Sub cmdStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStop.Click
        ' Unchecking the list option is the whole stop action in this handler.
        chkUseList.Checked = False
    End Sub

    Private Sub cmdShowColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShowColor.Click
        ' Prints only when a result exists: document 1 when Lab output is checked, document 0
        ' otherwise.
        If IsCalculated Then
            If chkLAB.Checked Then
                Print_Document(1)
            Else
                Print_Document(0)
            End If
        End If
    End Sub

    Private Sub cmdWeiter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdWeiter.Click
        ' Only sets the shared Abbrechen flag; this handler does nothing else.
        Abbrechen = True
    End Sub

    ''' <summary>
    ''' Exports ExTable through SaveOfficeTable. The cmdExcel and cmdOpenOffice handlers differ only
    ''' in the second argument, True here and False there. A DataTable can belong to only one
    ''' DataSet, so a table already in one is exported through its existing set rather than added to
    ''' a new one. IsSaved is set only when the call returns without an exception.
    ''' </summary>
    Private Sub cmdExcel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExcel.Click
        Try
            ExTable.TableName = MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe")
            If ExTable.DataSet Is Nothing Then
                Using ExcelDataSet As New DataSet
                    ' --- moved here from frmHaupt
                    ExcelDataSet.Locale = CI
                    ExcelDataSet.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(ExcelDataSet, True, MyParent.Export_Data_Path, True)
                End Using ' --- End of ExcelDataSet
            Else
                ' --- moved here from frmHaupt
                Using ExcelDataSet As DataSet = ExTable.DataSet
                    MyParent.SaveOfficeTable(ExcelDataSet, True, MyParent.Export_Data_Path, True)
                End Using
            End If

            IsSaved = True

        Catch ex As Exception
            WriteError("Sub cmdExcel_Click", ex)
        End Try
    End Sub

    Private Sub cmdOpenOffice_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenOffice.Click
        Try
            ' Same flow as the Excel export. The False second argument is the only difference.
            ExTable.TableName = MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe")
            If ExTable.DataSet Is Nothing Then
                Using ExcelDataSet As New DataSet
                    ExcelDataSet.Locale = CI
                    ExcelDataSet.Tables.Add(ExTable)
                    MyParent.SaveOfficeTable(ExcelDataSet, False, MyParent.Export_Data_Path, True)
                End Using ' ---  End of ExcelDataSet
            Else
                ' --- moved here from frmHaupt
                Using ExcelDataSet As DataSet = ExTable.DataSet
                    MyParent.SaveOfficeTable(ExcelDataSet, False, MyParent.Export_Data_Path, True)
                End Using
            End If

            IsSaved = True

        Catch ex As Exception
            WriteError("Sub cmdOpenOffice_Click", ex)
        End Try
    End Sub

#End Region
End Class
