' Stand-in for the .NET interop types of Microsoft Excel (Microsoft.Office.Interop.Excel), not the
' real thing and no part of Excel: only the types and members that GARRAVIO calls, under the
' names it calls them by. It does the plain work of the host: the cells set through a Range are
' kept in memory per sheet, SaveAs/Save write the workbook as an XML spreadsheet
' (SpreadsheetFile.vb), Workbooks.Open reads one back, and what is read (values, sheet names,
' counts, version) comes from what was set. There is no window; Visible is only kept.

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
    End Enum

    Public Enum Constants
        xlLeft = -4131
    End Enum

    Public Interface Application
        WriteOnly Property Visible As Boolean
        ReadOnly Property Version As String
        WriteOnly Property DisplayAlerts As Boolean
        ReadOnly Property Workbooks As Workbooks
        Sub Quit()
    End Interface

    ''' <summary>One Excel instance; each New starts one with no workbook open.</summary>
    Public Class ApplicationClass
        Implements Application

        Private ReadOnly _workbooks As New Workbooks()
        Private _visible As Boolean
        Private _displayAlerts As Boolean = True

        Public WriteOnly Property Visible As Boolean Implements Application.Visible
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        ''' <summary>
        ''' "11.0", from this assembly's version: the stand-in saves the file format of Excel
        ''' 11 (2003), so it answers as that version.
        ''' </summary>
        Public ReadOnly Property Version As String Implements Application.Version
            Get
                Dim v = GetType(ApplicationClass).Assembly.GetName().Version
                Return v.Major.ToString(CultureInfo.InvariantCulture) & "." & v.Minor.ToString(CultureInfo.InvariantCulture)
            End Get
        End Property

        Public WriteOnly Property DisplayAlerts As Boolean Implements Application.DisplayAlerts
            Set(ByVal value As Boolean)
                _displayAlerts = value
            End Set
        End Property

        Public ReadOnly Property Workbooks As Workbooks Implements Application.Workbooks
            Get
                Return _workbooks
            End Get
        End Property

        ''' <summary>Closes every workbook without saving it.</summary>
        Public Sub Quit() Implements Application.Quit
            _workbooks.Books.Clear()
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly Books As New List(Of Workbook)

        Friend Sub New()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Books.Count
            End Get
        End Property

        ''' <summary>Index counts from 1.</summary>
        Public ReadOnly Property Item(ByVal Index As Object) As Workbook
            Get
                Return Books(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>A new workbook with one empty sheet, "Sheet1".</summary>
        Public Function Add() As Workbook
            Dim book As New Workbook(Me, Nothing)
            book.AddSheet(0, New SheetData(book.NextSheetName()))
            Books.Add(book)
            Return book
        End Function

        ''' <summary>Opens an XML spreadsheet; a missing or other file throws.</summary>
        Public Function Open(ByVal Filename As String) As Workbook
            If Not IO.File.Exists(Filename) Then Throw New IO.FileNotFoundException("file not found", Filename)
            Dim book As New Workbook(Me, Filename)
            For Each sheet In SpreadsheetFile.Read(Filename)
                book.AddSheet(book.SheetList.Count, sheet)
            Next
            Books.Add(book)
            Return book
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly _owner As Workbooks
        Private _path As String
        Private _sheetsMade As Integer
        Friend ReadOnly SheetList As New List(Of Worksheet)
        Friend ActiveSheet As Worksheet

        Friend Sub New(ByVal owner As Workbooks, ByVal path As String)
            _owner = owner
            _path = path
        End Sub

        Friend Function NextSheetName() As String
            _sheetsMade += 1
            Return "Sheet" & _sheetsMade.ToString(CultureInfo.InvariantCulture)
        End Function

        Friend Function AddSheet(ByVal position As Integer, ByVal data As SheetData) As Worksheet
            Dim sheet As New Worksheet(Me, data)
            SheetList.Insert(position, sheet)
            ActiveSheet = sheet
            Return sheet
        End Function

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        ''' <summary>Writes to the file the workbook was opened from or last saved as.</summary>
        Public Sub Save()
            If _path Is Nothing Then Throw New InvalidOperationException("the workbook has no file yet; use SaveAs")
            SpreadsheetFile.Write(_path, SheetList.Select(Function(s) s.Data))
        End Sub

        Public Sub SaveAs(ByVal Filename As String)
            SpreadsheetFile.Write(Filename, SheetList.Select(Function(s) s.Data))
            _path = Filename
        End Sub

        ''' <summary>Closes without saving.</summary>
        Public Sub Close()
            _owner.Books.Remove(Me)
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly _book As Workbook

        Friend Sub New(ByVal book As Workbook)
            _book = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _book.SheetList.Count
            End Get
        End Property

        ''' <summary>Index is a position counting from 1 or a sheet name.</summary>
        Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then
                    Dim sheet = _book.SheetList.Find(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If sheet Is Nothing Then Throw New ArgumentException("no sheet named " & CStr(Index))
                    Return sheet
                End If
                Return _book.SheetList(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>As in Excel, the new sheet goes before the active one and becomes active.</summary>
        Public Function Add() As Worksheet
            Dim position As Integer = Math.Max(_book.SheetList.IndexOf(_book.ActiveSheet), 0)
            Return _book.AddSheet(position, New SheetData(_book.NextSheetName()))
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly _book As Workbook
        Private _visible As XlSheetVisibility = XlSheetVisibility.xlSheetVisible
        Friend ReadOnly Data As SheetData

        Friend Sub New(ByVal book As Workbook, ByVal sheetData As SheetData)
            _book = book
            Data = sheetData
        End Sub

        Public WriteOnly Property Visible As XlSheetVisibility
            Set(ByVal value As XlSheetVisibility)
                _visible = value
            End Set
        End Property

        ''' <summary>Names are unique in a workbook, whatever their case.</summary>
        Public Property Name As String
            Get
                Return Data.Name
            End Get
            Set(ByVal value As String)
                If _book.SheetList.Exists(Function(s) s IsNot Me AndAlso String.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New ArgumentException("a sheet is already named " & value)
                End If
                Data.Name = value
            End Set
        End Property

        Public Sub Activate()
            _book.ActiveSheet = Me
        End Sub

        Public Sub Delete()
            Dim position As Integer = _book.SheetList.IndexOf(Me)
            _book.SheetList.Remove(Me)
            If _book.ActiveSheet Is Me AndAlso _book.SheetList.Count > 0 Then
                _book.ActiveSheet = _book.SheetList(Math.Min(position, _book.SheetList.Count - 1))
            End If
        End Sub

        ''' <summary>A single cell by its A1 name, e.g. "B7".</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object) As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Dim row, column As Integer
                CellNames.Parse(CStr(Cell1), row, column)
                Return New Global.Microsoft.Office.Interop.Excel.Range(Data, row, column)
            End Get
        End Property

        ''' <summary>All columns of the sheet (only AutoFit is called on it).</summary>
        Public ReadOnly Property Columns As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Return New Global.Microsoft.Office.Interop.Excel.Range(Data, 0, 0)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One cell (or, from Worksheet.Columns, all columns). Value takes what Excel takes: text
    ''' after a leading "'" stays text, text starting with "=" is a formula (kept, not computed),
    ''' other text that reads as a number or a date in the current culture becomes one, "" empties
    ''' the cell; numbers are kept as Double.
    ''' </summary>
    Public Class Range
        Private ReadOnly _sheet As SheetData
        Private ReadOnly _row As Integer
        Private ReadOnly _column As Integer

        Friend Sub New(ByVal sheet As SheetData, ByVal row As Integer, ByVal column As Integer)
            _sheet = sheet
            _row = row
            _column = column
        End Sub

        ''' <summary>Nothing for an empty cell; a formula cell gives its formula.</summary>
        Public Property Value As Object
            Get
                Dim cell = _sheet.GetCell(_row, _column, False)
                If cell Is Nothing Then Return Nothing
                If Not String.IsNullOrEmpty(cell.Formula) Then Return cell.Formula
                Return cell.Content
            End Get
            Set(ByVal value As Object)
                Dim cell = _sheet.GetCell(_row, _column, True)
                cell.Content = Nothing
                cell.Formula = Nothing
                If value Is Nothing OrElse TypeOf value Is DBNull Then Return
                If TypeOf value Is String Then
                    Dim s As String = CStr(value)
                    Dim number As Double
                    Dim day As DateTime
                    If s.StartsWith("'") Then
                        If s.Length > 1 Then cell.Content = s.Substring(1)
                    ElseIf s.StartsWith("=") AndAlso s.Length > 1 Then
                        cell.Formula = s
                    ElseIf Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, number) Then
                        cell.Content = number
                    ElseIf DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, day) Then
                        cell.Content = day
                    ElseIf s <> String.Empty Then
                        cell.Content = s
                    End If
                ElseIf TypeOf value Is Boolean OrElse TypeOf value Is DateTime Then
                    cell.Content = value
                ElseIf TypeOf value Is IConvertible Then
                    cell.Content = Convert.ToDouble(value, CultureInfo.InvariantCulture)
                Else
                    cell.Content = value.ToString()
                End If
            End Set
        End Property

        Public WriteOnly Property NumberFormat As Object
            Set(ByVal value As Object)
                _sheet.GetCell(_row, _column, True).NumberFormat = CStr(value)
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As Object
            Set(ByVal value As Object)
                _sheet.GetCell(_row, _column, True).Alignment = If(CInt(value) = Constants.xlLeft, "Left", Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Column widths are not part of the file this stand-in writes; the program that opens
        ''' it sizes the columns.
        ''' </summary>
        Public Sub AutoFit()
        End Sub
    End Class

End Namespace
