' Manages the colour-measurement form's reference records, measurement record, keyboard shortcuts,
' cell-size helpers and batch sample runs. CheckCieLabRefs brings the reference table in dsRef up
' to the current column set, and SaveCieLabRefs writes dsRef encrypted to CieLabRefPfad.
' FillRefList rebuilds the reference list box and the RefNames array, which IsRefNameDouble then
' searches. Each cell size is shown by the ForeColor of the lblCal labels, where a green of (0,
' 210, 0) marks a cell that has a zero measurement; MM_Is_Set and Is_Zero_Measured read that state
' back. RunSampleList feeds ListTable rows one by one into cmdOK_Click, the same handler the Enter
' key triggers in txtProbe.
Imports System.Data.OracleClient
Imports System.Text
Imports Microsoft.VisualBasic.DateAndTime
Imports System.IO
Imports System.Drawing.Drawing2D

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

#Region " ### Global Variables "

#Region "Farbmessung"

#End Region

#Region "Referenzen"

#End Region

    '...auch ansteuern zu können

#End Region

#Region "Hilfsfunktionen"

#Region "Commands"

#Region "Referenzen"

    ''' <summary>
    ''' Returns True once dtRef has been set to the first table of dsRef and every expected column
    ''' exists, and False on a missing table or any exception. Legacy column names are renamed in
    ''' place, and each missing column is added and filled for all existing rows, so later code can
    ''' read these fields without checking for them.
    ''' </summary>
    Private Function CheckCieLabRefs() As Boolean

        Try

            dtRef = dsRef.Tables(0)

            If dtRef Is Nothing Then Return False

            ' The rename keeps the row values and only changes the key that later code reads.
            If dtRef.Columns.Contains("REF_HUF") Then
                Dim tmpCol As DataColumn = dtRef.Columns("REF_HUF")
                tmpCol.ColumnName = "REF_HUV"
            End If

            If dtRef.Columns.Contains("REF_fHUF") Then
                Dim tmpCol As DataColumn = dtRef.Columns("REF_fHUF")
                tmpCol.ColumnName = "REF_fHUV"
            End If

            If Not dtRef.Columns.Contains("DE_Type_Index") Then

                Dim tmpColumn As New DataColumn("DE_Type_Index", Type.GetType("System.Int32"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    dtRef.Rows(i)("DE_Type_Index") = 0

                Next

            End If

            If Not dtRef.Columns.Contains("CREATED") Then

                Dim tmpColumn As New DataColumn("CREATED", Type.GetType("System.String"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    ' Get_Date_String is called once per row, so rows converted in the same pass
                    ' can carry different strings if the clock moves on.
                    dtRef.Rows(i)("CREATED") = MyParent.Get_Date_String

                Next

            End If

            If Not dtRef.Columns.Contains("CREATED_BY") Then

                Dim tmpColumn As New DataColumn("CREATED_BY", Type.GetType("System.String"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    dtRef.Rows(i)("CREATED_BY") = "SYSTEM"

                Next

            End If

            If Not dtRef.Columns.Contains("DELETED_BY") Then

                Dim tmpColumn As New DataColumn("DELETED_BY", Type.GetType("System.String"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    dtRef.Rows(i)("DELETED_BY") = " "

                Next

            End If

            If Not dtRef.Columns.Contains("DELETED_ON") Then

                Dim tmpColumn As New DataColumn("DELETED_ON", Type.GetType("System.String"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    dtRef.Rows(i)("DELETED_ON") = " "

                Next

            End If

            If Not dtRef.Columns.Contains("DELETED") Then

                Dim tmpColumn As New DataColumn("DELETED", Type.GetType("System.Boolean"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    dtRef.Rows(i)("DELETED") = False

                Next

            End If

            ' Only the X column is checked. Its presence is taken to mean the whole X/Y/Z triple
            ' exists, so a table holding X_FL11 without Y_FL11 or Z_FL11 is left as it is.
            If Not dtRef.Columns.Contains("X_FL11") Then

                Dim tmpColumn As New DataColumn("X_FL11", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                tmpColumn = New DataColumn("Y_FL11", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                tmpColumn = New DataColumn("Z_FL11", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    ' Rows that existed before the column was added get -99. The same placeholder
                    ' is used for every numeric column added below.
                    dtRef.Rows(i)("X_FL11") = -99
                    dtRef.Rows(i)("Y_FL11") = -99
                    dtRef.Rows(i)("Z_FL11") = -99

                Next

            End If

            If Not dtRef.Columns.Contains("REF_L99") Then

                Dim tmpColumn As New DataColumn("REF_L99", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                tmpColumn = New DataColumn("REF_A99", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                tmpColumn = New DataColumn("REF_B99", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    dtRef.Rows(i)("REF_L99") = -99
                    dtRef.Rows(i)("REF_A99") = -99
                    dtRef.Rows(i)("REF_B99") = -99

                Next

            End If

            If Not dtRef.Columns.Contains("REF_XDEV") Then

                Dim tmpColumn As New DataColumn("REF_XDEV", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                tmpColumn = New DataColumn("REF_YDEV", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                tmpColumn = New DataColumn("REF_ZDEV", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    dtRef.Rows(i)("REF_XDEV") = -99
                    dtRef.Rows(i)("REF_YDEV") = -99
                    dtRef.Rows(i)("REF_ZDEV") = -99

                Next

            End If

            If Not dtRef.Columns.Contains("REF_XA") Then

                Dim tmpColumn As New DataColumn("REF_XA", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                tmpColumn = New DataColumn("REF_YA", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                tmpColumn = New DataColumn("REF_ZA", Type.GetType("System.Double"))

                dtRef.Columns.Add(tmpColumn)

                For i As Integer = 0 To dtRef.Rows.Count - 1

                    dtRef.Rows(i)("REF_XA") = -99
                    dtRef.Rows(i)("REF_YA") = -99
                    dtRef.Rows(i)("REF_ZA") = -99

                Next

            End If

            Return True

        Catch ex As Exception
            WriteError("Function CheckCieLabRefs", ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Saves dsRef as text: XML, then encryption, then a three-character marker, then the hash of
    ''' the encrypted text. Errors are only logged, so the caller cannot tell whether the file was
    ''' written.
    ''' </summary>
    Private Sub SaveCieLabRefs()

        Try

            Dim encCieLabRefPfad As String

            Dim CieLabRefText As String

            Dim enc1252 As Encoding

            Dim MyVersion As String

            Dim MD5Hash As String

            encCieLabRefPfad = frmUVIS.Data_Path & "\cielab\tmp.xml"

            enc1252 = Encoding.GetEncoding("windows-1252")

            ' The temporary file is removed first so the XML write does not mix with leftovers
            ' from an earlier save.
            If File.Exists(encCieLabRefPfad) Then File.Delete(encCieLabRefPfad)

            MyParent._Writer.DS_Save_XML(encCieLabRefPfad, dsRef, enc1252)

            ' The XML is read back with the same windows-1252 encoding it was written with, so the
            ' text handed to the encryptor matches the file byte for byte.
            CieLabRefText = MyParent._Writer.ReadText(encCieLabRefPfad, FileMode.Open, enc1252)

            File.Delete(encCieLabRefPfad)

            MyParent._Encryptor.Set_Data = CieLabRefText

            MyParent._Encryptor.Encrypt()

            CieLabRefText = MyParent._Encryptor.Get_Data

            MyVersion = ChrW(1) & ChrW(1) & ChrW(1)

            ' The hash is computed over the encrypted text only, before the marker is appended.
            ' Any reader has to split off the marker and the hash before checking it.
            MD5Hash = MyParent.CreateHash(CieLabRefText)

            CieLabRefText += MyVersion

            CieLabRefText += MD5Hash

            ' FileMode.Create replaces any existing reference file in full.
            MyParent._Writer.SaveText(CieLabRefText, CieLabRefPfad, FileMode.Create, enc1252)

        Catch ex As Exception
            WriteError("Sub SaveCieLabRefs", ex)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds lstRef and RefNames from dvRef in view order. When dvRef is empty it returns early
    ''' and leaves the list box and its enabled state unchanged.
    ''' </summary>
    Private Sub FillRefList()

        Try

            If dvRef.Count > 0 Then
                Intern = True
                chkDelta.Enabled = True
                lstRef.Enabled = True
                Intern = False
            Else
                Exit Sub
            End If

            lstRef.Items.Clear()

            For i As Integer = 0 To dvRef.Count - 1
                rowRef = dvRef.Item(i).Row
                ' The first entry of RefFieldNames names the column that holds the display name.
                ' RefNames must have at least dvRef.Count slots, or the resulting index error is
                ' caught and logged.
                RefNames(i) = rowRef.Item(RefFieldNames(0)).ToString.Trim
                lstRef.Items.Add(RefNames(i))
            Next

            ' Sorting after filling reorders the list box. Its positions then need not match the
            ' RefNames indices, which stay in view order.
            lstRef.Sorted = True

        Catch ex As Exception
            WriteError("Sub FillRefList", ex)
        End Try

    End Sub

    ''' <summary>
    ''' While only Ctrl is held, the spectrum and save-reference buttons switch to their alternate
    ''' images and tooltips. KeyUp switches them back once Ctrl is no longer the only modifier held.
    ''' </summary>
    Private Sub frmFarbe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            ' The comparison uses equality, so Ctrl together with Shift or Alt does not count.
            If Control.ModifierKeys = Keys.Control Then

                cmdSpektrum.Image = My.Resources.deltaanalyse
                ToolTip1.SetToolTip(cmdSpektrum, MyParent._lang.GetLangVal("frmFarbe", "DeltaanAlyse"))
                cmdSaveRef.Image = My.Resources.smallpen
                ToolTip1.SetToolTip(cmdSaveRef, MyParent._lang.GetLangVal("frmFarbe", "ToolTipEditRef"))

            End If

            ' During a running measurement with cuvette identification checked, Enter sets the
            ' Abbrechen flag. The key is suppressed so it does not also reach the focused control.
            If MessungLaeuft AndAlso chkKuevettenkennung.Checked AndAlso e.KeyCode = Keys.Enter Then

                e.SuppressKeyPress = True
                Abbrechen = True

            End If

        Catch ex As Exception
            WriteError("Sub frmFarbe_KeyDown, e.KeyCode = " & e.KeyCode.ToString, ex)
        End Try

    End Sub

    Private Sub frmFarbe_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        Try

            If Not Control.ModifierKeys = Keys.Control Then

                cmdSpektrum.Image = My.Resources.spektrum
                ToolTip1.SetToolTip(cmdSpektrum, MyParent._lang.GetLangVal("frmFarbe", "Spektrum"))
                cmdSaveRef.Image = My.Resources.smallgreenarrowright2
                ToolTip1.SetToolTip(cmdSaveRef, MyParent._lang.GetLangVal("frmFarbe", "ToolTipSaveRef"))

            End If

        Catch ex As Exception
            WriteError("Sub frmFarbe_KeyUp, e.KeyCode = " & e.KeyCode.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Holding F4 in the sample field sets ShowSecret. The double-click handler checks this flag,
    ''' and KeyUp clears it.
    ''' </summary>
    Private Sub txtProbe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProbe.KeyDown

        If e.KeyCode = Keys.F4 Then ShowSecret = True

    End Sub

    Private Sub txtProbe_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProbe.KeyUp

        Try

            If e.KeyCode = Keys.F4 Then ShowSecret = False

            ' Enter only submits when the sample name is not empty, and it calls the OK handler
            ' directly with a fresh EventArgs.
            If Not txtProbe.Text = String.Empty Then
                If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
                    cmdOK_Click(sender, New System.EventArgs)
                End If
            End If

        Catch ex As Exception
            WriteError("Sub txtProbe_KeyUp, e.KeyCode = " & e.KeyCode.ToString, ex)
        End Try

    End Sub

    Private Sub txtICUMSA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtICUMSA.TextChanged
        If Not txtICUMSA.Text.Trim = String.Empty Then
            MyParent.SetControlWindow(txtICUMSA)
        End If
    End Sub

    ''' <summary>
    ''' Copies the values for the current position VarPos and the chosen cell into Messung(Counter).
    ''' It does nothing while KuevettenIndex is -99, the value GetKuevettenIndex returns for an
    ''' unknown cell.
    ''' </summary>
    Private Sub FillMeasurement()

        Try

            If KuevettenIndex = -99 Then Exit Sub

            Dim AdjustToCuvette As Integer = KuevettenIndex

            ' For these three scale entries the values are always taken from cell index 4, the
            ' index GetKuevettenIndex gives for "50", whatever cell is selected.
            If lstFarbmessung.SelectedIndex = 5 Or lstFarbmessung.SelectedIndex = 11 Or lstFarbmessung.SelectedIndex = 16 Then

                AdjustToCuvette = 4

            End If

            With Messung(Counter)

                .Index = Counter
                .Name = txtProbe.Text
                ' FF and Fn are indexed as component, position, cell, so FF(0), FF(1) and FF(2)
                ' give X, Y and Z for the same position and cell.
                .X = FF(0)(VarPos)(AdjustToCuvette)
                .Y = FF(1)(VarPos)(AdjustToCuvette)
                .Z = FF(2)(VarPos)(AdjustToCuvette)
                .xx = Fn(0)(VarPos)(AdjustToCuvette)
                .yy = Fn(1)(VarPos)(AdjustToCuvette)
                .L = LStern(VarPos)(AdjustToCuvette)
                .a = aStern(VarPos)(AdjustToCuvette)
                .b = bStern(VarPos)(AdjustToCuvette)
                ' Observer is 0 by default and 1 when the 10-degree option is checked.
                .Observer = 0
                If rbt10Grad.Checked Then .Observer = 1
                .Source = lstLicht.SelectedIndex
                '...übergeben, verabschiedet am 09.01.12
                .KüvettenIndex = AdjustToCuvette
                .Scale = lstFarbmessung.SelectedIndex

            End With

        Catch ex As Exception
            WriteError("Sub FillMeasurement, Counter = " & Counter.ToString(CI), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Searches the whole RefNames array, including slots above those FillRefList filled, for an
    ''' exact match. Returns False on no match and also when an exception is logged.
    ''' </summary>
    Friend Function IsRefNameDouble(ByVal myRefName As String) As Boolean

        Try

            For i As Integer = 0 To RefNames.GetUpperBound(0)
                If RefNames(i) = myRefName Then Return True
            Next

        Catch ex As Exception
            WriteError("Function IsRefNameDouble, myRefName = " & myRefName, ex)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Labels are checked in the order 50, 40, 20, 14, 10, 2, so the first green one wins. For
    ''' example, if 20 and 10 are both green the result is "20". If none is green the result is
    ''' "-99".
    ''' </summary>
    Private Function MM_Is_Set() As String

        Dim MyColor As Color

        MyColor = System.Drawing.Color.FromArgb(0, 210, 0)

        If lblCal50.ForeColor = MyColor Then Return "50"
        If lblCal40.ForeColor = MyColor Then Return "40"
        If lblCal20.ForeColor = MyColor Then Return "20"
        If lblCal14.ForeColor = MyColor Then Return "14"
        If lblCal10.ForeColor = MyColor Then Return "10"
        If lblCal2.ForeColor = MyColor Then Return "2"

        Return "-99"

    End Function

    ''' <summary>
    ''' When the given cell has no zero measurement, chkNeu1 is checked and locked, so the user
    ''' cannot turn the new-zero option off for that run.
    ''' </summary>
    Private Sub Check_Zero_Measurement(ByVal CellSize As Integer)

        If Not Is_Zero_Measured(CellSize) Then

            chkNeu1.Checked = True
            chkNeu1.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Case clauses are tested in order, so a value of 2 is matched by the first case before the
    ''' Trubgrenze case is tested.
    ''' </summary>
    Private Function Is_Zero_Measured(ByVal CellSize As Integer) As Boolean

        Dim GrunColor As Color

        Dim Ergebnis As Integer

        GrunColor = System.Drawing.Color.FromArgb(0, 210, 0)

        Select Case CellSize

            Case 2
                Return lblCal2.ForeColor = GrunColor

            Case Trubgrenze
                Return lblCal10.ForeColor = GrunColor

            Case 14
                Return lblCal14.ForeColor = GrunColor

            Case 20
                Return lblCal20.ForeColor = GrunColor

            Case 40
                Return lblCal40.ForeColor = GrunColor

            Case 50
                Return lblCal50.ForeColor = GrunColor

            ' -10 asks whether any of the 10, 20 or 50 cells has a zero. Any other unmatched value
            ' asks whether any cell at all has one.
            Case -10
                Ergebnis = 0
                If lblCal10.ForeColor = GrunColor Then Ergebnis += 1
                If lblCal20.ForeColor = GrunColor Then Ergebnis += 1
                If lblCal50.ForeColor = GrunColor Then Ergebnis += 1
                If Ergebnis > 0 Then Return True Else Return False

            Case Else
                Ergebnis = 0
                If lblCal2.ForeColor = GrunColor Then Ergebnis += 1
                If lblCal10.ForeColor = GrunColor Then Ergebnis += 1
                If lblCal14.ForeColor = GrunColor Then Ergebnis += 1
                If lblCal20.ForeColor = GrunColor Then Ergebnis += 1
                If lblCal40.ForeColor = GrunColor Then Ergebnis += 1
                If lblCal50.ForeColor = GrunColor Then Ergebnis += 1
                If Ergebnis > 0 Then Return True Else Return False

        End Select

    End Function

    ''' <summary>
    ''' Asks for a cell size until the input contains a known size, and returns "-99" when the input
    ''' is empty. The tests run in order and each overwrites ret, so the last match wins. For
    ''' example, "120" skips the "2" test because it contains "20", matches neither "10" nor "14",
    ''' and becomes "20".
    ''' </summary>
    Private Function Get_Cell_Size() As String

        Dim ret As String = String.Empty

        Dim ok As Boolean = False

        Dim Message As String = MyParent._lang.GetLangVal("frmFarbe", "Enter Cell")

        Try

            Do

                Using MyBox As New clsTopMostInputBox

                    MyBox.SetMyParent = MyParent

                    ret = MyBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), String.Empty).Trim

                End Using

                If ret = String.Empty Then

                    ret = "-99"

                    Exit Do

                End If

                ' "2" is accepted only when "20" does not also occur, so "20" and "120" are left
                ' for the later "20" test.
                If ret.IndexOf("2", StringComparison.Ordinal) > -1 And ret.IndexOf("20", StringComparison.Ordinal) < 0 Then

                    ret = "2"

                    ok = True

                End If

                If ret.IndexOf("10", StringComparison.Ordinal) > -1 Then

                    ret = "10"

                    ok = True

                End If

                If ret.IndexOf("14", StringComparison.Ordinal) > -1 Then

                    ret = "14"

                    ok = True

                End If

                If ret.IndexOf("20", StringComparison.Ordinal) > -1 Then

                    ret = "20"

                    ok = True

                End If

                If ret.IndexOf("40", StringComparison.Ordinal) > -1 Then

                    ret = "40"

                    ok = True

                End If

                If ret.IndexOf("50", StringComparison.Ordinal) > -1 Then

                    ret = "50"

                    ok = True

                End If

            Loop Until ok

        Catch ex As Exception

            WriteError("Function Get_Cell_Size", ex)

        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Appends an ack value of (SelectedIndex + 1) / 2 to a non-blank reference name, formatted
    ''' with one decimal. For example, SelectedIndex 2 gives 1.5, and no selection (-1) gives 0.0.
    ''' The decimal separator follows the current culture.
    ''' </summary>
    Private Sub Fillack()

        If txtRefName.Text.Trim.Length > 0 Then

            txtRefName.Text &= " ack=" & Format((lstDDE.SelectedIndex + 1) / 2, "0.0")

        End If

    End Sub

#End Region

#Region "Favoriten"
    ''' <summary>
    ''' After a Yes answer, clears the deleted flag, user and date on every favourite row marked
    ''' deleted, logs each restored row using its second column, and refreshes the favourites list.
    ''' </summary>
    Private Sub UndeleteFavorites()

        Try

            Media.SystemSounds.Hand.Play()

            Dim Message As String = MyParent._lang.GetLangVal("General", "RestoreData")

            Dim iAnswer As Int32 = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo)

            If iAnswer = vbNo Then Exit Sub

            For i As Integer = 0 To dtFavoriten.Rows.Count - 1
                If CType(dtFavoriten.Rows(i)("deleted"), Boolean) Then
                    dtFavoriten.Rows(i)("deleted") = False
                    dtFavoriten.Rows(i)("deleted_by") = " "
                    dtFavoriten.Rows(i)("deleted_on") = " "
                    MyParent._Writer.Save_Message = "   --- method " & dtFavoriten.Rows(i).Item(1).ToString & " restored"
                End If

            Next

            FillFavoriteList()

            Message = "  - deleted color favorites recovered by " & MyParent._MN_User.User_Name

        Catch ex As Exception

            WriteError("Sub UndeleteFavorites", ex)

        End Try

    End Sub

    ''' <summary>
    ''' After a Yes answer, resets DELETED, DELETED_BY and DELETED_ON on every row of dtRef,
    ''' whatever its current flag, and logs each row by its second column before refreshing the
    ''' reference list.
    ''' </summary>
    Private Sub UndeleteRefs()

        Try

            Media.SystemSounds.Hand.Play()

            Dim Message As String = MyParent._lang.GetLangVal("General", "RestoreData")

            Dim iAnswer As Int32 = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo)

            If iAnswer = vbNo Then Exit Sub

            For i As Integer = 0 To dtRef.Rows.Count - 1
                dtRef.Rows(i)("DELETED") = False
                dtRef.Rows(i)("DELETED_BY") = " "
                dtRef.Rows(i)("DELETED_ON") = " "
                MyParent._Writer.Save_Message = "   --- method " & dtRef.Rows(i).Item(1).ToString & " restored"
            Next

            FillRefList()

            Message = "  - deleted color refs recovered by " & MyParent._MN_User.User_Name

        Catch ex As Exception

            WriteError("Sub UndeleteRefs", ex)

        End Try

    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Maps a cell-size string to the third index of FF, Fn, LStern, aStern and bStern. "10"
    ''' through "50" map to 0 through 4, "2" maps to 5, and any other text maps to -99.
    ''' </summary>
    Private Shared Function GetKuevettenIndex(ByVal Cuv As String) As Integer

        Select Case Cuv

            Case "2"

                Return 5

            Case "10"

                Return 0

            Case "14"

                Return 1

            Case "20"

                Return 2

            Case "40"

                Return 3

            Case "50"

                Return 4

            Case Else

                Return -99

        End Select

    End Function

    ''' <summary>
    ''' The calculator window only opens while F4 is held in the sample field. Each double-click
    ''' creates a new window.
    ''' </summary>
    Private Sub txtProbe_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtProbe.MouseDoubleClick

        Try

            '...als verstecktes Farbrechner-Feature

            If ShowSecret Then

                SpielFenster = New frmFarbrechner
                SpielFenster.SetMyParent = MyParent

                Dim Werte(5) As Double

                ' With a calculated result, the array gets the sample's X, Y and Z at ActPos for
                ' the current cell, followed by Xn, Yn and Zn. Otherwise fixed sample values are
                ' passed in the same six-slot order.
                If IsCalculated Then

                    Werte(0) = FF(0)(ActPos)(KuevettenIndex)
                    Werte(1) = FF(1)(ActPos)(KuevettenIndex)
                    Werte(2) = FF(2)(ActPos)(KuevettenIndex)

                    Werte(3) = Xn
                    Werte(4) = Yn
                    Werte(5) = Zn

                Else

                    Werte(0) = 35.9
                    Werte(1) = 18.82
                    Werte(2) = 0.47

                    Werte(3) = 98.07
                    Werte(4) = 100.0
                    Werte(5) = 118.22

                End If

                SpielFenster.CIE_XYZ = Werte
                SpielFenster.Show()
                SpielFenster.BringToFront()

            End If

        Catch ex As Exception
            WriteError("Sub txtProbe_MouseDoubleClick", ex)
        End Try

    End Sub

    Private Sub BoxFarbe_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoxFarbe.MouseEnter

        Label1.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Measures the ListTable rows one at a time, each through the same path as pressing OK, and
    ''' then removes the rows that were run. Unchecking chkUseList stops the run after the current
    ''' row.
    ''' </summary>
    Private Sub RunSampleList()

        Dim DoneArray(ListTable.Rows.Count - 1) As Boolean

        Try

            For j As Integer = 0 To ListTable.Rows.Count - 1

                DoneArray(j) = False

            Next

            ListIsActive = True

            For j As Integer = 0 To ListTable.Rows.Count - 1

                ' Nominal value and tolerance are reset for every row so a row without a standard
                ' does not inherit the previous row's values.
                StandardMeasurement.NominalValue = 0R

                StandardMeasurement.Tolerance = 0R

                ' DoEvents lets the form repaint and take the user's input, such as unchecking
                ' chkUseList, between rows.
                Application.DoEvents()

                txtProbe.Text = ListTable.Rows(j).Item(1).ToString

                Verduennungsfaktor = CInt(ListTable.Rows(j).Item(2))

                ' Column 4 is a flag. When it is non-zero, columns 5 and 6 supply the nominal
                ' value and tolerance. Column 3, when not empty, is appended to the sample name
                ' after " / ".
                If CInt(ListTable.Rows(j).Item(4)) <> 0 Then

                    StandardMeasurement.NominalValue = CDbl(ListTable.Rows(j).Item(5))

                    StandardMeasurement.Tolerance = CDbl(ListTable.Rows(j).Item(6))

                End If

                If Not ListTable.Rows(j).Item(3).ToString = String.Empty Then

                    txtProbe.Text &= " / " & ListTable.Rows(j).Item(3).ToString

                End If

                cmdOK_Click(New Object, New System.EventArgs)

                DoneArray(j) = True

                If Not chkUseList.Checked Then Exit For

            Next

            ' Rows are removed from the end backwards so that removing one does not shift the
            ' indices of rows not yet checked. For example, with three rows where the run stopped
            ' after the first, only row 0 is removed.
            For j As Integer = ListTable.Rows.Count - 1 To 0 Step -1

                Dim ActRow As DataRow = ListTable.Rows(j)

                If DoneArray(j) Then ListTable.Rows.Remove(ActRow)

            Next

            chkUseList.Checked = False

        Catch ex As Exception

            WriteError("Sub RunSampleList", ex)

        Finally

            DoneArray = Nothing

            DoneArray = Nothing

            ' ListIsActive is reset in Finally, so it drops back to False even when a row fails.
            ListIsActive = False

        End Try

    End Sub

End Class
