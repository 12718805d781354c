Imports System.Threading

Partial Friend Class clsOpenOffice
    Inherits clsOpenOfficeHelper

    ''' <summary>
    ''' These UNO references are shared scratch state that each member overwrites. Only the
    ''' Active_Sheet setter assigns xSheet, so Active_Sheet must be set before any cell access.
    ''' Until then the Get properties raise a NullReferenceException to the caller, and most of the
    ''' Subs log it through WriteError.
    ''' </summary>
    Private xSheet As unoidl.com.sun.star.sheet.XSpreadsheet = Nothing
    ''' <summary>
    ''' The converted interfaces below are held only for the duration of one call. Their values
    ''' carry no meaning from one member call to the next.
    ''' </summary>
    Private xCell As unoidl.com.sun.star.table.XCell = Nothing
    Private xCellRange As unoidl.com.sun.star.table.XCellRange = Nothing
    Private xSheetCellRange As unoidl.com.sun.star.sheet.XSheetCellRange = Nothing
    Private xCellText As unoidl.com.sun.star.text.XText = Nothing
    Private xTextCursor As unoidl.com.sun.star.text.XTextCursor = Nothing
    Private xCursor As unoidl.com.sun.star.table.XCellCursor = Nothing
    Private xSheetCellCursor As unoidl.com.sun.star.sheet.XSheetCellCursor = Nothing
    Private SheetIndex As Integer = 0

    ''' <summary>
    ''' This is the default indexer. It reads the numeric content at column X and row Y, both
    ''' zero-based, as getCellByPosition expects. Exceptions are not caught here, so they reach the
    ''' caller.
    ''' </summary>
    Default Friend ReadOnly Property Get_Cell_Value(ByVal X As Integer, ByVal Y As Integer) As Double
        Get
            xCell = xSheet.getCellByPosition(X, Y)
            Return (xCell.getValue())
        End Get
    End Property

    Default Friend ReadOnly Property Get_Cell_Value(ByVal Name As String) As Double
        Get
            ' The name is resolved as a range, and the range's top-left cell is read. So "B3"
            ' reads B3, and "B3:C4" also reads B3.
            xCell = xSheet.getCellRangeByName(Name).getCellByPosition(0, 0)
            Return (xCell.getValue())
        End Get
    End Property

    Friend ReadOnly Property Get_Cell_Text(ByVal X As Integer, ByVal Y As Integer) As String
        Get
            xCell = xSheet.getCellByPosition(X, Y)
            ' The cell object also implements XText, so this implicit conversion gives access to
            ' the cell's displayed string rather than its numeric value.
            xCellText = xCell
            Return (xCellText.getString())
        End Get
    End Property

    Friend ReadOnly Property Get_Cell_Text(ByVal Name As String) As String
        Get
            xCell = xSheet.getCellRangeByName(Name).getCellByPosition(0, 0)
            xCellText = xCell
            Return (xCellText.getString())
        End Get
    End Property

    Friend Property Active_Sheet() As Integer
        Get
            Return (SheetIndex)
        End Get
        Set(ByVal value As Integer)
            ' Changing the index refetches the sheet through the base helper. All later cell reads
            ' and writes, the last-row lookup and renaming then go to that sheet.
            SheetIndex = value
            xSheet = Get_Spread_Sheet(SheetIndex)
        End Set
    End Property

    Friend ReadOnly Property Get_Table_Name(ByVal Table As Integer) As String
        Get
            Dim Strings() As String = Get_Sheet_Names()
            ' Table indexes the array of names from the base helper. An index outside that array
            ' throws to the caller.
            Return (Strings(Table))
        End Get
    End Property

    Friend ReadOnly Property GetTableCount() As Integer
        Get
            Return (Get_Sheet_Count())
        End Get
    End Property

    Friend ReadOnly Property Get_Last_Row() As Integer
        Get
            ' This finds the used area by opening a cursor on A1, jumping it to the end and
            ' reading the address of its first cell. The result is a zero-based row, so data
            ' ending on spreadsheet row 10 gives 9. On any failure the error is logged and 0 is
            ' returned, which looks the same as a sheet that uses only row 1.
            Dim CellAddress As unoidl.com.sun.star.table.CellAddress
            Dim CellAddressable As unoidl.com.sun.star.sheet.XCellAddressable
            Dim Count As Integer = 0
            Try
                xCellRange = xSheet.getCellRangeByName("A1")
                xSheetCellRange = xCellRange
                xSheetCellCursor = xSheet.createCursorByRange(xSheetCellRange)
                xCursor = xSheetCellCursor
                xCursor.gotoEnd()
                ' Position (0,0) is relative to the cursor, so this is the cell the cursor moved
                ' to, not A1.
                xCell = xCursor.getCellByPosition(0, 0)
                CellAddressable = xCell
                CellAddress = CellAddressable.getCellAddress()
                Count = CellAddress.Row
            Catch ex As Exception
                WriteError("Property GetLastRow", ex)
            End Try
            Return (Count)
        End Get
    End Property

    ''' <summary>
    ''' The culture is captured once, when the instance is built, from the thread that builds it.
    ''' Later culture changes do not affect number formats.
    ''' </summary>
    Private ThisThread As Thread = Thread.CurrentThread
    Private OriginalCulture As Globalization.CultureInfo = ThisThread.CurrentCulture
    ''' <summary>
    ''' This expects a name in the form language-region. For example, "de-DE" gives "DE" here and
    ''' "de" for Sprache.
    ''' </summary>
    Private Land As String = OriginalCulture.Name.Substring(3)
    Private Sprache As String = OriginalCulture.TwoLetterISOLanguageName
    ''' <summary>
    ''' The invariant culture is used when writing numbers into log messages, so they look the same
    ''' on every machine.
    ''' </summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Friend Sub New()

    End Sub

    Friend Property SetMyParent() As frmUVIS
        Get
            ' MyParent lives in the base class. SetTableName relies on it for character
            ' correction, so it must be set before a non-empty name is used.
            Return (MyParent)
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    Friend Sub SetTableName(ByVal TableName As String)
        Dim xNamed As unoidl.com.sun.star.container.XNamed

        Try
            ' An empty name becomes the current date as year, month and day joined by underscores.
            ' Any other name has its dots turned into underscores first, so "v1.2" becomes "v1_2",
            ' and is then passed to the parent's language helper.
            If TableName = String.Empty Then
                TableName = Format$(Date.Now, "yyyy_MM_dd")
            Else
                TableName = TableName.Replace(".", "_")
                TableName = MyParent._lang.CorrectChars(TableName)
            End If

            ' This renames the sheet chosen through Active_Sheet.
            xNamed = xSheet
            xNamed.setName(TableName)
        Catch ex As Exception
            WriteError("Sub SetTableName, TableName = " & TableName, ex)
        End Try
    End Sub

    Friend Sub SaveAs(ByVal Path As String)
        ' The Windows path is turned into a file URL before the base helper saves the document as
        ' ODS.
        SaveODSFile(PathConverter(Path))
    End Sub

    Friend Sub Open(ByVal Path As String)
        Dim Frame As String

        Try
            ' The "_blank" target frame makes the document open in a new window.
            Frame = "_blank"
            Dim Pfad As String = PathConverter(Path)
            OpenCalc(Pfad, Frame)
        Catch ex As Exception
            WriteError("Sub Open, Path = " & Path, ex)
        End Try
    End Sub

    Friend Sub Open()
        'Leeren .ods Schirm laden.

        Dim Frame As String
        Dim Pfad As String

        Try
            Frame = "_blank"
            ' This factory URL makes Calc create a new, empty spreadsheet instead of loading a
            ' file.
            Pfad = "private:factory/scalc"
            OpenCalc(Pfad, Frame)
        Catch ex As Exception
            WriteError("Sub Open", ex)
        End Try
    End Sub

    Friend Sub SetCellValue(ByVal X As Integer, ByVal Y As Integer, ByVal Value As Double)
        Try
            xCell = xSheet.getCellByPosition(X, Y)
            xCell.setValue(Value)
        Catch ex As Exception
            WriteError("Sub SetCellValue, X = " & X.ToString(CI) & ", Y = " & Y.ToString(CI) & ", Value = " & Value.ToString(CI), ex)
        End Try
    End Sub

    Friend Sub SetCellFormat(ByVal CellName As String, ByVal Decimals As Integer)
        Dim OOLocale As unoidl.com.sun.star.lang.Locale
        Dim OOIndex As Integer
        Dim OOFormatStr As String
        Dim XNumberProperty As unoidl.com.sun.star.beans.XPropertySet
        Dim NumberFormats As unoidl.com.sun.star.util.XNumberFormats
        Dim NumberSupplier As unoidl.com.sun.star.util.XNumberFormatsSupplier

        ' The format string is generated for the given number of decimals in the thread's locale.
        ' Its key is then looked up, and a key of -1 means the format is not yet registered in the
        ' document, so it gets added. A malformed format also yields -1, and in that case the cell
        ' is left unchanged.
        Try
            NumberSupplier = Get_Document()
            NumberFormats = NumberSupplier.getNumberFormats()
            ' Sprache and Land from the captured culture make the generated format follow that
            ' locale's separators.
            OOLocale = New unoidl.com.sun.star.lang.Locale(Sprache, Land, String.Empty)
            ' The name is resolved as a range and kept through its property set, so a multi-cell
            ' name formats every cell in it.
            xCell = xSheet.getCellRangeByName(CellName)
            XNumberProperty = xCell
            OOIndex = 0
            OOFormatStr = String.Empty

            Try
                OOFormatStr = NumberFormats.generateFormat(100, OOLocale, False, False, CShort(Decimals), 1)
                OOIndex = NumberFormats.queryKey(OOFormatStr, OOLocale, False)

                If OOIndex = -1 Then
                    OOIndex = NumberFormats.addNew(OOFormatStr, OOLocale)
                End If
            Catch ex As unoidl.com.sun.star.util.MalformedNumberFormatException
                WriteError("Sub SetCellFormat(I), unoidl.com.sun.star.util.MalformedNumberFormatException, CellName = " & CellName & ", Decimals = " & Decimals.ToString(CI), ex)
                OOIndex = -1
            End Try

            'An dieser Stelle wird die Zelle formatiert
            If OOIndex <> -1 Then
                XNumberProperty.setPropertyValue("NumberFormat", New Uno.Any(OOIndex))
            End If
        Catch ex As Exception
            WriteError("Sub SetCellFormat(II), CellName = " & CellName & ", Decimals = " & Decimals.ToString(CI), ex)
        End Try
    End Sub

    Friend Sub SetCellFormatLeft(ByVal CellName As String)
        Dim XProperty As unoidl.com.sun.star.beans.XPropertySet

        Try
            ' Setting the justification on the range object applies it to all cells covered by
            ' CellName.
            xCell = xSheet.getCellRangeByName(CellName)
            XProperty = xCell
            XProperty.setPropertyValue("HoriJustify", New Uno.Any(1)) '1 = CellHoriJustify LEFT
        Catch ex As Exception
            WriteError("Sub SetCellFormatLeft, CellName = " & CellName, ex)
        End Try
    End Sub

    Friend Sub SetCellValue(ByVal Name As String, ByVal Value As Double)
        Try
            ' Unlike the other setters, this overload quietly does nothing when no sheet has been
            ' selected.
            If Not xSheet Is Nothing Then
                xCell = xSheet.getCellRangeByName(Name).getCellByPosition(0, 0)
                xCell.setValue(Value)
            End If
        Catch ex As Exception
            WriteError("Sub SetCellValue, Name = " & Name & ", Value = " & Value.ToString(CI), ex)
        End Try
    End Sub

    Friend Sub SetCellText(ByVal X As Integer, ByVal Y As Integer, ByVal Value As String)
        Try
            xCell = xSheet.getCellByPosition(X, Y)
            xCellText = xCell
            ' The insert is made at a fresh cursor with absorb set to False, so it replaces no
            ' selected text, and text already in the cell is not cleared first.
            xTextCursor = xCellText.createTextCursor()
            xCellText.insertString(xTextCursor, Value, False)
        Catch ex As Exception
            WriteError("Sub SetCellText, X = " & X.ToString(CI) & ", Y = " & Y.ToString(CI) & ", Value = " & Value.ToString(CI), ex)
        End Try
    End Sub

    Friend Sub SetCellText(ByVal Name As String, ByVal Value As String)
        Try
            xCell = xSheet.getCellRangeByName(Name).getCellByPosition(0, 0)
            xCellText = xCell
            xTextCursor = xCellText.createTextCursor()
            xCellText.insertString(xTextCursor, Value, False)
        Catch ex As Exception
            WriteError("Sub SetCellText, Name = " & Name & ", Value = " & Value.ToString(), ex)
        End Try
    End Sub

    Private Function PathConverter(ByVal Pfad As String) As String
        Dim XPfad As String = String.Empty

        Try
            Try
                XPfad = Pfad.Replace("\", "/")
                XPfad = ("file:///" & XPfad).Trim()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            WriteError("Function PathConverter, Pfad = " & Pfad, ex)
        End Try

        Return (XPfad)
    End Function

    Private Sub OpenCalc(ByVal Pfad As String, ByVal Frame As String)
        Try
            ' Bounds of -1 declare an empty array, so no load arguments are handed to the base
            ' helper.
            Dim Argument(-1) As String
            SpreadsheetDocHelper(Argument, Pfad, Frame)
        Catch ex As Exception
            WriteError("Function PathConverter, Pfad = " & Pfad & ", Frame = " & Frame, ex)
        End Try
    End Sub

End Class
