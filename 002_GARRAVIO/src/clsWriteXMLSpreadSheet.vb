' Exports the tables of a DataSet into a SpreadsheetML (XML spreadsheet) document and writes it to
' disk. Each table that has rows becomes one worksheet, and cells are typed and styled by column
' type. The caller sets the owner form through SetMyParent, may set an encoding and a target path,
' and then calls CopyToSpreadSheet. CopyToSpreadSheet builds its styles with GetStyle and the
' document properties with GetDocInfo, and both read settings from the owner form. Failures are
' logged through the owner form instead of being thrown, and Dispose releases the DataSet that was
' last exported.
Option Strict On
Option Explicit On
Imports SpreadsheetML
Friend Class clsWriteXMLSpreadSheet
    Implements IDisposable
#Region "Class Level Declarations"
    ''' <summary>
    ''' Set by either Dispose overload. It is exposed through IsDisposed but does not block further
    ''' calls.
    ''' </summary>
    Private disposed As Boolean = False
    ''' <summary>
    ''' Owner form that supplies the language helper, the value-column settings, the digit count,
    ''' file moving and error logging. Almost every method here dereferences it without a check, so
    ''' it must be set before CopyToSpreadSheet is called.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Invariant culture, so Double.ToString always writes a "." decimal separator (12.5 becomes
    ''' "12.5") whatever the user's locale is.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    Private ExRow As DataRow = Nothing
    ''' <summary>
    ''' Holds the table currently being exported. After the export it still points at the last table
    ''' visited, and CleanUp disposes that table.
    ''' </summary>
    Private ExTable2 As DataTable = Nothing
    ''' <summary>
    ''' This is the caller's own DataSet, not a copy. CleanUp disposes it, so the caller must not
    ''' use it after disposing this object.
    ''' </summary>
    Private ExDataSet As DataSet = Nothing
    ''' <summary>
    ''' When it is left as Nothing, WriteDocument is called without an encoding argument.
    ''' </summary>
    Private enc As System.Text.Encoding = Nothing
    ''' <summary>
    ''' No member of this class assigns a non-empty value here, so GetDocInfo uses the fixed GUID
    ''' key unless that changes.
    ''' </summary>
    Private FileTitle As String = String.Empty
    Private FileDescription As String = String.Empty
    ''' <summary>
    ''' Target path. When it is empty, the document is built but never written.
    ''' </summary>
    Private Speicherort As String = String.Empty
#End Region
#Region "Properties"
    Friend WriteOnly Property Set_Encoding() As System.Text.Encoding
        Set(ByVal value As System.Text.Encoding)
            enc = value
        End Set
    End Property
    ''' <summary>
    ''' The last three characters of the path are replaced with "xml" when writing, so "report.xls"
    ''' is saved as "report.xml". A path shorter than three characters makes Substring throw, and
    ''' that error is only logged.
    ''' </summary>
    Friend WriteOnly Property Save_To_File() As String
        Set(ByVal value As String)
            Speicherort = value
        End Set
    End Property
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property
#End Region
#Region "Private shared Log and Error-Part"
    ''' <summary>
    ''' Releases the exported DataSet and the last table visited, and clears every field. It is
    ''' called only from Dispose(True).
    ''' </summary>
    Private Sub CleanUp()
        Try

            ExRow = Nothing
            If Not ExTable2 Is Nothing Then
                ExTable2.Dispose()
                ExTable2 = Nothing
            End If
            If Not ExDataSet Is Nothing Then
                ExDataSet.Dispose()
                ExDataSet = Nothing
            End If
            CI = Nothing
            enc = Nothing
            FileTitle = String.Empty
            FileDescription = String.Empty
            Speicherort = String.Empty
            FileTitle = Nothing
            FileDescription = Nothing
            Speicherort = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub
    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If (Not disposed) Then
                If (disposing) Then
                    CleanUp()
                    disposed = True
                End If
            End If
            ' Marked disposed even when disposing is False, so a later Dispose(True) would skip
            ' CleanUp.
            disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above. 
            Dispose(True)
            ' Dispose(True) has already done the cleanup, so finalization is suppressed.
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the class and caller name to the message and hands it to the owner form's logger. Any
    ''' exception raised while logging is swallowed, including the one caused by MyParent being
    ''' Nothing, so in that case errors disappear silently.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim strI As String = "Class clsWriteXMLSpreadSheet, " & Caller & ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(strI, e)
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Constructors and Destructors"
    Friend Sub New()
        MyBase.New()
        disposed = False
    End Sub
#End Region
#Region "Methods"
    ''' <summary>
    ''' Must be assigned before CopyToSpreadSheet, GetDocInfo or a GetStyle call with negative
    ''' Digits, because all of them read from this form.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the number of Decimal, Double and Single cells written, counting empty ones too. It
    ''' returns 0 only when the outer Try fails, so the count is still returned when only the save
    ''' step failed. DisplayFirstHeader affects just the first table; later tables always get a
    ''' header row.
    ''' </summary>
    Friend Function CopyToSpreadSheet(ByRef eds As DataSet, _
                                      ByVal DisplayFirstHeader As Boolean) As Integer
        Dim numAllCells As Integer = 0

        ExDataSet = eds

        ' The styles are built before the Try block. GetStyle logs its own errors and returns a
        ' partly built style instead of throwing. The text styles ignore the -99 digit value.
        Dim hStyle As CSpreadsheetMlStyle = GetStyle("strHeaderStyle", StyleFormat.IsText, "Arial", 12, True, False, Color.Navy, -99)
        Dim strStyle As CSpreadsheetMlStyle = GetStyle("strValueStyle", StyleFormat.IsText, "Arial", 12, False, False, Color.Black, -99)
        ' Each numeric style has a fixed digit count from 0 to 4, so the GetStyle branch that
        ' reads Table_Digits is never reached from here.
        Dim intStyle As CSpreadsheetMlStyle = GetStyle("intValueStyle", StyleFormat.IsNumber, "Arial", 12, False, False, Color.Black, 0)
        Dim num1Style As CSpreadsheetMlStyle = GetStyle("num1ValueStyle", StyleFormat.IsNumber, "Arial", 12, False, False, Color.Black, 1)
        Dim num2Style As CSpreadsheetMlStyle = GetStyle("num2ValueStyle", StyleFormat.IsNumber, "Arial", 12, False, False, Color.Black, 2)
        Dim num3Style As CSpreadsheetMlStyle = GetStyle("num3ValueStyle", StyleFormat.IsNumber, "Arial", 12, False, False, Color.Black, 3)
        Dim num4Style As CSpreadsheetMlStyle = GetStyle("num4ValueStyle", StyleFormat.IsNumber, "Arial", 12, False, False, Color.Black, 4)
        Dim mySpreadsheetDoc As CSpreadsheetMLDocument = Nothing
        Dim Oworksheet As CSpreadsheetMlWorksheet = Nothing
        Dim cell As CSpreadsheetMlTableCell = Nothing
        Dim row As CSpreadsheetMlTableRow = Nothing
        Dim WorkSheetName As String
        ' Still -99 in the logged message when a failure happens before the table loop starts.
        Dim intTable As Integer = -99
        Try
            Dim p As Integer
            Dim z As Integer
            Dim Zelle As Integer
            Dim Stellen As Integer
            Dim IsExcl As Boolean
            Dim j As Integer
#Region "Create a SpreadsheetML document"
            Try
                mySpreadsheetDoc = New CSpreadsheetMLDocument

                mySpreadsheetDoc.SetDocumentInfo(GetDocInfo)

                ' Add style to the document.
                mySpreadsheetDoc.AddStyle(hStyle)
                ' Add style to the document.
                mySpreadsheetDoc.AddStyle(strStyle)

                ' Add style to the document.
                mySpreadsheetDoc.AddStyle(intStyle)
                ' Add style to the document.
                mySpreadsheetDoc.AddStyle(num1Style)
                ' Add style to the document.
                mySpreadsheetDoc.AddStyle(num2Style)
                ' Add style to the document.
                mySpreadsheetDoc.AddStyle(num3Style)
                ' Add style to the document.
                mySpreadsheetDoc.AddStyle(num4Style)

                ' Add worksheets to the document.
                For intTable = 0 To ExDataSet.Tables.Count - 1
                    ExTable2 = ExDataSet.Tables(intTable)
                    ' Tables with no rows are skipped, so the workbook can have fewer sheets than
                    ' the DataSet has tables.
                    If ExTable2.Rows.Count > 0 Then
                        WorkSheetName = MyParent._lang.CorrectChars(ExTable2.TableName)
                        Oworksheet = mySpreadsheetDoc.AddWorkSheet(WorkSheetName)
                        ' This row is added even when no header is written, so in that case the
                        ' sheet starts with a row that holds no cells and the data begins on the
                        ' next row.
                        row = Oworksheet.Tbl.AddRow
                        If intTable > 0 Or DisplayFirstHeader Then
                            For p = 0 To ExTable2.Columns.Count - 1
                                cell = row.AddCell
                                cell.Datentyp = CellDataTypes.String
                                cell.Value = ExTable2.Columns(p).ColumnName
                                cell.SetStyle(hStyle)
                            Next
                        End If
                        For z = 0 To ExTable2.Rows.Count - 1
                            ExRow = ExTable2.Rows(z)
                            row = Oworksheet.Tbl.AddRow
                            For Zelle = 0 To ExTable2.Columns.Count - 1

                                cell = row.AddCell
#Region "workaround for text"
                                ' Columns are matched by exact type identity. Any type not tested
                                ' below, such as DateTime, ends up as a Number-typed cell with no
                                ' value and no style.
                                If ExTable2.Columns(Zelle).DataType Is System.Type.GetType("System.String") Then
                                    cell.Datentyp = CellDataTypes.String
                                    If ExRow(Zelle) Is System.DBNull.Value Then
                                        cell.Value = String.Empty
                                    Else
                                        cell.Value = ExRow(Zelle).ToString
                                    End If
                                    cell.SetStyle(strStyle)
                                Else
                                    ' The Boolean check sits inside the non-string branch. The
                                    ' float and integer checks further down then run for every
                                    ' non-string column and simply do not match Booleans.
                                    If ExTable2.Columns(Zelle).DataType Is System.Type.GetType("System.Boolean") Then
                                        cell.Datentyp = CellDataTypes.Boolean
                                        ' A DBNull in a Boolean column is written as an empty
                                        ' cell.
                                        If ExRow(Zelle) Is System.DBNull.Value Then
                                            cell.Value = String.Empty
                                        ElseIf CType(ExRow(Zelle), Boolean) Then
                                            cell.Value = "1"
                                        Else
                                            cell.Value = "0"
                                        End If
                                        cell.SetStyle(strStyle)
                                    Else
                                        cell.Datentyp = CellDataTypes.Number
                                    End If
                                    ' For Decimal, Double and Single columns, the cell type was
                                    ' already set to Number just above.
                                    If ExTable2.Columns(Zelle).DataType Is System.Type.GetType("System.Decimal") Or _
                                       ExTable2.Columns(Zelle).DataType Is System.Type.GetType("System.Double") Or _
                                       ExTable2.Columns(Zelle).DataType Is System.Type.GetType("System.Single") Then
                                        If ExRow(Zelle) Is System.DBNull.Value Then
                                            cell.Value = String.Empty
                                        Else
                                            ' A value equal to -999999 is written as an empty
                                            ' cell, exactly like DBNull. Any other value, for
                                            ' example 3.25, becomes "3.25".
                                            If CType(ExRow(Zelle), Double) <> -999999.0# Then
                                                cell.Value = CType(ExRow(Zelle), Double).ToString(CI)
                                                cell.Value = cell.Value.Replace(",", ".")
                                            Else
                                                cell.Value = String.Empty
                                            End If
                                        End If
                                        ' Counts every float-type cell, including those left empty
                                        ' by DBNull or -999999.
                                        numAllCells = numAllCells + 1
                                        ' When ValueColumns is Nothing, float cells get no style
                                        ' at all.
                                        If Not MyParent._Software.ValueColumns Is Nothing Then
                                            ' ---------------------------------------------
                                            ' change for 2.5.0
                                            ' ---------------------------------------------
                                            IsExcl = False
                                            ' ValueColumns holds column indexes. The loop does not
                                            ' stop at the first match; it only needs to know
                                            ' whether Zelle appears anywhere in the array.
                                            For j = 0 To MyParent._Software.ValueColumns.GetUpperBound(0)
                                                If Zelle = MyParent._Software.ValueColumns(j) Then
                                                    IsExcl = True
                                                End If
                                            Next j
                                            If IsExcl Then
                                                Stellen = -99
                                                ' A Table_Digits value of 0 or more overrides the
                                                ' digits derived from the cell text. The cell text
                                                ' has already been formatted at this point, and it
                                                ' may be empty.
                                                If MyParent.Table_Digits > -1 Then
                                                    Stellen = MyParent.Table_Digits
                                                Else
                                                    Stellen = MyParent.GetDigits(cell.Value)
                                                End If
                                                ' Digit counts from 0 to 4 pick the matching style.
                                                ' Anything else, for example 6 or -99, falls back to
                                                ' the 0-digit style.
                                                Select Case Stellen
                                                    Case 0
                                                        cell.SetStyle(intStyle)
                                                    Case 1
                                                        cell.SetStyle(num1Style)
                                                    Case 2
                                                        cell.SetStyle(num2Style)
                                                    Case 3
                                                        cell.SetStyle(num3Style)
                                                    Case 4
                                                        cell.SetStyle(num4Style)
                                                    Case Else
                                                        cell.SetStyle(intStyle)
                                                End Select
                                            Else
                                                ' Float columns not listed in ValueColumns get the
                                                ' text style "@".
                                                cell.SetStyle(strStyle)
                                            End If
                                        End If
                                    End If
                                    ' ----------------------------------------------
                                    ' end of change for 2.5.0
                                    ' ----------------------------------------------
                                    If ExTable2.Columns(Zelle).DataType Is System.Type.GetType("System.Int32") Or _
                                       ExTable2.Columns(Zelle).DataType Is System.Type.GetType("System.Int64") Or _
                                       ExTable2.Columns(Zelle).DataType Is System.Type.GetType("System.Int16") Or _
                                       ExTable2.Columns(Zelle).DataType Is System.Type.GetType("System.Byte") Then
                                        If ExRow(Zelle) Is System.DBNull.Value Then
                                            cell.Value = String.Empty
                                        Else
                                            ' Int16, Int32, Int64 and Byte values are widened to
                                            ' Long and written with CStr, with -999999 written as
                                            ' empty. Byte values can never reach that value.
                                            If CType(ExRow(Zelle), Long) <> -999999 Then
                                                cell.Value = CStr(CType(ExRow(Zelle), Long))
                                            Else
                                                cell.Value = String.Empty
                                            End If

                                        End If
                                        cell.SetStyle(intStyle)
                                    End If
                                End If
#End Region
                            Next Zelle
                        Next z
                    End If
                Next intTable

                ' Save the spreadsheet.
                Try
                    ' Writing happens only after every sheet is built, so any failure while
                    ' building the sheets means nothing is written.
                    If Speicherort <> String.Empty Then
                        If System.IO.File.Exists(Speicherort) Then
                            ' The existence check uses the original path, not the ".xml" name that
                            ' is written. The two differ unless the path already ends in "xml".
                            MyParent.MoveFile(Speicherort)
                        End If
                        Dim iTmp As Integer = Speicherort.Length - 3
                        Dim TmpName As String = Speicherort.Substring(0, iTmp) & "xml"
                        If Not enc Is Nothing Then
                            mySpreadsheetDoc.WriteDocument(TmpName, enc)
                        Else
                            mySpreadsheetDoc.WriteDocument(TmpName)
                        End If
                    End If
                Catch exE2 As Exception
                    ' IO Error
                    Dim strI(4) As String
                    ' Save failures are logged and the function goes on to hide the progress bar
                    ' and return the count.
                    strI(0) = "Function CopyToSpreadSheet, Exception 1, present tab = "
                    strI(1) = intTable.ToString(CI)
                    strI(2) = ", DisplayFirstHeader = "
                    strI(3) = DisplayFirstHeader.ToString(CI)
                    Dim strThrown As String = String.Concat(strI)
                    WriteError(strThrown, exE2)
                End Try
#End Region
                ' Reached only on the normal path. After a build failure the progress bar stays
                ' visible, and only the wait cursor is reset.
                MyParent.ToolStripProgressBar1.Visible = False
                Return numAllCells
            Catch ex As Exception
                Dim strI(4) As String
                strI(0) = "Function CopyToSpreadSheet, Exception 2, present tab = "
                strI(1) = intTable.ToString(CI)
                strI(2) = ", DisplayFirstHeader = "
                strI(3) = DisplayFirstHeader.ToString(CI)
                Dim strThrown As String = String.Concat(strI)
                WriteError(strThrown, ex)
                Application.UseWaitCursor = False
            End Try
            ' Reached only after the outer Catch, because the success path returns above.
            Return 0
        Finally
            ' Only the local references are cleared here. ExDataSet, ExTable2 and ExRow keep their
            ' references until Dispose.
            hStyle = Nothing
            strStyle = Nothing
            intStyle = Nothing
            num1Style = Nothing
            num2Style = Nothing
            num3Style = Nothing
            num4Style = Nothing
            cell = Nothing
            row = Nothing
            Oworksheet = Nothing
            mySpreadsheetDoc = Nothing
        End Try
    End Function
    ''' <summary>
    ''' StyleType takes StyleFormat values as Integers. A negative Digits value takes the digit
    ''' count from the owner form's Table_Digits. On error, the style is returned as far as it was
    ''' built.
    ''' </summary>
    Private Function GetStyle(ByVal ID As String, _
                              ByVal StyleType As Integer, _
                              ByVal FontName As String, _
                              ByVal FontSize As Integer, _
                              ByVal IsBold As Boolean, _
                              ByVal IsItalic As Boolean, _
                              ByVal fColor As Color, _
                              ByVal Digits As Integer) As CSpreadsheetMlStyle
        Dim style As CSpreadsheetMlStyle = New CSpreadsheetMlStyle(ID)
        Dim font As CSpreadsheetMlFont = New CSpreadsheetMlFont
        Try
            Select Case StyleType
                Case StyleFormat.IsText
                    ' Text is Excel's number format "@".
                    style.NumberFormat = eStyleNumberFormat.ExcelNumberFormatSyntax
                    ' Text cells use the "@" format so that the spreadsheet application keeps them
                    ' as text.
                    style.NumberFormatString = "@"
                Case StyleFormat.IsNumber
                    style.NumberFormat = eStyleNumberFormat.ExcelNumberFormatSyntax
                    If Digits < 0 Then
                        style.NumberFormatString = frmUVIS.GetDecimalFormat(MyParent.Table_Digits)
                    Else
                        style.NumberFormatString = frmUVIS.GetDecimalFormat(Digits)
                    End If
                ' No call in this class asks for a date style.
                Case StyleFormat.IsDate
                    style.NumberFormat = eStyleNumberFormat.GeneralDate
            End Select

            font.FontName = FontName
            font.FontSize = FontSize
            ' Color equality includes the known-color identity. A color built from ARGB values
            ' matching Navy is not equal to Color.Navy and falls through to black. Any color
            ' not listed also gives black.
            Select Case fColor
                Case Color.Red
                    font.SetColor(SpreadsheetMlColorNames.Red)
                Case Color.Green
                    font.SetColor(SpreadsheetMlColorNames.Green)
                Case Color.Blue
                    font.SetColor(SpreadsheetMlColorNames.Blue)
                Case Color.Fuchsia
                    font.SetColor(SpreadsheetMlColorNames.Fuchsia)
                Case Color.Yellow
                    font.SetColor(SpreadsheetMlColorNames.Yellow)
                Case Color.Purple
                    font.SetColor(SpreadsheetMlColorNames.Purple)
                Case Color.Navy
                    font.SetColor(SpreadsheetMlColorNames.Navy)
                Case Color.Maroon
                    font.SetColor(SpreadsheetMlColorNames.Maroon)
                Case Color.Gray
                    font.SetColor(SpreadsheetMlColorNames.Gray)
                Case Color.Lime
                    font.SetColor(SpreadsheetMlColorNames.Lime)
                Case Color.Olive
                    font.SetColor(SpreadsheetMlColorNames.Olive)
                Case Color.Aqua
                    font.SetColor(SpreadsheetMlColorNames.Aqua)
                Case Else
                    font.SetColor(SpreadsheetMlColorNames.Black)
            End Select


            If IsItalic Then
                font.Italic = eSwitcher.On
            Else
                font.Italic = eSwitcher.Off
            End If
            If IsBold Then
                font.Bold = eSwitcher.On
            Else
                font.Bold = eSwitcher.Off
            End If
            style.Font = font
            ' Every style is left-aligned, the numeric ones included.
            style.HoriAlignement = eStyleAlignmentHorizontal.Left
        Catch ex As Exception
            Dim strI(15) As String
            strI(0) = "Function GetStyle, ID = "
            strI(1) = ID
            strI(2) = ", StyleType = "
            strI(3) = StyleType.ToString(CI)
            strI(4) = ", FontName = "
            strI(5) = FontName
            strI(6) = ", FontSize = "
            strI(7) = FontSize.ToString(CI)
            strI(8) = ", IsBold = "
            strI(9) = IsBold.ToString
            strI(10) = ", IsItalic = "
            strI(11) = IsItalic.ToString
            strI(12) = ", fColor.Name = "
            strI(13) = fColor.Name
            strI(14) = ", Digits = "
            strI(15) = Digits.ToString(CI)
            Dim strThrown As String = String.Concat(strI)
            WriteError(strThrown, ex)
            Application.UseWaitCursor = False
        Finally
            ' This clears only the local variable. The style still holds the font through
            ' style.Font when that assignment was reached.
            If Not font Is Nothing Then
                font = Nothing
            End If
        End Try
        Return style
    End Function
    ''' <summary>
    ''' Builds the document properties from the owner form's user and company data. If a step fails,
    ''' the fields filled so far are kept and the object is still returned.
    ''' </summary>
    Private Function GetDocInfo() As CDocumentInfo
        Dim DocInfo As CDocumentInfo = New CDocumentInfo
        Try
            DocInfo.Author = MyParent._MN_User.User_Name
            DocInfo.Title = FileTitle
            ' An empty title makes the GUID request use a fixed key instead of the title.
            If FileTitle = String.Empty Then
                DocInfo.Guid = MyParent.WriteGUID("MN_EXCEL_XML_SPREADSHEET", "WriteXMLSpreadSheet")
            Else
                DocInfo.Guid = MyParent.WriteGUID(FileTitle, "WriteXMLSpreadSheet")
            End If
            DocInfo.Description = FileDescription
            DocInfo.Created = MyParent.Get_Date_String
            DocInfo.Company = MyParent._MN_User.Company_Name
            ' AppName holds the running application's product version string.
            DocInfo.AppName = Application.ProductVersion
        Catch ex As Exception
            WriteError("Function GetDocInfo", ex)
            Application.UseWaitCursor = False
        End Try
        Return DocInfo
    End Function
    ''' <summary>
    ''' These values are compared against the Integer StyleType parameter in GetStyle, so any new
    ''' member must get a distinct number there as well.
    ''' </summary>
    Private Enum StyleFormat
        IsText = 0
        IsNumber = 1
        IsDate = 2
    End Enum
#End Region
End Class
