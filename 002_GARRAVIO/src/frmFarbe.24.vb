' Handles the user events of a color-measurement form and keeps its table of CIELab references in
' step with the on-screen list. Choosing a light in lstLicht converts the stored triplet
' FF(0..2)(ActPos)(KuevettenIndex) from the code in LetztesLicht to the newly chosen code with a
' Farbrechner conversion, then hands it to Set_New_Value with two reference values. The reference
' table is loaded from an encrypted XML file whose text must end in a hash that matches the
' payload, and it is rebuilt with an empty default row when the loaded structure fails the check.
' Saving a reference updates dtRef, lstRef and the RefNames array together, so an index in one can
' be used in the others. Each event handler returns at once until IsActivated is true.
Imports System.Data
Imports System.Globalization
Imports System.Text

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reacts to a new light choice. For list indices 0 to 5, when IsCalculated is set, it converts
    ''' the current triplet from the LetztesLicht code to the new code and passes it on. Indices 6
    ''' to 8 only record the new code.
    ''' </summary>
    Private Sub lstLicht_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLicht.SelectedIndexChanged

        Try
            If Not IsActivated Then
                Exit Sub
            End If

            ' The first three entries of the list are shown in bold, all later ones in regular
            ' weight.
            If lstLicht.SelectedIndex < 3 Then
                lstLicht.Font = New Font("Arial", 10, FontStyle.Bold)
            Else
                lstLicht.Font = New Font("Arial", 10, FontStyle.Regular)
            End If

            ' The list position and the light code do not match one to one. Index 1 stores code 2
            ' and converts with the From_*_To_D65 family, while index 2 stores code 1 and uses
            ' From_*_To_C. The other indices store their own number.
            Select Case lstLicht.SelectedIndex
                Case 0
                    CheckedChangedHelper(False)
                    AktuellesLicht = 0
                    If IsCalculated Then
                        ' xyz starts as three zeros. If LetztesLicht is outside 0 to 5, no branch
                        ' below fills it, and zeros reach Set_New_Value.
                        Dim xyz(2) As Double
                        Dim RefXYZ(1) As Double
                        ' The two reference values depend on the rbt2Grad radio button. For
                        ' example, with index 0 and rbt2Grad checked, Set_New_Value receives
                        ' RefXYZ = {109.85, 35.58}.
                        If rbt2Grad.Checked Then
                            RefXYZ(0) = 109.85 : RefXYZ(1) = 35.58
                        Else
                            RefXYZ(0) = 111.14 : RefXYZ(1) = 35.2
                        End If
                        ' When the previous code already equals the target code, the triplet is
                        ' copied unchanged instead of being converted. Every case below follows
                        ' the same pattern.
                        If LetztesLicht = 0 Then
                            xyz(0) = FF(0)(ActPos)(KuevettenIndex) : xyz(1) = FF(1)(ActPos)(KuevettenIndex) : xyz(2) = FF(2)(ActPos)(KuevettenIndex)
                        End If
                        If LetztesLicht = 1 Then
                            xyz = Farbrechner.From_C_To_A(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 2 Then
                            xyz = Farbrechner.From_D65_To_A(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 3 Then
                            xyz = Farbrechner.From_D50_To_A(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 4 Then
                            xyz = Farbrechner.From_D55_To_A(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 5 Then
                            xyz = Farbrechner.From_D75_To_A(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        ' Receives the converted triplet and the reference pair chosen above.
                        ' Nothing is passed when IsCalculated is false.
                        Set_New_Value(xyz, RefXYZ)
                    End If
                Case 1
                    CheckedChangedHelper(False)
                    ' Index 1 records code 2, the same value that its own identity branch
                    ' (LetztesLicht = 2) expects.
                    AktuellesLicht = 2
                    If IsCalculated Then
                        Dim xyz(2) As Double
                        Dim RefXYZ(1) As Double
                        If rbt2Grad.Checked Then
                            RefXYZ(0) = 95.04 : RefXYZ(1) = 108.88
                        Else
                            RefXYZ(0) = 94.81 : RefXYZ(1) = 107.32
                        End If
                        If LetztesLicht = 0 Then
                            xyz = Farbrechner.From_A_To_D65(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 1 Then
                            xyz = Farbrechner.From_C_To_D65(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 2 Then
                            xyz(0) = FF(0)(ActPos)(KuevettenIndex) : xyz(1) = FF(1)(ActPos)(KuevettenIndex) : xyz(2) = FF(2)(ActPos)(KuevettenIndex)
                        End If
                        If LetztesLicht = 3 Then
                            xyz = Farbrechner.From_D50_To_D65(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 4 Then
                            xyz = Farbrechner.From_D55_To_D65(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 5 Then
                            xyz = Farbrechner.From_D75_To_D65(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        Set_New_Value(xyz, RefXYZ)
                    End If
                Case 2
                    CheckedChangedHelper(False)
                    ' Index 2 records code 1, which matches the LetztesLicht = 1 identity branch
                    ' in this case.
                    AktuellesLicht = 1
                    If IsCalculated Then
                        Dim xyz(2) As Double
                        Dim RefXYZ(1) As Double
                        If rbt2Grad.Checked Then
                            RefXYZ(0) = 98.07 : RefXYZ(1) = 118.22
                        Else
                            RefXYZ(0) = 97.29 : RefXYZ(1) = 116.14
                        End If
                        If LetztesLicht = 0 Then
                            xyz = Farbrechner.From_A_To_C(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 1 Then
                            xyz(0) = FF(0)(ActPos)(KuevettenIndex) : xyz(1) = FF(1)(ActPos)(KuevettenIndex) : xyz(2) = FF(2)(ActPos)(KuevettenIndex)
                        End If
                        If LetztesLicht = 2 Then
                            xyz = Farbrechner.From_D65_To_C(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 3 Then
                            xyz = Farbrechner.From_D50_To_C(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 4 Then
                            xyz = Farbrechner.From_D55_To_C(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 5 Then
                            xyz = Farbrechner.From_D75_To_C(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        Set_New_Value(xyz, RefXYZ)
                    End If
                Case 3
                    CheckedChangedHelper(False)
                    AktuellesLicht = 3
                    If IsCalculated Then
                        Dim xyz(2) As Double
                        Dim RefXYZ(1) As Double
                        If rbt2Grad.Checked Then
                            RefXYZ(0) = 96.42 : RefXYZ(1) = 82.51
                        Else
                            RefXYZ(0) = 96.72 : RefXYZ(1) = 81.43
                        End If
                        If LetztesLicht = 0 Then
                            xyz = Farbrechner.From_A_To_D50(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 1 Then
                            xyz = Farbrechner.From_C_To_D50(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 2 Then
                            xyz = Farbrechner.From_D65_To_D50(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 3 Then
                            xyz(0) = FF(0)(ActPos)(KuevettenIndex) : xyz(1) = FF(1)(ActPos)(KuevettenIndex) : xyz(2) = FF(2)(ActPos)(KuevettenIndex)
                        End If
                        If LetztesLicht = 4 Then
                            xyz = Farbrechner.From_D55_To_D50(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 5 Then
                            xyz = Farbrechner.From_D75_To_D50(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        Set_New_Value(xyz, RefXYZ)
                    End If
                Case 4
                    CheckedChangedHelper(False)
                    AktuellesLicht = 4
                    If IsCalculated Then
                        Dim xyz(2) As Double
                        Dim RefXYZ(1) As Double
                        If rbt2Grad.Checked Then
                            RefXYZ(0) = 95.68 : RefXYZ(1) = 92.14
                        Else
                            RefXYZ(0) = 95.8 : RefXYZ(1) = 90.93
                        End If
                        If LetztesLicht = 0 Then
                            xyz = Farbrechner.From_A_To_D55(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 1 Then
                            xyz = Farbrechner.From_C_To_D55(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 2 Then
                            xyz = Farbrechner.From_D65_To_D55(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 3 Then
                            xyz = Farbrechner.From_D50_To_D55(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 4 Then
                            xyz(0) = FF(0)(ActPos)(KuevettenIndex) : xyz(1) = FF(1)(ActPos)(KuevettenIndex) : xyz(2) = FF(2)(ActPos)(KuevettenIndex)
                        End If
                        If LetztesLicht = 5 Then
                            xyz = Farbrechner.From_D75_To_D55(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        Set_New_Value(xyz, RefXYZ)
                    End If
                Case 5
                    CheckedChangedHelper(False)
                    AktuellesLicht = 5
                    If IsCalculated Then
                        Dim xyz(2) As Double
                        Dim RefXYZ(1) As Double
                        If rbt2Grad.Checked Then
                            RefXYZ(0) = 94.97 : RefXYZ(1) = 122.61
                        Else
                            RefXYZ(0) = 94.42 : RefXYZ(1) = 120.64
                        End If
                        If LetztesLicht = 0 Then
                            xyz = Farbrechner.From_A_To_D75(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 1 Then
                            xyz = Farbrechner.From_C_To_D75(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 2 Then
                            xyz = Farbrechner.From_D65_To_D75(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 3 Then
                            xyz = Farbrechner.From_D50_To_D75(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 4 Then
                            xyz = Farbrechner.From_D55_To_D75(FF(0)(ActPos)(KuevettenIndex), FF(1)(ActPos)(KuevettenIndex), FF(2)(ActPos)(KuevettenIndex))
                        End If
                        If LetztesLicht = 5 Then
                            xyz(0) = FF(0)(ActPos)(KuevettenIndex) : xyz(1) = FF(1)(ActPos)(KuevettenIndex) : xyz(2) = FF(2)(ActPos)(KuevettenIndex)
                        End If
                        Set_New_Value(xyz, RefXYZ)
                    End If
                ' These entries switch the code and reset the checkboxes through
                ' CheckedChangedHelper, but they do no conversion and never call Set_New_Value.
                Case 6
                    CheckedChangedHelper(False)
                    AktuellesLicht = 6
                Case 7
                    CheckedChangedHelper(False)
                    AktuellesLicht = 7
                Case 8
                    CheckedChangedHelper(False)
                    AktuellesLicht = 8
            End Select

            ' Any light change clears the three header flags of the first group. Output is
            ' presumably written again with a fresh header after this.
            HeaderIsWritten(0)(0) = False : HeaderIsWritten(0)(1) = False : HeaderIsWritten(0)(2) = False

            ' chkDelta is cleared only when UncheckChkDelta is set. Otherwise the delta option
            ' survives a light change.
            If UncheckChkDelta Then
                chkDelta.Checked = False
            End If

        Catch ex As Exception
            WriteError("Sub lstLicht_SelectedIndexChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Turning on chkRGB forces lstIntegration back to its first entry. It also shows the RGB
    ''' thickness from the settings, formatted with the form culture CI and followed by " mm".
    ''' </summary>
    Private Sub chkRGB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRGB.CheckedChanged

        Try
            If Not IsActivated Then
                Exit Sub
            End If

            If chkRGB.Checked Then
                ' Intern is raised only for the duration of the selection change below.
                Me.Intern = True
                Me.lstIntegration.SelectedIndex = 0
                Me.Intern = False
                Me.Label1.Text = MyParent._lang.GetLangVal("frmFarbe", "Dicke") & " " & MyParent._Color_Settings.RGBThickness.ToString(Me.CI) & " mm"
                Me.Label1.Visible = True
            Else
                ' Unchecking clears the label text but leaves Label1 visible.
                Me.Label1.Text = String.Empty
            End If

        Catch ex As Exception
            WriteError("Sub chkRGB_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Derives the start wavelength string StartWL from the integration entry. Any choice other
    ''' than the first also resets the checkboxes and lstFarbmessung, and it blanks both result
    ''' labels.
    ''' </summary>
    Private Sub lstIntegration_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstIntegration.SelectedIndexChanged

        Try
            If Not IsActivated Then
                Exit Sub
            End If

            ' The counter restarts on every integration change, including a change back to the
            ' first entry.
            Me.TestZaehler = 0

            If lstIntegration.SelectedIndex <> 0 Then
                CheckedChangedHelper(False)
                Me.Intern = True
                Me.lstFarbmessung.SelectedIndex = 0
                Me.lblErgebnis1.Text = String.Empty
                Me.lblErgebnis2.Text = String.Empty
                Me.Intern = False
                If Me.lstIntegration.SelectedIndex <> 0 Then
                    Me.lstIntegration.ForeColor = Color.Black
                Else
                    Me.lstIntegration.ForeColor = Color.Red
                End If
                ' The ranges map index 1–4 to "380", 5–12 to "360" and 13 or more to "380". For
                ' example, index 7 gives "360" and index 14 gives "380".
                If Me.lstIntegration.SelectedIndex > 0 And Me.lstIntegration.SelectedIndex < 5 Then
                    Me.StartWL = "380"
                End If

                If Me.lstIntegration.SelectedIndex > 4 And Me.lstIntegration.SelectedIndex < 13 Then
                    Me.StartWL = "360"
                End If

                If Me.lstIntegration.SelectedIndex > 12 Then
                    Me.StartWL = "380"
                End If
            Else
                ' The first entry always uses "360", without touching the checkboxes or labels.
                Me.StartWL = "360"
            End If

            ' As with a light change, the header flags are cleared so that the next output starts
            ' again.
            Me.HeaderIsWritten(0)(0) = False
            Me.HeaderIsWritten(0)(1) = False
            Me.HeaderIsWritten(0)(2) = False

        Catch ex As Exception
            WriteError("Sub lstIntegration_SelectedIndexChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Checking chkNeu1 sets PhEurColor to -99 and restarts FlowCellCounter at zero. Unchecking
    ''' does nothing. This handler has no Try block, so errors reach the caller.
    ''' </summary>
    Private Sub chkNeu1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNeu1.CheckedChanged

        If Not IsActivated Then
            Exit Sub
        End If

        If chkNeu1.Checked Then
            MyParent._Color_Settings.PhEurColor = -99
            FlowCellCounter = 0
        End If

    End Sub

    ''' <summary>
    ''' Sets RunList from chkUseList, but only while ListTable has at least one row.
    ''' </summary>
    Private Sub chkUseList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseList.CheckedChanged

        Try
            If Not IsActivated Then
                Exit Sub
            End If

            If chkUseList.Checked Then
                ' With an empty list the check is undone. Setting Checked to False raises this
                ' handler again, and that pass runs the Else branch, so cmdStop and RunList end up
                ' the same either way. The Hand system sound signals the refusal.
                If Me.ListTable.Rows.Count < 1 Then
                    cmdStop.Enabled = False
                    chkUseList.Checked = False
                    Me.RunList = False
                    System.Media.SystemSounds.Hand.Play()
                    Exit Sub
                Else
                    Me.RunList = True
                End If
            Else
                cmdStop.Enabled = False
                Me.RunList = False
            End If

        Catch ex As Exception
            WriteError("Sub chkUseList_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Checking resets FirstCuvette to empty, calls SetGrey and marks the box red and bold.
    ''' Unchecking hides cmdWeiter and restores black, regular text.
    ''' </summary>
    Private Sub chkKüvettenkennung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKuevettenkennung.CheckedChanged

        Try
            If Not IsActivated Then
                Exit Sub
            End If

            If chkKuevettenkennung.Checked Then
                FirstCuvette = String.Empty
                SetGrey()
                chkKuevettenkennung.ForeColor = Color.Red
                chkKuevettenkennung.Font = New Font("Arial", 9.75, FontStyle.Bold)
            Else
                cmdWeiter.Visible = False
                chkKuevettenkennung.ForeColor = Color.Black
                chkKuevettenkennung.Font = New Font("Arial", 9.75, FontStyle.Regular)
            End If

        Catch ex As Exception
            WriteError("Sub chkKüvettenkennung_CheckedChanged", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Stores a reference row. A new row is appended to dtRef, lstRef and RefNames together. An
    ''' existing row is located through its column-0 value and overwritten.
    ''' </summary>
    Friend Sub SaveRefRow(ByVal myrow As DataRow, ByVal myRefName As String, ByVal IsNewRow As Boolean)
        Try
            If IsNewRow Then
                dtRef.Rows.Add(myrow)
                Me.lstRef.Items.Add(myRefName)
                ' RefNames grows by one slot so that its last entry stays aligned with the row
                ' just added.
                ReDim Preserve RefNames(RefNames.GetUpperBound(0) + 1)
                RefNames(RefNames.GetUpperBound(0)) = myRefName
                Me.Intern = True

                ' -99 marks "not found". With duplicate names in lstRef, the loop selects the
                ' first match rather than the new entry.
                Dim myindex As Integer = -99
                For i = 0 To lstRef.Items.Count - 1
                    If myRefName = lstRef.Items(i).ToString Then
                        myindex = i
                        Exit For
                    End If
                Next
                ' The selection is made while Intern is true and only for a valid index.
                If myindex >= 0 And myindex <= lstRef.Items.Count - 1 Then
                    lstRef.SelectedIndex = myindex
                End If

                MyParent._Writer.Save_Message = "   --- color reference " & Me.txtRefName.Text & " created"
                Me.Intern = False
            Else
                ' Column 0 of myrow is taken as the row position in dtRef. CreateCieLabRefs puts
                ' an Int32 field there, so the value must lie between 0 and Rows.Count - 1, or the
                ' lookup throws and is logged.
                Dim tmpRow As DataRow = dtRef.Rows(CInt(myrow(0)))
                ' The stored row receives the item array of the form field row, not of myrow.
                tmpRow.ItemArray = row.ItemArray
                dtRef.AcceptChanges()
                ' The selected list entry is renamed to column 1 of the stored row. This requires
                ' lstRef.SelectedIndex to be 0 or greater.
                lstRef.Items(lstRef.SelectedIndex) = tmpRow(1).ToString
            End If
        Catch ex As Exception
            WriteError("Sub SaveMedianRefRow, myrow = " & myrow.ToString & ", myRefName = " & myRefName & ", IsNewRow = " & IsNewRow.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a copy of myrow as a new row of dtRef and appends its name to lstRef and RefNames. It
    ''' returns True on success and False after logging any error.
    ''' </summary>
    Friend Function SaveMedianRefRow(ByVal myrow As DataRow, ByVal myRefName As String) As Boolean
        Try
            Dim myNewRow As DataRow = dtRef.NewRow
            ' Values are copied column by column into a row created by dtRef, because a DataRow
            ' can belong to only one table. myrow must have at least as many columns as dtRef.
            For i = 0 To dtRef.Columns.Count - 1
                myNewRow(i) = myrow(i)
            Next
            dtRef.Rows.Add(myNewRow)

            ' Unlike SaveRefRow, no list entry is selected here.
            Me.lstRef.Items.Add(myRefName)
            ReDim Preserve RefNames(RefNames.GetUpperBound(0) + 1)
            RefNames(RefNames.GetUpperBound(0)) = myRefName

            Me.Intern = True

            MyParent._Writer.Save_Message = "   --- color reference " & Me.txtRefName.Text & " created"
            Me.Intern = False

            Return True

        Catch ex As Exception
            WriteError("Sub SaveMedianRefRow, myrow = " & myrow.ToString & ", myRefName = " & myRefName, ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the position of refN in RefNames, or -99 when no entry matches or an error occurs.
    ''' </summary>
    Private Function GetRowIndex(ByVal refN As String) As Integer
        Try
            For i = 0 To Me.RefNames.GetUpperBound(0)
                ' Only the stored name is trimmed. A refN with leading or trailing spaces
                ' therefore never matches.
                If refN = Me.RefNames(i).Trim Then
                    Return i
                End If
            Next
        Catch ex As Exception
            WriteError("Function GetRowIndex, refN = " & refN, ex)
        End Try

        ' Reached both when the loop finds nothing and after a caught exception.
        Return -99

    End Function

    ''' <summary>
    ''' Reads, verifies, decrypts and parses the reference file. On success it fills dtRef, dvRef,
    ''' RefNames and lstRef. A missing marker or a hash mismatch plays the Hand sound and leaves the
    ''' existing data untouched.
    ''' </summary>
    Private Sub LoadCieLabRefs()

        Try
            'Lesen....
            Dim myXML As String = MyParent._Writer.ReadText(Me.CieLabRefPfad, IO.FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))
            ' The file is always handled as windows-1252, both when reading it and when writing
            ' the temporary copy.
            Dim Codec As Encoding
            Dim myHash, KeyHash, myKey As String
            Dim KeyPosition As Integer

            'Code-Hashwert lesen...
            myKey = ChrW(1) & ChrW(1) & ChrW(1)
            ' The payload and its hash are separated by three U+0001 characters. Ordinal search
            ' keeps culture rules from affecting the match.
            KeyPosition = myXML.IndexOf(myKey, System.StringComparison.Ordinal)
            If KeyPosition < 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' Everything after the marker is the stored hash. For example, "abc" + marker + "XYZ"
            ' gives myHash = "XYZ".
            myHash = myXML.Substring(KeyPosition + 3)
            ' Everything before the marker remains as the payload ("abc" in the example), and only
            ' that part is hashed and decrypted.
            myXML = myXML.Remove(KeyPosition)

            ' The hash is computed over the still-encrypted payload, so the check runs before any
            ' decryption.
            KeyHash = MyParent.CreateHash(myXML)

            ' The comparison is an exact string match, so a single differing character rejects the
            ' whole file.
            If myHash <> KeyHash Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            'Decrypt
            MyParent._Encryptor.Set_Data = myXML
            ' The encryptor works through its Set_Data and Get_Data properties, so the data must
            ' be set before Decrypt runs and read back afterwards.
            MyParent._Encryptor.Decrypt()
            myXML = MyParent._Encryptor.Get_Data

            'Temppfad...
            Dim tmpPath As String = frmUVIS.Data_Path & "\cielab\tmp.xml"

            'Xml speichern, einlesen und löschen...
            If System.IO.File.Exists(tmpPath) Then
                ' An older temporary file is removed first, so the XML loaded below is always the
                ' one just decrypted.
                System.IO.File.Delete(tmpPath)
            End If
            ' The decrypted XML goes through a file because DS_Read_XML reads from a path.
            MyParent._Writer.SaveText(myXML, tmpPath, IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))

            ' The previous DataSet is disposed before the new one replaces it.
            If dsRef IsNot Nothing Then
                dsRef.Dispose()
                dsRef = Nothing
            End If

            ' The DataSet takes the form culture CI, matching the locale that CreateCieLabRefs
            ' gives a new table.
            dsRef = New DataSet
            dsRef.Locale = CI
            Codec = System.Text.Encoding.GetEncoding("windows-1252")
            ' The writer's XML counter is reset before each read.
            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(tmpPath, dsRef, Codec)
            ' The temporary file is deleted right after parsing. If the read throws, control jumps
            ' to the Catch and the file stays in place.
            System.IO.File.Delete(tmpPath)

            'Struktur prüfen...
            If Not CheckCieLabRefs() Then
                ' A structure that fails the check is replaced by a freshly built table, and the
                ' list filling below is skipped.
                CreateCieLabRefs()
                Exit Sub
            End If

            'Liste füllen...
            Me.lstRef.Items.Clear()
            ' Only the first table of the DataSet is used as the reference table.
            If dsRef.Tables.Count > 0 Then
                dtRef = dsRef.Tables(0)
                dvRef = New DataView(dtRef)
                ' The view hides rows whose DELETED column is True. The table itself keeps them.
                dvRef.RowFilter = "[DELETED] = False"
                ' RefNames is sized to the number of visible rows. When none are visible, it keeps
                ' its previous size and contents.
                If dvRef.Count > 0 Then
                    ReDim Preserve RefNames(dvRef.Count - 1)
                End If
                ' FillRefList runs after dtRef, dvRef and RefNames have been set, since it is
                ' given no arguments.
                FillRefList()
            End If

            ' Clears the list's text so that nothing appears chosen right after loading.
            Me.lstRef.Text = String.Empty

        Catch ex As Exception
            WriteError("Sub LoadCieLabRefs", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the reference table schema from RefFieldNames and adds one row filled by
    ''' FillNULLRefRow. It then makes that table the only one in dsRef and refreshes the view and
    ''' list.
    ''' </summary>
    Private Sub CreateCieLabRefs()

        Try
            dtRef = New DataTable
            dtRef.Locale = Me.CI
            ' Field 47 becomes column 0 as an Int32, and field 0 becomes column 1 as a String.
            ' SaveRefRow relies on this layout when it reads myrow(0) as a row index and tmpRow(1)
            ' as the name.
            dtRef.Columns.Add(Me.RefFieldNames(47), Type.GetType("System.Int32"))
            dtRef.Columns.Add(Me.RefFieldNames(0), Type.GetType("System.String"))
            For i = 1 To 46
                dtRef.Columns.Add(Me.RefFieldNames(i), Type.GetType("System.Double"))
            Next
            ' After the 46 Double fields (columns 2–47), fields 48–53 are Int32, 54–57 are String
            ' and 58 is Boolean, giving 59 columns in total.
            For i = 48 To 53
                dtRef.Columns.Add(Me.RefFieldNames(i), Type.GetType("System.Int32"))
            Next
            For i = 54 To 57
                dtRef.Columns.Add(Me.RefFieldNames(i), Type.GetType("System.String"))
            Next
            dtRef.Columns.Add(Me.RefFieldNames(58), Type.GetType("System.Boolean"))

            ' The row must be created by dtRef after all columns exist, so that it carries the
            ' full schema.
            Dim myNewRow As DataRow = dtRef.NewRow
            FillNULLRefRow(myNewRow)

            dtRef.Rows.Add(myNewRow)
            ' dsRef must already exist. Called while dsRef is Nothing, this line throws and the
            ' error is only logged.
            dsRef.Tables.Clear()
            dsRef.Tables.Add(dtRef)

            ' The DELETED filter requires one of the RefFieldNames entries to be named DELETED, or
            ' building the view fails.
            dvRef = New DataView(dtRef)
            dvRef.RowFilter = "[DELETED] = False"

            ' RefNames is resized here just as in LoadCieLabRefs, so both paths leave it the same
            ' length as the visible rows.
            If dvRef.Count > 0 Then
                ReDim Preserve RefNames(dvRef.Count - 1)
            End If

            FillRefList()

        Catch ex As Exception
            WriteError("Sub CreateCieLabRefs", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Counts every row in dtRef, including rows flagged DELETED that dvRef hides. dtRef must not
    ''' be Nothing, since no Try guards this call.
    ''' </summary>
    Friend Function Get_CIELABREVS_ROWS() As Integer

        Dim myRows As Integer = dtRef.Rows.Count

        Return myRows

    End Function

End Class
