' Event handlers for a form that loads and edits nanocheck lot data: two solutions, each with
' eight rows of wavelength, sample value and tolerance. Choosing a lot in lstLots2 downloads its
' data from a URL held in the DataTable dt, encrypts it, writes it as nanocheck_<lot>.def under
' MyParent.NanoCheck_Path, and adds the lot to lstLots. Choosing a lot in lstLots reads that file
' back, decrypts it, and spreads its lines over the text boxes and the month and year combos. The
' combos rebuild txtDate, KeyUp handlers move focus around the three-column entry grid, and
' TextChanged handlers pass their box to Text_Changed. The handlers share the IsActivated flag,
' the form-level row and dt, and the services reached through MyParent.
Partial Friend Class frmNanocheck
    Inherits System.Windows.Forms.Form

#Region "Events"

    ''' <summary>
    ''' Loads the chosen lot's .def file into the form: the lot text, the month/year combos, and the
    ''' wavelength, sample and tolerance values for both solutions. It then disables GroupBox2 and
    ''' recomputes tolerances. Any parsing error, such as a missing line, a bad number or too many
    ''' rows, lands in the Catch and is logged through WriteError.
    ''' </summary>
    Private Sub lstLots_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLots.SelectedIndexChanged

        ' While IsActivated is false, a selection change loads nothing.
        If Not IsActivated Then
            Exit Sub
        End If

        Dim i, k, k_Start, question_Start As Integer
        Dim FullText, sFullText, text As String
        Dim text_array(), split_text(), split_text2() As String
        ' Result is indexed as Result(row)(column), with column 0 for the wavelength, 1 for
        ' solution 1's sample, 2 for solution 2's sample, 3 for solution 1's tolerance and 4 for
        ' solution 2's tolerance.
        Dim Result()() As String

        text_array = Nothing
        split_text = Nothing
        Result = Nothing
        split_text2 = Nothing

        Try
            If Not (lstLots.Text = String.Empty) Then
                ' This path pattern must match the one lstLots2_SelectedIndexChanged uses when it
                ' writes the file. Otherwise a downloaded lot cannot be loaded here.
                text = MyParent.NanoCheck_Path & "\nanocheck_" & lstLots.Text & ".def"

                sFullText = MyParent._Writer.ReadText(DirectCast(text, String), IO.FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))

                ' Files are expected to be stored encrypted. A file whose raw text already
                ' contains "SOLUTION" in readable form is rejected with an error box, and only
                ' text without that marker is decrypted.
                If sFullText.IndexOf("SOLUTION", 0, System.StringComparison.Ordinal) = -1 Then
                    ' Verschlüsselung!!
                    MyParent._Encryptor.Set_Data = sFullText
                    MyParent._Encryptor.Decrypt()
                    sFullText = MyParent._Encryptor.Get_Data
                Else
                    text = MyParent._lang.GetLangVal("frmNanocheck", "Wrong File")
                    MessageBox.Show(text, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' Splitting on CR alone means that, for lines ending in CR LF, every piece after
                ' the first starts with the LF. The two loops below strip that first character
                ' with Substring(1).
                text_array = sFullText.Split(ControlChars.Cr)

                FullText = String.Empty

                ' The value is whatever follows the first colon on line index 2. With no colon,
                ' IndexOf gives -1 and Substring(0) keeps the whole line, including any leading
                ' LF.
                question_Start = text_array(2).IndexOf(":", System.StringComparison.Ordinal)
                FullText = text_array(2).Substring(question_Start + 1)
                txtLOT2.Text = FullText


                ' ReDim Result(8) creates nine rows, 0 to 8, each with five columns, 0 to 4. At
                ' most nine lines can therefore sit between line index 5 and the SOLUTION_2
                ' marker, and likewise after it.
                ReDim Result(8)
                For i = 0 To 8

                    Result(i) = New String(4) {}

                Next i
                Result.Initialize()


                ' Line index 3 carries the date as month/year after its colon, the same shape
                ' txtDate is built in by the combo handlers below.
                question_Start = text_array(3).IndexOf(":", System.StringComparison.Ordinal)
                FullText = text_array(3).Substring(question_Start + 1)

                split_text2 = FullText.Split("/")
                ' The month number maps straight to a zero-based combo index. For example,
                ' "03/2009" gives month index 2 and year index 2009 - 2007 = 2. A year before 2007
                ' or past the list raises an out-of-range error, which goes to the Catch.
                i = CInt(split_text2(0).Trim) - 1
                ' Setting SelectedIndex fires lstMonth_TextChanged and lstYear_TextChanged, which
                ' rebuild txtDate because IsActivated is already true at this point.
                lstMonth.SelectedIndex = i
                i = CInt(split_text2(1).Trim) - 2007
                lstYear.SelectedIndex = i

                ' Solution 1 rows start at line index 5, and line indexes 0, 1 and 4 are not read.
                ' If no line contains "SOLUTION_2", k runs past the array end and the Catch takes
                ' over.
                k = 5
                Do Until text_array(k).IndexOf("SOLUTION_2", System.StringComparison.Ordinal) <> -1

                    ' Drops the first character, the LF left by the CR split, before the blank
                    ' test and the field split.
                    text_array(k) = text_array(k).Substring(1)

                    ' A blank line still uses up its row index k - 5. That row stays Nothing, and
                    ' the boxes bound to it end up empty.
                    If text_array(k).Trim = String.Empty Then
                        ' skip
                    Else
                        ' Field 0 goes to the wavelength and field 1 to the solution 1 sample. A
                        ' third field, if present, is solution 1's tolerance. Fewer than two
                        ' fields raises an index error, which goes to the Catch.
                        split_text = text_array(k).Split(";")
                        Result(k - 5)(0) = split_text(0)
                        Result(k - 5)(1) = split_text(1)
                        If split_text.GetUpperBound(0) > 1 Then
                            Result(k - 5)(3) = split_text(2)
                        End If
                    End If

                    k = k + 1
                Loop


                ' Steps over the SOLUTION_2 marker line. Rows of solution 2 are then numbered from
                ' 0 again by subtracting k_Start.
                k = k + 1
                k_Start = k
                ' This is a Do ... Loop Until, so the body runs at least once. It stops as soon as
                ' k equals the last index, so the final piece after the last CR is never parsed.
                Do
                    text_array(k) = text_array(k).Substring(1)

                    If text_array(k).Trim = String.Empty Then
                        ' skip
                    Else
                        split_text = text_array(k).Split(";")
                        ' Field 0, the wavelength, is ignored here. Solution 2 values are paired
                        ' with solution 1's wavelengths purely by row position.
                        Result(k - k_Start)(2) = split_text(1)
                        If split_text.GetUpperBound(0) > 1 Then
                            Result(k - k_Start)(4) = split_text(2)
                        End If
                    End If

                    k = k + 1
                Loop Until k = text_array.GetUpperBound(0)

                ' Disabled after every successful load. Nothing in this file enables it again.
                GroupBox2.Enabled = False


                ' Only rows 0 to 7 are shown, so a ninth parsed row is kept in Result but never
                ' displayed.
                txtWL1.Text = Result(0)(0)
                txtWL2.Text = Result(1)(0)
                txtWL3.Text = Result(2)(0)
                txtWL4.Text = Result(3)(0)
                txtWL5.Text = Result(4)(0)
                txtWL6.Text = Result(5)(0)
                txtWL7.Text = Result(6)(0)
                txtWL8.Text = Result(7)(0)


                txtSample1_1.Text = Result(0)(1)
                txtSample1_2.Text = Result(1)(1)
                txtSample1_3.Text = Result(2)(1)
                txtSample1_4.Text = Result(3)(1)
                txtSample1_5.Text = Result(4)(1)
                txtSample1_6.Text = Result(5)(1)
                txtSample1_7.Text = Result(6)(1)
                txtSample1_8.Text = Result(7)(1)


                ' VB's Trim turns Nothing into an empty string, so a missing field reads as length
                ' 0 here. Only row 0 is tested, so it decides for the whole column: if row 0 has a
                ' tolerance, rows 1 to 7 are copied as they are, even where they are empty.
                If Trim(Result(0)(3)).Length > 0 Then
                    txtDelta1_1.Text = Result(0)(3)
                    txtDelta1_2.Text = Result(1)(3)
                    txtDelta1_3.Text = Result(2)(3)
                    txtDelta1_4.Text = Result(3)(3)
                    txtDelta1_5.Text = Result(4)(3)
                    txtDelta1_6.Text = Result(5)(3)
                    txtDelta1_7.Text = Result(6)(3)
                    txtDelta1_8.Text = Result(7)(3)
                Else
                    MyParent._Writer.Save_Error(" --- NANOCHECK: tolerance value for solution 1 not found, set to standard")
                    txtDelta1_1.Text = "0.05"
                    txtDelta1_2.Text = "0.04"
                    txtDelta1_3.Text = "0.03"
                    txtDelta1_4.Text = "0.03"
                    txtDelta1_5.Text = "0.03"
                    txtDelta1_6.Text = "0.04"
                    txtDelta1_7.Text = "0.03"
                    ' Only the first seven rows get a fixed default, and the eighth tolerance box
                    ' is cleared.
                    txtDelta1_8.Text = String.Empty
                End If


                txtSample2_1.Text = Result(0)(2)
                txtSample2_2.Text = Result(1)(2)
                txtSample2_3.Text = Result(2)(2)
                txtSample2_4.Text = Result(3)(2)
                txtSample2_5.Text = Result(4)(2)
                txtSample2_6.Text = Result(5)(2)
                txtSample2_7.Text = Result(6)(2)
                txtSample2_8.Text = Result(7)(2)


                ' Same rule as for solution 1: row 0's tolerance in column 4 decides whether the
                ' file values or the fixed defaults fill solution 2's boxes.
                If Trim(Result(0)(4)).Length > 0 Then
                    txtDelta2_1.Text = Result(0)(4)
                    txtDelta2_2.Text = Result(1)(4)
                    txtDelta2_3.Text = Result(2)(4)
                    txtDelta2_4.Text = Result(3)(4)
                    txtDelta2_5.Text = Result(4)(4)
                    txtDelta2_6.Text = Result(5)(4)
                    txtDelta2_7.Text = Result(6)(4)
                    txtDelta2_8.Text = Result(7)(4)
                Else
                    MyParent._Writer.Save_Error(" --- NANOCHECK: tolerance value for solution 1 not found, set to standard")
                    txtDelta2_1.Text = "0.05"
                    txtDelta2_2.Text = "0.04"
                    txtDelta2_3.Text = "0.03"
                    txtDelta2_4.Text = "0.03"
                    txtDelta2_5.Text = "0.03"
                    txtDelta2_6.Text = "0.04"
                    txtDelta2_7.Text = "0.03"
                    txtDelta2_8.Text = String.Empty
                End If

                ' Called only after every sample and tolerance box has been filled, so it sees the
                ' values of the lot just loaded.
                SetTolerances()
                cmdBeipackzettel.Enabled = False
                IstBeipackzettel = False

            End If

        Catch ex As Exception
            WriteError("Sub lstLots_SelectedIndexChanged", ex)
        Finally
            text_array = Nothing
            split_text = Nothing
            Result = Nothing
            split_text2 = Nothing

            text_array = Nothing
            split_text = Nothing
            Result = Nothing
            split_text2 = Nothing

        End Try

    End Sub

    ' SelectedIndexChanged as well: Mono's ComboBox raises no TextChanged when an item is chosen.
    Private Sub lstMonth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMonth.TextChanged, lstMonth.SelectedIndexChanged

        If Not IsActivated Then
            Exit Sub
        End If

        ' Joins the trimmed combo texts with a slash. For example, "03" and "2009" give "03/2009".
        txtDate.Text = Me.lstMonth.Text.ToString.Trim & "/" & Me.lstYear.Text.ToString.Trim
    End Sub

    ''' <summary>
    ''' Builds the same string as lstMonth_TextChanged, so txtDate reflects whichever combo changed
    ''' last.
    ''' </summary>
    Private Sub lstYear_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstYear.TextChanged, lstYear.SelectedIndexChanged

        If Not IsActivated Then
            Exit Sub
        End If

        txtDate.Text = Me.lstMonth.Text.ToString.Trim & "/" & Me.lstYear.Text.ToString.Trim

    End Sub

    ''' <summary>
    ''' Downloads the data for the lot chosen in lstLots2, encrypts it and saves it as that lot's
    ''' .def file, which lstLots_SelectedIndexChanged can later load. The IsActivated check and the
    ''' already-present check return early and skip the shared cleanup after End Try. The
    ''' already-present path resets the cursor, progress bar and IsBusy itself.
    ''' </summary>
    Private Sub lstLots2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLots2.SelectedIndexChanged

        Dim str, ui_text As String
        Dim i As Integer

        Try

            If Not IsActivated Then
                Exit Sub
            End If

            ' Marks the application busy before any lookup, so every exit path has to clear IsBusy
            ' again.
            Application.UseWaitCursor = True
            MyParent._Software.IsBusy = True


            ' Looks up the lot's row in dt by position, assuming dt rows line up with lstLots2
            ' items. row is a form-level field, so if nothing matches it keeps the last row
            ' examined.
            For i = 0 To lstLots2.Items.Count - 1
                row = dt.Rows.Item(i)
                If row.Item(0).ToString.Trim = lstLots2.SelectedItem.ToString.Trim Then
                    Exit For
                End If
            Next i


            ' A lot already listed in lstLots is not downloaded again, and its existing file stays
            ' as it is.
            If lstLots.Items.Contains(lstLots2.SelectedItem) Then
                Application.UseWaitCursor = False
                MyParent.ToolStripProgressBar1.Visible = False

                MyParent._Software.IsBusy = False

                Exit Sub
            End If

            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True


            ' Column 2 of the matched row holds the address template.
            str = row.Item(2).ToString.Trim

            ' Every occurrence of "UPDATE" in the template is replaced by the trimmed lot name to
            ' form the request for this lot.
            str = str.Replace("UPDATE", lstLots2.SelectedItem.ToString.Trim)

            ' A fresh clsInternet is created for each download and stored on MyParent, where the
            ' cleanup below disposes it.
            MyParent._Internet = New clsInternet
            MyParent._Internet.SetMyParent = MyParent

            ui_text = MyParent._Internet.GetHTMLText(str, "text/plain", 1, False)

            MyParent.ToolStripProgressBar1.Value = 40

            MyParent.ToolStripProgressBar1.Value = 60

            ' Verschluesseln
            MyParent._Encryptor.Set_Data = ui_text
            ' Encrypting before saving is required for loading. lstLots_SelectedIndexChanged
            ' rejects files whose raw text shows "SOLUTION" and decrypts everything else.
            MyParent._Encryptor.Encrypt()
            ui_text = MyParent._Encryptor.Get_Data

            ' ----------
            ' Adding the lot does not select it, so the file is not loaded here; that happens when
            ' the user picks it in lstLots. A lot whose file was not written is not added.
            If MyParent._Writer.SaveText(DirectCast(ui_text, String), MyParent.NanoCheck_Path & "\nanocheck_" & lstLots2.Text.Trim & ".def", IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252")) Then lstLots.Items.Add(lstLots2.Text.Trim)
            ' lstLots is enabled once it holds at least one lot.
            If lstLots.Items.Count > 0 Then
                lstLots.Enabled = True
            End If

            MyParent.ToolStripProgressBar1.Value = 70
            Application.UseWaitCursor = False
            MyParent.ToolStripProgressBar1.Visible = False
            IstBeipackzettel = False


        Catch ex As Exception

            ' After logging, the download object is disposed here as well. The cleanup after End
            ' Try then runs for this path too.
            WriteError("Sub lstLots2_SelectedIndexChanged", ex)
            If Not MyParent._Internet Is Nothing Then
                MyParent._Internet.Dispose()
            End If
        End Try

        ' Runs after both normal completion and a caught exception. It ends the parent's timer,
        ' closes the wait window if it is still open, and resets the cursor, progress bar, busy
        ' flag and download object.
        MyParent.StopUhrBeenden()

        If Not (MyParent._Warten_Fenster Is Nothing) Then
            If Not MyParent._Warten_Fenster.IsDisposed Then
                MyParent._Warten_Fenster.Close()
            End If
        End If

        Application.UseWaitCursor = False
        MyParent.ToolStripProgressBar1.Visible = False

        MyParent._Software.IsBusy = False

        If Not MyParent._Internet Is Nothing Then
            MyParent._Internet.Dispose()
        End If


    End Sub

    ''' <summary>
    ''' The KeyUp handlers treat the WL, Sample1 and Sample2 boxes as an eight-row, three-column
    ''' grid. Enter, Return and Down move one row down, Up moves one row up, and Left and Right move
    ''' between columns of the same row.
    ''' </summary>
    Private Sub txtWL1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWL1.KeyUp
        ' In Windows Forms, Keys.Enter and Keys.Return have the same value, so either test alone
        ' would match the same key.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtWL2.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample1_1.Focus()
        End If

    End Sub

    Private Sub txtWL2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWL2.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtWL3.Focus()
        End If
        If e.KeyCode = Keys.Right Then
            txtSample1_2.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtWL1.Focus()
        End If

    End Sub

    Private Sub txtWL3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWL3.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtWL4.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample1_3.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtWL2.Focus()
        End If

    End Sub

    Private Sub txtWL4_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWL4.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtWL5.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample1_4.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtWL3.Focus()
        End If

    End Sub

    Private Sub txtWL5_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWL5.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtWL6.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample1_5.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtWL4.Focus()
        End If

    End Sub

    Private Sub txtWL6_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWL6.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtWL7.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample1_6.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtWL5.Focus()
        End If

    End Sub

    Private Sub txtWL7_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWL7.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtWL8.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample1_7.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtWL6.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Down from the last wavelength row wraps to the top of the solution 1 sample column.
    ''' </summary>
    Private Sub txtWL8_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWL8.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample1_1.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample1_8.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtWL7.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The first sample row has no Up handling, so Up leaves focus here.
    ''' </summary>
    Private Sub txtSample1_1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample1_1.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample1_2.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtWL1.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample2_1.Focus()
        End If


    End Sub

    Private Sub txtSample1_2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample1_2.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample1_3.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtWL2.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample2_2.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample1_1.Focus()
        End If

    End Sub

    Private Sub txtSample1_3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample1_3.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample1_4.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtWL3.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample2_3.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample1_2.Focus()
        End If

    End Sub

    Private Sub txtSample1_4_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample1_4.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample1_5.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtWL4.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample2_4.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample1_3.Focus()
        End If

    End Sub

    Private Sub txtSample1_5_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample1_5.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample1_6.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtWL5.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample2_5.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample1_4.Focus()
        End If

    End Sub

    Private Sub txtSample1_6_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample1_6.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample1_7.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtWL6.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample2_6.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample1_5.Focus()
        End If

    End Sub

    Private Sub txtSample1_7_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample1_7.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample1_8.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtWL7.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample2_7.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample1_6.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Down from the last solution 1 sample wraps to the top of the solution 2 column.
    ''' </summary>
    Private Sub txtSample1_8_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample1_8.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample2_1.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtWL8.Focus()
        End If

        If e.KeyCode = Keys.Right Then
            txtSample2_8.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample1_7.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The top of the solution 2 column handles only Left and Down. It is the right-hand edge, so
    ''' it has no Right, and being the top row it has no Up.
    ''' </summary>
    Private Sub txtSample2_1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample2_1.KeyUp

        If e.KeyCode = Keys.Left Then
            txtSample1_1.Focus()
        End If

        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            txtSample2_2.Focus()
        End If

    End Sub

    Private Sub txtSample2_2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample2_2.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample2_3.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtSample1_2.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample2_1.Focus()
        End If

    End Sub

    Private Sub txtSample2_3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample2_3.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample2_4.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtSample1_3.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample2_2.Focus()
        End If

    End Sub

    Private Sub txtSample2_4_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample2_4.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample2_5.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtSample1_4.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample2_3.Focus()
        End If

    End Sub

    Private Sub txtSample2_5_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample2_5.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample2_6.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtSample1_5.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample2_4.Focus()
        End If

    End Sub

    Private Sub txtSample2_6_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample2_6.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample2_7.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtSample1_6.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample2_5.Focus()
        End If

    End Sub

    Private Sub txtSample2_7_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample2_7.KeyUp

        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtSample2_8.Focus()
        End If

        If e.KeyCode = Keys.Left Then
            txtSample1_7.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample2_6.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The last grid box handles only Left and Up, so Down, Enter and Right do not move focus from
    ''' here.
    ''' </summary>
    Private Sub txtSample2_8_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSample2_8.KeyUp

        If e.KeyCode = Keys.Left Then
            txtSample1_8.Focus()
        End If

        If e.KeyCode = Keys.Up Then
            txtSample2_7.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Each TextChanged handler in this region passes its own box to the shared Text_Changed
    ''' routine, so any per-box handling lives in one place.
    ''' </summary>
    Private Sub txtSample1_1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample1_1.TextChanged
        Text_Changed(txtSample1_1)
    End Sub

    Private Sub txtSample1_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample1_2.TextChanged
        Text_Changed(txtSample1_2)
    End Sub

    Private Sub txtSample1_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample1_3.TextChanged
        Text_Changed(txtSample1_3)
    End Sub

    Private Sub txtSample1_4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample1_4.TextChanged
        Text_Changed(txtSample1_4)
    End Sub

    Private Sub txtSample1_5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample1_5.TextChanged
        Text_Changed(txtSample1_5)
    End Sub

    Private Sub txtSample1_6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample1_6.TextChanged
        Text_Changed(txtSample1_6)
    End Sub

    Private Sub txtSample1_7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample1_7.TextChanged
        Text_Changed(txtSample1_7)
    End Sub

    Private Sub txtSample1_8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample1_8.TextChanged
        Text_Changed(txtSample1_8)
    End Sub

    ''' <summary>
    ''' The solution 1 tolerance boxes are forwarded the same way. Filling them in
    ''' lstLots_SelectedIndexChanged therefore also goes through Text_Changed.
    ''' </summary>
    Private Sub txtDelta1_1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_1.TextChanged
        Text_Changed(txtDelta1_1)
    End Sub

    Private Sub txtDelta1_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_2.TextChanged
        Text_Changed(txtDelta1_2)
    End Sub

    Private Sub txtDelta1_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_3.TextChanged
        Text_Changed(txtDelta1_3)
    End Sub

    Private Sub txtDelta1_4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_4.TextChanged
        Text_Changed(txtDelta1_4)
    End Sub

    Private Sub txtDelta1_5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_5.TextChanged
        Text_Changed(txtDelta1_5)
    End Sub

    Private Sub txtDelta1_6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_6.TextChanged
        Text_Changed(txtDelta1_6)
    End Sub

    Private Sub txtDelta1_7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_7.TextChanged
        Text_Changed(txtDelta1_7)
    End Sub

    Private Sub txtDelta1_8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_8.TextChanged
        Text_Changed(txtDelta1_8)
    End Sub


    ''' <summary>
    ''' The solution 2 sample boxes follow the same pattern as the solution 1 boxes.
    ''' </summary>
    Private Sub txtSample2_1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample2_1.TextChanged
        Text_Changed(txtSample2_1)
    End Sub

    Private Sub txtSample2_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample2_2.TextChanged
        Text_Changed(txtSample2_2)
    End Sub

    Private Sub txtSample2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample2_3.TextChanged
        Text_Changed(txtSample2_3)
    End Sub

    Private Sub txtSample2_4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample2_4.TextChanged
        Text_Changed(txtSample2_4)
    End Sub

    Private Sub txtSample2_5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample2_5.TextChanged
        Text_Changed(txtSample2_5)
    End Sub

    Private Sub txtSample2_6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample2_6.TextChanged
        Text_Changed(txtSample2_6)
    End Sub

    Private Sub txtSample2_7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample2_7.TextChanged
        Text_Changed(txtSample2_7)
    End Sub

    Private Sub txtSample2_8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSample2_8.TextChanged
        Text_Changed(txtSample2_8)
    End Sub

    ''' <summary>
    ''' The solution 2 tolerance boxes are also forwarded to Text_Changed, each with its own box.
    ''' </summary>
    Private Sub txtDelta2_1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta2_1.TextChanged
        Text_Changed(txtDelta2_1)
    End Sub

    Private Sub txtDelta2_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta2_2.TextChanged
        Text_Changed(txtDelta2_2)
    End Sub

    Private Sub txtDelta2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta2_3.TextChanged
        Text_Changed(txtDelta2_3)
    End Sub

#End Region


End Class
