' Stand-in, not part of OpenOffice/LibreOffice: the in-process Calc behind the CLI-UNO stand-in
' (Uno.vb). A document holds sheets of cells in memory; cells take numbers (setValue) and text
' (insertString), a number format and an alignment; storeAsURL writes the document as an XML
' spreadsheet (SpreadsheetFile.vb) and loadComponentFromURL reads one back. Columns and rows
' count from 0 here, as in UNO.

Namespace OfficeStandIn

    Friend NotInheritable Class CalcContext
        Implements css.uno.XComponentContext

        Private ReadOnly _serviceManager As New CalcServiceManager()

        Public Function getServiceManager() As css.lang.XMultiServiceFactory Implements css.uno.XComponentContext.getServiceManager
            Return _serviceManager
        End Function
    End Class

    ''' <summary>Knows one service, the desktop that loads documents; other names give Nothing.</summary>
    Friend NotInheritable Class CalcServiceManager
        Implements css.lang.XMultiServiceFactory

        Public Function createInstance(ByVal aServiceSpecifier As String) As Object Implements css.lang.XMultiServiceFactory.createInstance
            If aServiceSpecifier = "com.sun.star.frame.Desktop" Then Return New CalcDesktop()
            Return Nothing
        End Function
    End Class

    Friend NotInheritable Class CalcDesktop
        Implements css.frame.XComponentLoader

        ''' <summary>
        ''' "private:factory/scalc" gives a new document with one empty sheet, "Sheet1"; a file URL
        ''' opens an XML spreadsheet. There are no frames, so the target and flags change nothing.
        ''' </summary>
        Public Function loadComponentFromURL(ByVal URL As String, ByVal TargetFrameName As String, ByVal SearchFlags As Integer,
                                             ByVal Arguments() As css.beans.PropertyValue) As css.lang.XComponent Implements css.frame.XComponentLoader.loadComponentFromURL
            If URL = "private:factory/scalc" Then Return New CalcDocument({New SheetData("Sheet1")})
            Return New CalcDocument(SpreadsheetFile.Read(CalcDocument.FilePath(URL)))
        End Function
    End Class

    Friend NotInheritable Class CalcDocument
        Implements css.lang.XComponent, css.sheet.XSpreadsheetDocument, css.frame.XStorable, css.util.XNumberFormatsSupplier

        Friend ReadOnly Sheets As New List(Of CalcSheet)
        Friend ReadOnly NumberFormats As New CalcNumberFormats()

        Friend Sub New(ByVal data As IEnumerable(Of SheetData))
            For Each sheet In data
                Sheets.Add(New CalcSheet(Me, sheet))
            Next
        End Sub

        Public Function getSheets() As css.sheet.XSpreadsheets Implements css.sheet.XSpreadsheetDocument.getSheets
            Return New CalcSheets(Me)
        End Function

        Public Sub storeAsURL(ByVal sURL As String, ByVal lArguments() As css.beans.PropertyValue) Implements css.frame.XStorable.storeAsURL
            SpreadsheetFile.Write(FilePath(sURL), Sheets.Select(Function(s) s.Data))
        End Sub

        Public Function getNumberFormats() As css.util.XNumberFormats Implements css.util.XNumberFormatsSupplier.getNumberFormats
            Return NumberFormats
        End Function

        ''' <summary>
        ''' The file a "file:///..." URL names; "file:////tmp/a.ods" (a path after "file:///")
        ''' and "file:///tmp/a.ods" both give /tmp/a.ods.
        ''' </summary>
        Friend Shared Function FilePath(ByVal url As String) As String
            If Not url.StartsWith("file:///", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("not a file URL: " & url)
            Dim path As String = Uri.UnescapeDataString(url.Substring(8))
            If IO.Path.DirectorySeparatorChar = "/"c AndAlso Not path.StartsWith("/") AndAlso Not (path.Length > 1 AndAlso path(1) = ":"c) Then
                path = "/" & path
            End If
            Return path
        End Function

        ''' <summary>Sheet names are unique in a document, whatever their case.</summary>
        Friend Function FindSheet(ByVal name As String) As CalcSheet
            Return Sheets.Find(Function(s) String.Equals(s.Data.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Friend NotInheritable Class CalcSheets
        Implements css.sheet.XSpreadsheets, css.container.XIndexAccess

        Private ReadOnly _doc As CalcDocument

        Friend Sub New(ByVal doc As CalcDocument)
            _doc = doc
        End Sub

        Public Function getElementNames() As String() Implements css.sheet.XSpreadsheets.getElementNames
            Return _doc.Sheets.Select(Function(s) s.Data.Name).ToArray()
        End Function

        ''' <summary>A position past the end appends the sheet.</summary>
        Public Sub insertNewByName(ByVal aName As String, ByVal nPosition As Short) Implements css.sheet.XSpreadsheets.insertNewByName
            If _doc.FindSheet(aName) IsNot Nothing Then Throw New ArgumentException("a sheet is already named " & aName)
            Dim position As Integer = Math.Min(Math.Max(CInt(nPosition), 0), _doc.Sheets.Count)
            _doc.Sheets.Insert(position, New CalcSheet(_doc, New SheetData(aName)))
        End Sub

        Public Function getByName(ByVal aName As String) As Global.uno.Any Implements css.sheet.XSpreadsheets.getByName
            Dim sheet = _doc.FindSheet(aName)
            If sheet Is Nothing Then Throw New ArgumentException("no sheet named " & aName)
            Return New Global.uno.Any(sheet)
        End Function

        ''' <summary>The last sheet of a document cannot be removed.</summary>
        Public Sub removeByName(ByVal Name As String) Implements css.sheet.XSpreadsheets.removeByName
            Dim sheet = _doc.FindSheet(Name)
            If sheet Is Nothing Then Throw New ArgumentException("no sheet named " & Name)
            If _doc.Sheets.Count = 1 Then Throw New InvalidOperationException("a document keeps at least one sheet")
            _doc.Sheets.Remove(sheet)
        End Sub

        Public Function getCount() As Integer Implements css.container.XIndexAccess.getCount
            Return _doc.Sheets.Count
        End Function

        Public Function getByIndex(ByVal Index As Integer) As Global.uno.Any Implements css.container.XIndexAccess.getByIndex
            Return New Global.uno.Any(_doc.Sheets(Index))
        End Function
    End Class

    ''' <summary>A block of cells of one sheet; positions in it count from its top left cell.</summary>
    Friend Class CalcRange
        Implements css.sheet.XSheetCellRange, css.sheet.XCellRangeAddressable

        Friend Sheet As CalcSheet
        Friend StartRow, StartColumn, EndRow, EndColumn As Integer

        Friend Sub New(ByVal sheet As CalcSheet, ByVal startRow As Integer, ByVal startColumn As Integer, ByVal endRow As Integer, ByVal endColumn As Integer)
            Me.Sheet = sheet
            Me.StartRow = startRow
            Me.StartColumn = startColumn
            Me.EndRow = endRow
            Me.EndColumn = endColumn
        End Sub

        Public Function getCellByPosition(ByVal nColumn As Integer, ByVal nRow As Integer) As css.table.XCell Implements css.table.XCellRange.getCellByPosition
            If nColumn < 0 OrElse nRow < 0 OrElse StartColumn + nColumn > EndColumn OrElse StartRow + nRow > EndRow Then
                Throw New ArgumentOutOfRangeException("nColumn, nRow", "outside the range")
            End If
            Return New CalcCell(Sheet, StartRow + nRow, StartColumn + nColumn)
        End Function

        ''' <summary>The name is a cell or block of the sheet, e.g. "B7" or "A1:C3".</summary>
        Public Function getCellRangeByName(ByVal aRange As String) As css.table.XCellRange Implements css.table.XCellRange.getCellRangeByName
            Dim parts() As String = aRange.Split(":"c)
            If parts.Length > 2 Then Throw New ArgumentException("not a cell range: " & aRange)
            Dim r1, c1 As Integer
            CellNames.Parse(parts(0), r1, c1)
            If parts.Length = 1 Then Return New CalcCell(Sheet, r1 - 1, c1 - 1)
            Dim r2, c2 As Integer
            CellNames.Parse(parts(1), r2, c2)
            Return New CalcRange(Sheet, Math.Min(r1, r2) - 1, Math.Min(c1, c2) - 1, Math.Max(r1, r2) - 1, Math.Max(c1, c2) - 1)
        End Function

        Public Function getSpreadsheet() As css.sheet.XSpreadsheet Implements css.sheet.XSheetCellRange.getSpreadsheet
            Return Sheet
        End Function

        Public Function getRangeAddress() As css.table.CellRangeAddress Implements css.sheet.XCellRangeAddressable.getRangeAddress
            Return New css.table.CellRangeAddress With {.StartColumn = StartColumn, .StartRow = StartRow, .EndColumn = EndColumn, .EndRow = EndRow}
        End Function
    End Class

    Friend NotInheritable Class CalcSheet
        Inherits CalcRange
        Implements css.sheet.XSpreadsheet, css.container.XNamed

        ' The size of a sheet in LibreOffice Calc 7.4: 16384 columns, 1048576 rows.
        Private Const LastColumn As Integer = 16383
        Private Const LastRow As Integer = 1048575

        Friend ReadOnly Document As CalcDocument
        Friend ReadOnly Data As SheetData

        Friend Sub New(ByVal doc As CalcDocument, ByVal sheetData As SheetData)
            MyBase.New(Nothing, 0, 0, LastRow, LastColumn)
            Sheet = Me
            Document = doc
            Data = sheetData
        End Sub

        Public Function createCursorByRange(ByVal aRange As css.sheet.XSheetCellRange) As css.sheet.XSheetCellCursor Implements css.sheet.XSpreadsheet.createCursorByRange
            Dim a = DirectCast(aRange, css.sheet.XCellRangeAddressable).getRangeAddress()
            Return New CalcCursor(Me, a.StartRow, a.StartColumn, a.EndRow, a.EndColumn)
        End Function

        Public Function getName() As String Implements css.container.XNamed.getName
            Return Data.Name
        End Function

        Public Sub setName(ByVal aName As String) Implements css.container.XNamed.setName
            Dim other = Document.FindSheet(aName)
            If other IsNot Nothing AndAlso other IsNot Me Then Throw New ArgumentException("a sheet is already named " & aName)
            Data.Name = aName
        End Sub
    End Class

    Friend NotInheritable Class CalcCursor
        Inherits CalcRange
        Implements css.sheet.XSheetCellCursor

        Friend Sub New(ByVal sheet As CalcSheet, ByVal startRow As Integer, ByVal startColumn As Integer, ByVal endRow As Integer, ByVal endColumn As Integer)
            MyBase.New(sheet, startRow, startColumn, endRow, endColumn)
        End Sub

        ''' <summary>Moves to the last cell of the used area (A1 on an empty sheet).</summary>
        Public Sub gotoEnd() Implements css.table.XCellCursor.gotoEnd
            Dim lastRow, lastColumn As Integer
            Sheet.Data.GetUsedEnd(lastRow, lastColumn)
            StartRow = Math.Max(lastRow - 1, 0)
            EndRow = StartRow
            StartColumn = Math.Max(lastColumn - 1, 0)
            EndColumn = StartColumn
        End Sub
    End Class

    Friend NotInheritable Class CalcCell
        Inherits CalcRange
        Implements css.table.XCell, css.text.XText, css.beans.XPropertySet, css.sheet.XCellAddressable

        ' Alignments by their css.table.CellHoriJustify number: STANDARD, LEFT, CENTER, RIGHT, BLOCK, REPEAT.
        Private Shared ReadOnly HoriJustify() As String = {Nothing, "Left", "Center", "Right", "Justify", "Fill"}

        Friend Sub New(ByVal sheet As CalcSheet, ByVal row As Integer, ByVal column As Integer)
            MyBase.New(sheet, row, column, row, column)
        End Sub

        Private Function Data(ByVal create As Boolean) As CellData
            Return Sheet.Data.GetCell(StartRow + 1, StartColumn + 1, create)
        End Function

        ''' <summary>0 for text and empty cells.</summary>
        Public Function getValue() As Double Implements css.table.XCell.getValue
            Dim cell = Data(False)
            If cell Is Nothing Then Return 0
            If TypeOf cell.Content Is Double Then Return DirectCast(cell.Content, Double)
            If TypeOf cell.Content Is Boolean Then Return If(DirectCast(cell.Content, Boolean), 1, 0)
            If TypeOf cell.Content Is DateTime Then Return DirectCast(cell.Content, DateTime).ToOADate()
            Return 0
        End Function

        Public Sub setValue(ByVal nValue As Double) Implements css.table.XCell.setValue
            Dim cell = Data(True)
            cell.Formula = Nothing
            cell.Content = nValue
        End Sub

        Public Function getString() As String Implements css.text.XText.getString
            Dim cell = Data(False)
            If cell Is Nothing Then Return String.Empty
            If Not String.IsNullOrEmpty(cell.Formula) Then Return cell.Formula
            Return Convert.ToString(cell.Content, CultureInfo.CurrentCulture)
        End Function

        Public Function createTextCursor() As css.text.XTextCursor Implements css.text.XText.createTextCursor
            Return New CalcTextCursor()
        End Function

        ''' <summary>
        ''' The cursor stands at the end of the cell's text, so the string is appended; with
        ''' bAbsorb it replaces the text. The cell holds text afterwards.
        ''' </summary>
        Public Sub insertString(ByVal xRange As css.text.XTextCursor, ByVal aString As String, ByVal bAbsorb As Boolean) Implements css.text.XText.insertString
            Dim text As String = If(bAbsorb, String.Empty, getString()) & aString
            Dim cell = Data(True)
            cell.Formula = Nothing
            cell.Content = If(text = String.Empty, Nothing, text)
        End Sub

        ''' <summary>"NumberFormat" takes a key of the document's number formats, "HoriJustify" a CellHoriJustify number.</summary>
        Public Sub setPropertyValue(ByVal aPropertyName As String, ByVal aValue As Global.uno.Any) Implements css.beans.XPropertySet.setPropertyValue
            Select Case aPropertyName
                Case "NumberFormat"
                    Data(True).NumberFormat = Sheet.Document.NumberFormats.Code(Convert.ToInt32(aValue.Value, CultureInfo.InvariantCulture))
                Case "HoriJustify"
                    Data(True).Alignment = HoriJustify(Convert.ToInt32(aValue.Value, CultureInfo.InvariantCulture))
                Case Else
                    Throw New ArgumentException("unknown property " & aPropertyName)
            End Select
        End Sub

        Public Function getCellAddress() As css.table.CellAddress Implements css.sheet.XCellAddressable.getCellAddress
            Return New css.table.CellAddress With {.Row = StartRow}
        End Function
    End Class

    Friend NotInheritable Class CalcTextCursor
        Implements css.text.XTextCursor
    End Class

    ''' <summary>
    ''' The number formats of a document: keys count from 0 in the order the codes were added, per
    ''' locale. Codes are written with "." and "," as an XML spreadsheet holds them.
    ''' </summary>
    Friend NotInheritable Class CalcNumberFormats
        Implements css.util.XNumberFormats

        Private ReadOnly _codes As New List(Of String)
        Private ReadOnly _locales As New List(Of String)

        ''' <summary>
        ''' A number format code: nLeading digits before the point ("#" for none), nDecimals after
        ''' it, e.g. 1 and 3 give "0.000"; bThousands groups the thousands, bRed shows negative
        ''' numbers in red. The base key is taken as a plain number format.
        ''' </summary>
        Public Function generateFormat(ByVal nBaseKey As Integer, ByVal nLocale As css.lang.Locale, ByVal bThousands As Boolean,
                                       ByVal bRed As Boolean, ByVal nDecimals As Short, ByVal nLeading As Short) As String Implements css.util.XNumberFormats.generateFormat
            Dim code As String = If(nLeading > 0, New String("0"c, nLeading), "#")
            If bThousands Then code = "#,##" & code
            If nDecimals > 0 Then code &= "." & New String("0"c, nDecimals)
            If bRed Then code &= ";[RED]-" & code
            Return code
        End Function

        ''' <summary>-1 when the code is not known for the locale.</summary>
        Public Function queryKey(ByVal aFormat As String, ByVal nLocale As css.lang.Locale, ByVal bScan As Boolean) As Integer Implements css.util.XNumberFormats.queryKey
            Dim id As String = LocaleId(nLocale)
            For key As Integer = 0 To _codes.Count - 1
                If _codes(key) = aFormat AndAlso _locales(key) = id Then Return key
            Next
            Return -1
        End Function

        Public Function addNew(ByVal aFormat As String, ByVal nLocale As css.lang.Locale) As Integer Implements css.util.XNumberFormats.addNew
            If String.IsNullOrWhiteSpace(aFormat) Then Throw New css.util.MalformedNumberFormatException("empty format code")
            If queryKey(aFormat, nLocale, False) <> -1 Then Throw New InvalidOperationException("format code exists: " & aFormat)
            _codes.Add(aFormat)
            _locales.Add(LocaleId(nLocale))
            Return _codes.Count - 1
        End Function

        Friend Function Code(ByVal key As Integer) As String
            Return _codes(key)
        End Function

        Private Shared Function LocaleId(ByVal locale As css.lang.Locale) As String
            Return locale.Language & "-" & locale.Country & "-" & locale.[Variant]
        End Function
    End Class

End Namespace
