' Resets the statistics form's measurement grid and its state, sets which grid columns may be
' edited, loads a fixed ten-row data set for a check calculation, and restarts print paging after
' printing. Löschen may ask for confirmation, calls CheckSaved, empties the grid rows, then calls
' SetTableWriteMode and resets flags, buttons and labels. Fill_DIN_Check writes straight into dt
' and calls NeuBerechnen. Löschen and SetTableWriteMode clear IsDINMode, which Fill_DIN_Check
' sets, while Seite is reset both by Löschen and at the end of each print job.
Imports System.Drawing.Printing
Imports System.Text
Imports Microsoft.Office.Interop.Excel

Partial Friend Class frmStatistik
    Inherits System.Windows.Forms.Form

    ' Mode of CheckSaved: 0 = closing, 1 = data are dropped (load, delete).
    Private Enum eCommand
        BreakClick = 1
    End Enum

    ''' <summary>
    ''' Returns True once the form is reset and False when the user declines, when the first row
    ''' holds no data, or when clearing fails. If IstAbbruch is set, both the empty check and the
    ''' prompt are skipped.
    ''' </summary>
    Private Function Löschen(ByVal Anzeigen As Boolean) As Boolean
        Dim i, Result As Integer
        Dim Message As String

        If Not IstAbbruch Then
            If Grid1.Rows(0).Cells(1).Value.ToString <> String.Empty Or _
                Grid1.Rows(0).Cells(2).Value.ToString <> String.Empty Then

                ' Passing Anzeigen as False clears the grid without asking.
                If Anzeigen Then
                    Message = MyParent._lang.GetLangVal("frmStatistik", "Daten Loeschen")
                    Result = MessageBox.Show(Message, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Stop)
                    ' No means the user declined and nothing is cleared.
                    If Result = MsgBoxResult.No Then Return False
                End If

            Else
                Return False
            End If
        End If

        CheckSaved(eCommand.BreakClick)

        Try
            Try
                Grid1.Rows(0).Cells(2).Value = String.Empty
                Grid1.Select()
                Grid1.Rows(0).Cells(2).Selected = True

                cmdMessen.Enabled = False
                ' Column 1 of the data table is made writable so the loop below can empty it.
                dt.Columns(1).ReadOnly = False
                ' The rows cleared follow the count list, so a SelectedIndex of 5 clears rows 0 to
                ' 9, which are the ten rows that Fill_DIN_Check fills.
                For i = 0 To lstAnzahl.SelectedIndex + 4
                    Grid1.Rows(i).Cells(1).Value = String.Empty
                    Grid1.Rows(i).Cells(2).Value = String.Empty
                    ' Columns 3 and 4 of each row are set back to True and 1.
                    Grid1.Rows(i).Cells(3).Value = True
                    Grid1.Rows(i).Cells(4).Value = 1
                Next

                SetTableWriteMode()
                Grid1.Rows(0).Cells(2).Selected = True
                Grid1.Columns(3).ReadOnly = True

            Catch ex As Exception
                ' A failure here returns False before any flag is reset, so the form keeps its
                ' previous state.
                Return False
            End Try

            TableIsFilled = False
            TableIsFixed = False
            FirstValue = -99999
            SecondValue = -99999
            IsCalculated = False
            cmdSpeichern.Enabled = False
            cmdAbbrechen.Enabled = False
            Seite = 0

            ClearImage()

            Windows.Forms.Application.UseWaitCursor = False
            MyParent._Software.Abbrechen = True
            Windows.Forms.Application.UseWaitCursor = False
            optWater.Enabled = True
            optBlind.Enabled = True
            lstAnzahl.Enabled = True
            lstKüvette.Enabled = True
            lstWellenlänge.Enabled = True
            cmdAbbrechen.Enabled = False
            SavedAsFile = False
            MethodIsSet = False

            MyParent.New_Method_Is_Saved = False
            MyParent.New_Method_Is_In_Database = False
            ' A grid that was disabled is enabled again and set to validate its input.
            If Grid1.Enabled = False Then
                Grid1.CausesValidation = True
                Grid1.Enabled = True
            End If
            ClearLabels()
            chkSimulation.Enabled = True

            Dim log As String = " --- user " & MyParent._MN_User.User_Name & " deleted photometer mesurements from 'Create Method Window'"
            MyParent._Log_Writer.WriteLog(log, 4, 1095)

            IsDINMode = False

            Return True
        Catch ex As Exception
            WriteError("Function Löschen, Anzeigen = " & Anzeigen.ToString, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Columns 0 and 1 stay read-only and columns 2 and 3 are editable, except in simulation mode,
    ''' where column 1 can also be typed in.
    ''' </summary>
    Private Sub SetTableWriteMode()
        Try
            Grid1.Columns(0).ReadOnly = True
            Grid1.Columns(3).ReadOnly = False
            Grid1.Columns(2).ReadOnly = False

            If chkSimulation.Checked = True Then
                Grid1.Columns(1).ReadOnly = False
            Else
                Grid1.Columns(1).ReadOnly = True
                ' Leaving simulation also ends DIN mode.
                IsDINMode = False
            End If

        Catch ex As Exception
            WriteError("Sub SetTableWriteMode", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fixes the list choices, writes ten preset pairs into the table and recalculates.
    ''' </summary>
    Private Sub Fill_DIN_Check()
        Try
            lstAlpha.SelectedIndex = 2
            lstAnzahl.SelectedIndex = 5
            lstReg.SelectedIndex = 0

            ' Column 2 gets 0.05, 0.10 and so on up to 0.50 for rows 0 to 9.
            For i As Integer = 0 To 9
                dt.Rows(i)(2) = 0.05 * (i + 1)
            Next


            dt.Rows(0)(1) = 3.06
            dt.Rows(1)(1) = 3.522
            dt.Rows(2)(1) = 3.707
            dt.Rows(3)(1) = 4.28
            dt.Rows(4)(1) = 5.058
            dt.Rows(5)(1) = 5.51
            dt.Rows(6)(1) = 5.703
            dt.Rows(7)(1) = 6.205
            dt.Rows(8)(1) = 7.156
            dt.Rows(9)(1) = 7.178

            ' Accepting the changes marks the preset values as the table's unmodified state.
            dt.AcceptChanges()
            Grid1.Columns(1).ReadOnly = True
            Grid1.Columns(2).ReadOnly = True
            Grid1.Refresh()

            IsDINMode = True
            txtMethodenName.Text = "Test DIN 32645:2008-11"
            lstWellenlänge.Text = "550"

            ' The calculation runs on the preset data with IsDINMode already set.
            NeuBerechnen()
        Catch ex As Exception
            WriteError("Sub Fill_DIN_Check", ex)
        End Try
    End Sub


    Private Sub PrintDocument1_EndPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        ' The page counter and the first standard restart so the next print job begins from the
        ' first page.
        Seite = 0
        StartIndex = 0
    End Sub
End Class
