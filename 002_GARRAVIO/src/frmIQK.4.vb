' Works out which reference-data row belongs to a grid row, copies the grid rows of the current
' method into GTable, and sets per-row number formats in Grid1. GetTestDataRow builds a three-part
' key of test, cuvette and photometer. The cuvette part comes from GetCell, which returns either a
' fixed size for a test number or the result of GetCellSizeRect, and GetCellSizeRect reads the
' row's XMLNames(12) cell. An empty cuvette disables printing and preview, so those buttons
' reflect the most recent lookup. SelectLines walks Grid1, keeps the rows that UseRow accepts,
' applies the user and date filters, and passes each kept row to CreateGRow. SetGridDigits uses
' GetCellFormat to format each row by its digit count.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Data.OracleClient

Partial Friend Class frmIQK
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns the dt_MN_Teste row for the key, or Nothing when no row matches, when no cuvette can
	''' be found, or when an exception has been logged.
	''' </summary>
	Private Function GetTestDataRow(ByRef row As DataGridViewRow, ByVal Nr As String, ByVal SN As String) As DataRow
		Dim dr As DataRow = Nothing
		Try
			Dim iKeys(2) As DataColumn
			Dim sKeys(2) As String
			Dim OrderCode As String
			sKeys(0) = Nr
			' The photometer key is "0" when SN is empty, "1" when SN contains "UV" (ordinal, so
			' case-sensitive), and "2" otherwise. For example, "X-UV5" gives "1" and "X-500" gives
			' "2".
			sKeys(2) = "0"
			If SN <> String.Empty Then
				If SN.IndexOf("UV", StringComparison.Ordinal) > -1 Then
					sKeys(2) = "1"
				Else
					sKeys(2) = "2"
				End If
			End If
			With dt_MN_Teste
				iKeys(0) = .Columns("Test")
				iKeys(1) = .Columns("Kuevette")
				iKeys(2) = .Columns("Photometer")
                ' An empty Nr makes Substring throw. The Catch logs the error and the function
                ' returns Nothing.
                OrderCode = Nr.Substring(0, 1)
                'NCSV3: suppressing of LCK 0xx
                If OrderCode = "0" Or OrderCode = "8" Or OrderCode = "6" Then
                    ' These test numbers always use cuvette "14" and never read the grid row, so
                    ' the print and preview buttons keep whatever state the previous call gave
                    ' them.
                    sKeys(1) = "14"
                Else
                    'kuevette
                    sKeys(1) = GetCell(row, Nr)
                    ' An empty cuvette key cannot match a row, so the lookup is skipped and output
                    ' is disabled. Any non-empty value turns output back on before the Find.
                    If sKeys(1).Trim() = String.Empty Then
                        cmdPrint.Enabled = False
                        cmdPreview.Enabled = False
                        Return Nothing
                    Else
                        cmdPrint.Enabled = True
                        cmdPreview.Enabled = True
                    End If
                End If
				' The primary key is set again on each call because Rows.Find with a value array
				' needs a key, and it compares the values in key-column order. sKeys must
				' therefore stay in the same Test, Kuevette, Photometer order as iKeys.
				.PrimaryKey = iKeys
				dr = .Rows.Find(sKeys)
			End With
		Catch ex As Exception
			WriteError("Function GetTestDataRow, Nr = " & Nr, ex)
		End Try
		Return dr
	End Function
	''' <summary>
	''' Maps a test number to a cuvette size string. An empty result means "no cuvette", and
	''' GetTestDataRow then disables print and preview.
	''' </summary>
	Private Function GetCell(ByRef row As DataGridViewRow, ByVal Nr As String) As String
		Try
			Select Case Nr
				' These numbers deliberately give no cuvette, so GetTestDataRow returns Nothing
				' for them.
				Case "3091"
					Return String.Empty
				Case "3011"
					Return String.Empty
				Case "3021"
					Return String.Empty
				' For the fixed cases below, the size depends only on the test number and not on
				' the row contents.
				Case "3041" 'Lindan 10
					Return "10"
                Case "3051" 'Lindan 50
                    Return "50"
                Case "3061"
                    Return "50"
                Case "3081"
                    Return "50"
                Case "3101" 'Lindan Heptachlor epoxid 95
                    Return "14"
                Case "3031" 'Lindan 2
                    Return "2"
                Case "3041" 'Pflanzenschutz Standard 10
                    Return "10"
                Case "3401" 'NSP Parathion (Methyl,Ethyl) 10
                    Return "10"
                Case "3411" 'NSP Hexachlorcyclohexan 10
                    Return "10"
                Case "3421" 'NSP Fenamiphos Fenpropimorph 10
                    Return "10"
                Case "3431" 'NSP Malathion (Diazinon) 10
                    Return "10"
                Case "3441" 'NSP Propanil (Linuron) 10
                    Return "10"
                Case "3451" 'NSP Oximino Bromoxynil 10
                    Return "10"
                Case "3461" 'NSP Dichlorvos (Methiocarb) 10
                    Return "10"
                Case "3471" 'NSP Methamidophos Pyrimicarb (Acephat) 10
                    Return "10"
                Case "3481" 'NSP 1-Naphtol 10
                    Return "10"
                Case "3491" 'NSP Aldicarb Maneb Methomyl 10
                    Return "10"
                Case "3511" 'Rückstände
                    Return "20"
				Case "1631" 'Kohlenwasserstoffe IR Caarbontetrachlorid
					Return String.Empty
				Case "1651" 'Kohlenwasserstoffe IR Trichlorethen
					Return GetCellSizeRect(row, Nr)
                Case "1771" 'TOC Berylliumfluorid
                    Return String.Empty

                Case "1021" 'Chrom-VI 10
                    Return "10"
                Case "1163" 'Benzoepyren 50
                    Return "50"
                Case "1711" 'Cyanide (2) Soil 50
                    Return "50"
                Case "1591" 'Teneside in Soil 50
                    Return "50"


                ' For these tests the size depends on the row's own XMLNames(12) value, so they
                ' are resolved in GetCellSizeRect.
                Case "1051" 'Nitrat Soil 10-50
                    Return GetCellSizeRect(row, Nr)
                Case "1052" 'Nitrat Fluessig
                    Return GetCellSizeRect(row, Nr)
                Case "1161" 'Benzoepyren
                    Return GetCellSizeRect(row, Nr)
                Case "1201" 'CSB
                    ' Example: for 1201, an XMLNames(12) value of 0 gives "10", 1 gives "50", and
                    ' 2 gives an empty string.
                    Return GetCellSizeRect(row, Nr)
                Case "1251" 'Cyanide
                    Return GetCellSizeRect(row, Nr)
                Case "1301" 'Phosphat Phosphor ortho wasser
                    Return GetCellSizeRect(row, Nr)
                Case "1361" 'Gesamtphosphor Wasser + Abwasser
                    Return GetCellSizeRect(row, Nr)
                Case "1421" 'Gesamtchlor
                    Return GetCellSizeRect(row, Nr)
                Case "1441" 'Formaldehyd
                    Return GetCellSizeRect(row, Nr)
                Case "1481" 'Phenoindex
                    Return GetCellSizeRect(row, Nr)
                Case "1511" 'Ammonium 0-3
                    Return GetCellSizeRect(row, Nr)
                Case "1531" 'Ammonium Trinkwasser
                    Return GetCellSizeRect(row, Nr)
                Case "1601" 'Cadmium
                    Return GetCellSizeRect(row, Nr)
                Case "1621" 'Chrom ges
                    Return GetCellSizeRect(row, Nr)
                Case "1651" 'Chrom VI
                    Return GetCellSizeRect(row, Nr)
                Case "1671" 'Chrom VI em. Cr(6)
                    Return GetCellSizeRect(row, Nr)
                Case "1751" 'Eisen ges
                    Return GetCellSizeRect(row, Nr)
                Case "1781" 'Eisen (3)
                    Return GetCellSizeRect(row, Nr)
                Case "1881" 'Kobalt
                    Return GetCellSizeRect(row, Nr)
                Case "1951" 'Kupfer
                    Return GetCellSizeRect(row, Nr)

                Case "1101" 'Mangan (1) Trinkwasser
                    Return GetCellSizeRect(row, Nr)
                Case "1131" 'Molybdän Wasser + Abwasser 1131
                    Return GetCellSizeRect(row, Nr)
                Case "1321" 'Nitrit (3)
                    Return GetCellSizeRect(row, Nr)
                Case "1341" 'Nitrit (3) Abwasser
                    Return GetCellSizeRect(row, Nr)

				' Any test number that is not listed yields empty, which stops the data-row
				' lookup.
				Case Else
					Return String.Empty
			End Select
        Catch ex As Exception
			' An error also returns empty, so the caller treats it like an unknown test.
			WriteError("Function GetCell, Nr = " & Nr, ex)
			Return String.Empty
		End Try
	End Function
    '***************************************************************
    Private Function GetCellSizeRect(ByRef row As DataGridViewRow, ByVal Test As String) As String
        Try
            ' Val reads leading digits and turns non-numeric text into 0. For example, " 2 " gives
            ' 2 and "abc" gives 0. A null cell value makes ToString throw, which is logged, and
            ' the function returns empty.
            Dim nameCuvetteSize As Integer = CInt((Val(row.Cells(XMLNames(12)).Value.ToString.Trim)))

            ' Values below 1, including unparsable text, give a size only for 1201, 1651 and 1781.
            ' Every other test falls through to empty.
            If (nameCuvetteSize < 1) Then
                Select Case Test
                    Case "1201" 'CSB
                        Return "10"
                    Case "1651" 'Chrom 6
                        Return "10"
                    Case "1781" 'Eisen 3
                        Return "10"
                End Select
            ElseIf nameCuvetteSize = 1 Then
                Select Case Test
                    Case "1051" 'Nitrat Soil
                        Return "10"
                    Case "1052" 'Nitrat Fluessig
                        Return "10"
                    Case "1161" 'Benzoepyren
                        Return "10"
                    Case "1251" 'Cyanid
                        Return "10"
                    Case "1361" 'Phosphat ges
                        Return "10"
                    Case "1481" 'Phenol
                        Return "10"
                    Case "1531" 'Ammmonium 0-3
                        Return "10"
                    Case "1601" 'Cadmium
                        Return "10"
                    Case "1621" 'Chrom
                        Return "10"
                    Case "1751" 'Eisen 0-3 ges
                        Return "10"
                    Case "1881" 'Kobalt
                        Return "10"
                    Case "1951" 'Kupfer
                        Return "10"
                    Case "1321" 'Nitrit 1-10
                        Return "10"
                    Case "1341" 'Nitrit Abwasser
                        Return "10"
                    Case "1201" 'CSB
                        Return "50"
                    Case "1651" 'Chrom 6
                        Return "50"
                    Case "1781" 'Eisen 3
                        Return "50"
                End Select
            ElseIf nameCuvetteSize = 2 Then
                Select Case Test
                    Case "1301" 'Phosphat ortho
                        Return "10"
                    Case "1441" 'Formaldehyd
                        Return "10"
                    Case "1481" 'Phenol
                        Return "10"
                    Case "1511" 'Ammmonium 0-3
                        Return "10"
                    Case "1671" 'Chrom VI em. Cr(6)
                        Return "50"
                    Case "1101" 'Mangan
                        Return "10"
                    Case "1131" 'Molybdän
                        Return "10"
                    Case "1051" 'Nitrat soil
                        Return "50"
                    Case "1052" 'Nitrat Fluessig
                        Return "50"
                    Case "1161" 'Benzoepyren
                        Return "50"
                    Case "1251" 'Cyanid
                        Return "50"
                    Case "1361" 'Phosphat ges
                        Return "50"
                    Case "1481" 'Phenol
                        Return "50"
                    Case "1531" 'Ammmonium 0-3
                        Return "50"
                    Case "1601" 'Cadmium
                        Return "50"
                    Case "1621" 'Chrom
                        Return "50"
                    Case "1751" 'Eisen 0-3 ges
                        Return "50"
                    Case "1881" 'Kobalt
                        Return "50"
                    Case "1951" 'Kupfer
                        Return "50"
                    Case "1321" 'Nitrit 1-10
                        Return "50"
                    Case "1341" 'Nitrit Abwasser
                        Return "50"
                End Select
            ElseIf nameCuvetteSize = 3 Then
                'für 50mm-Rechteck gelten dann die selben Tests wie über 10mm-Rundglas
                Select Case Test
                    ' Example: 1301 gives "10" at level 2 and "50" at level 3.
                    Case "1301" 'Phosphat ortho
                        Return "50"
                    Case "1441" 'Formaldehyd
                        Return "50"
                    Case "1481" 'Phenol
                        Return "50"
                    Case "1511" 'Ammmonium 0-3
                        Return "50"
                    Case "1671" 'Chrom VI em. Cr(6)
                        Return "50"
                    Case "1101" 'Mangan
                        Return "50"
                    Case "1131" 'Molybdän
                        Return "50"
                End Select
            End If

            ' Values above 3, and tests not listed for the current level, return empty.
            Return String.Empty
        Catch ex As Exception
            ' After logging, control falls through to the empty return after the Try.
            WriteError("Function GetCellSizeRect", ex)
        End Try
        Return String.Empty
    End Function
    '***************************************************************
	Private Function GetSpecialTestDataRow(ByVal Nr As String, ByVal mName As String) As DataRow
		' Returns the first non-deleted special method with this number and name, or Nothing.
		Dim dr As DataRow = Nothing
		Try
			With dv_Special_Methods
				' Nr is inserted without quotes, so it must read as a numeric literal in the
				' filter expression. Single quotes in mName are doubled so the name stays one
				' string literal. The filter stays on the shared view after the call returns.
				.RowFilter = "[Method_NUMBER] = " & Nr & " AND [Method_NAME] = '" & Replace(mName, "'", "''") & "' AND [DELETED] = False"
				If dv_Special_Methods.Count > 0 Then
					dr = dv_Special_Methods(0).Row
				End If
			End With
		Catch ex As Exception
			WriteError("Function GetSpecialTestDataRow, Nr = " & Nr & ", mName = " & mName, ex)
		End Try
		Return dr
	End Function

    '#################################################################
	Private Function SelectLines() As Boolean
		' Rebuilds GTable from Grid1 and returns True only if at least one row was added.
		Dim row As DataGridViewRow = Nothing
		' Sets the format used to parse the date text in column 3. If both radio buttons are
		' checked, month-day-year wins because it is tested last.
		Dim iFormat As String = "yyyy-MM-dd"
		Try
			If rbtTagMonatJahr.Checked Then
				iFormat = "dd-MM-yyyy"
			End If
			If rbtMonatTagJahr.Checked Then
				iFormat = "MM-dd-yyyy"
			End If
			' Only the date part of each picker is used, and the range includes both ends. A
			' reversed range aborts before GTable is cleared, so its previous contents stay.
			If chkDatum.Checked Then
				AbDatum = DateTimePicker1.Value.Date
				BisDatum = DateTimePicker2.Value.Date
				If AbDatum > BisDatum Then
					DateTimePicker2.Focus()
					Media.SystemSounds.Hand.Play()
					Return False
				End If
			End If
			' Or evaluates both operands. A missing user or a missing method number aborts before
			' any change is made.
			If SelectedAnwender = String.Empty Or Methodennummer = String.Empty Then
				Grid1.Focus()
				Media.SystemSounds.Hand.Play()
				Return False
			End If
			' GTable is cleared only after every check has passed.
			GTable.Rows.Clear()
			Dim deleted As Boolean = False
			Dim Bemerkung As String = String.Empty
			Dim sKenn As String = String.Empty
			Dim Wert As Double = 0
			Dim StConc As Double = 0
			Dim StConcD As Double = 0
			Dim Datum_DT As Date = Nothing
			Dim iCount As Integer = 0
			Dim SN As String = String.Empty
			Dim TestLOT As String = String.Empty
			Dim StandardLOT As String = String.Empty
			Dim NTU As Integer = 0
			Dim SetNTU As Integer = 0
			Dim Zeit As String = String.Empty
			Dim Anzahl As Integer = 0
			Dim i As Integer
			For i = 0 To Grid1.Rows.Count - 1
				row = Grid1.Rows(i)
				'####################################################################################
				If UseRow(row) Then
					' Cells are read both by fixed index and by XMLNames entries. DBNull in the
					' concentration, count and NTU cells becomes 0. An exception on any row ends
					' the loop and returns False, even if rows were already added.
					Datum = row.Cells(3).Value.ToString()
					Datum_DT = MakeDateFromString(Datum, iFormat)
					Wert = CDbl(row.Cells(4).Value)
					' Datum and Anwender are form fields, so they hold the values of the last row
					' that was read.
					Anwender = row.Cells(5).Value.ToString()
					SN = row.Cells(6).Value.ToString()
					If row.Cells(7).Value Is DBNull.Value Then
						StConc = 0
					Else
						StConc = CDbl(row.Cells(7).Value)
					End If
					If row.Cells(8).Value Is DBNull.Value Then
						StConcD = 0
					Else
						StConcD = CDbl(row.Cells(8).Value)
					End If
					TestLOT = row.Cells(9).Value.ToString
					StandardLOT = row.Cells(10).Value.ToString
					sKenn = row.Cells(2).Value.ToString()
					Bemerkung = row.Cells(XMLNames(8)).Value.ToString
					Zeit = row.Cells(XMLNames(4)).Value.ToString
					If row.Cells(XMLNames(5)).Value Is DBNull.Value Then
						Anzahl = 0
					Else
						Anzahl = CInt(row.Cells(XMLNames(5)).Value)
					End If
					If row.Cells(XMLNames(22)).Value Is DBNull.Value Then
						NTU = 0
					Else
						NTU = CInt(row.Cells(XMLNames(22)).Value)
					End If
					If row.Cells(XMLNames(23)).Value Is DBNull.Value Then
						SetNTU = 0
					Else
						SetNTU = CInt(row.Cells(XMLNames(23)).Value)
					End If
					deleted = CBool(row.Cells("deleted").Value)
					' Four cases follow: selected user with date range, selected user only, date
					' range only, and all users. The date test includes both AbDatum and BisDatum.
					If rbtSelectedUser.Checked Then
						If SelectedAnwender = row.Cells(5).Value.ToString() Then
							If chkDatum.Checked Then ' nur nach selected user
								If Datum_DT >= AbDatum And Datum_DT <= BisDatum Then
									CreateGRow(Wert, StConc, StConcD, SN, TestLOT, StandardLOT, sKenn, Bemerkung, NTU, SetNTU, Zeit, Anzahl, deleted)
									iCount += 1
								End If
							Else
								'nur nach selected user
								CreateGRow(Wert, StConc, StConcD, SN, TestLOT, StandardLOT, sKenn, Bemerkung, NTU, SetNTU, Zeit, Anzahl, deleted)
								iCount += 1
							End If
						End If
					Else
						If chkDatum.Checked Then ' nur nach datum
							If Datum_DT >= AbDatum And Datum_DT <= BisDatum Then
								CreateGRow(Wert, StConc, StConcD, SN, TestLOT, StandardLOT, sKenn, Bemerkung, NTU, SetNTU, Zeit, Anzahl, deleted)
								iCount += 1
							End If
						Else
							'alle Anwender
							CreateGRow(Wert, StConc, StConcD, SN, TestLOT, StandardLOT, sKenn, Bemerkung, NTU, SetNTU, Zeit, Anzahl, deleted)
							iCount += 1
						End If
					End If
				End If
			Next
			If iCount > 0 Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			WriteError("Function SelectLines", ex)
		Finally
			' Clears the local row reference on every exit path.
			row = Nothing
		End Try
		Return False
	End Function

    ''' <summary>
    ''' In IQK mode, a row must match the method number, its column 7 value rounded to 3 decimals
    ''' must equal StandardValue rounded the same way, and its column 16 digits must equal
    ''' MethodenDigits. Otherwise only the number and the digits must match. For example, 2.0004 and
    ''' 2.0 both round to 2.000 and count as equal. A DBNull in column 7 throws, is logged, and
    ''' gives False.
    ''' </summary>
    Private Function UseRow(ByRef row As DataGridViewRow) As Boolean
        Try
            'Check selected Row for IQK or normal
            If IsIQK Then
                'Check for correct Methodns.Number
                If row.Cells(0).Value.ToString <> Methodennummer Then
                    Return False
                End If
                'Check standardvalue,digits
                Dim cellValue As Double = Math.Round(CDbl(row.Cells(7).Value), 3)
                If cellValue = Math.Round(StandardValue, 3) And CInt(Val(row.Cells(16).Value.ToString)) = MethodenDigits Then
                    Return True
                End If

            Else
                'Check for correct Methodns.Number
                If row.Cells(0).Value.ToString = Methodennummer And CInt(Val(row.Cells(16).Value.ToString)) = MethodenDigits Then
                    Return True
                End If
            End If
        Catch ex As Exception
            WriteError("Function UseRow", ex)
        End Try
        Return False
    End Function
    '#################################################################

    '#################################################################
    Private Sub SetGridDigits()
        ' For each row, reads the digit count from XMLNames(12) and applies the matching display
        ' format to the value and result columns that are visible.
        Try
            Dim row As Integer
            For row = 0 To Grid1.Rows.Count - 1
                'first check row value existing
                If Grid1.Rows(row) Is Nothing Then Continue For
                'second check cell existing
                If Grid1.Rows(row).Cells(XMLNames(12)) Is Nothing Then Continue For
                If Grid1.Rows(row).Cells(XMLNames(12)).Value Is Nothing Then Continue For
                'valid Digits?
                Dim d As Integer = CInt(Val(Grid1.Rows(row).Cells(XMLNames(12)).Value.ToString))
                Dim test As String = Grid1.Rows(row).Cells(XMLNames(0)).Value.ToString
                ' When no digits are stored, CheckDigits is consulted. If it returns True, the
                ' current d is written back into the cell.
                If d = 0 AndAlso CheckDigits(test, d) Then
                    Grid1.Rows(row).Cells(XMLNames(12)).Value = d
                End If
                Dim cellFormat As String = GetCellFormat(d)

                'sets new cell format of values or results
                If Grid1.Columns(XMLNames(6)).Visible Then
                    ' The format is applied by making each cell current, which moves the grid
                    ' selection. The last row's cell is left current when the loop ends.
                    Grid1.CurrentCell = Grid1.Rows(row).Cells(XMLNames(6))
                    Grid1.CurrentCell.Style.Format = cellFormat
                End If
                If Grid1.Columns(XMLNames(14)).Visible Then
                    Grid1.CurrentCell = Grid1.Rows(row).Cells(XMLNames(14))
                    Grid1.CurrentCell.Style.Format = cellFormat
                End If
            Next
            ' Commits any pending edit and then repaints, so the new formats are shown at once.
            Grid1.EndEdit()
            Grid1.Invalidate()
            Grid1.Refresh()
        Catch ex As Exception
            WriteError("Sub SetGridDigits", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Digit counts 0 to 4 give that many decimal places. Any other value, including negatives,
    ''' falls back to one decimal. For example, 2 gives "###0.00", so 3.14159 is shown as 3.14.
    ''' </summary>
    Private Shared Function GetCellFormat(Digits As Integer) As String
        Select Case Digits
            Case 0
                Return "###0"
            Case 1
                Return "###0.0"
            Case 2
                Return "###0.00"
            Case 3
                Return "###0.000"
            Case 4
                Return "###0.0000"
            Case Else
                Return "###0.0"
        End Select
	End Function
#Region " Windows Form Designer generated code "
#End Region
End Class
