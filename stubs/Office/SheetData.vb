' Stand-in, not part of any host program: the cell store that the stand-ins for Excel
' (Excel.vb) and for OpenOffice/LibreOffice Calc (UnoCalc.vb) share. A sheet keeps its cells in
' memory; SpreadsheetFile.vb writes and reads them.
Namespace OfficeStandIn

    ''' <summary>
    ''' One cell: its content (String, Double, Boolean or Date; Nothing when empty), a formula in
    ''' A1 notation with its leading "=", a number format code and a horizontal alignment named
    ''' as in an XML spreadsheet ("Left", "Center" ...). Formulas are kept, not computed.
    ''' </summary>
    Friend NotInheritable Class CellData
        Friend Content As Object
        Friend Formula As String
        Friend NumberFormat As String
        Friend Alignment As String

        Friend ReadOnly Property IsEmpty As Boolean
            Get
                Return Content Is Nothing AndAlso String.IsNullOrEmpty(Formula)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A named sheet; rows and columns are 1-based and kept in order.
    ''' </summary>
    Friend NotInheritable Class SheetData
        Friend Name As String
        Friend ReadOnly Rows As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, CellData))

        Friend Sub New(ByVal sheetName As String)
            Name = sheetName
        End Sub

        ''' <summary>Nothing for a cell never touched, unless create is set.</summary>
        Friend Function GetCell(ByVal row As Integer, ByVal column As Integer, ByVal create As Boolean) As CellData
            Dim cells As SortedDictionary(Of Integer, CellData) = Nothing
            If Not Rows.TryGetValue(row, cells) Then
                If Not create Then Return Nothing
                cells = New SortedDictionary(Of Integer, CellData)
                Rows.Add(row, cells)
            End If
            Dim cell As CellData = Nothing
            If Not cells.TryGetValue(column, cell) AndAlso create Then
                cell = New CellData
                cells.Add(column, cell)
            End If
            Return cell
        End Function

        ''' <summary>The last row and column that hold content (0 when the sheet is empty).</summary>
        Friend Sub GetUsedEnd(ByRef lastRow As Integer, ByRef lastColumn As Integer)
            lastRow = 0
            lastColumn = 0
            For Each row In Rows
                For Each cell In row.Value
                    If Not cell.Value.IsEmpty Then
                        lastRow = Math.Max(lastRow, row.Key)
                        lastColumn = Math.Max(lastColumn, cell.Key)
                    End If
                Next
            Next
        End Sub
    End Class

    ''' <summary>Cell names in A1 notation.</summary>
    Friend Module CellNames
        Private ReadOnly CellName As New Text.RegularExpressions.Regex("^\$?([A-Za-z]{1,3})\$?([0-9]+)$")

        ''' <summary>"B7" or "$B$7" gives row 7, column 2; anything else throws.</summary>
        Friend Sub Parse(ByVal name As String, ByRef row As Integer, ByRef column As Integer)
            Dim m = CellName.Match(If(name, String.Empty).Trim())
            If Not m.Success Then Throw New ArgumentException("not a cell name: " & name)
            column = ColumnNumber(m.Groups(1).Value)
            row = Integer.Parse(m.Groups(2).Value, CultureInfo.InvariantCulture)
            If row < 1 Then Throw New ArgumentException("not a cell name: " & name)
        End Sub

        Friend Function ColumnNumber(ByVal letters As String) As Integer
            Dim n As Integer = 0
            For Each c As Char In letters.ToUpperInvariant()
                n = n * 26 + (AscW(c) - AscW("A"c) + 1)
            Next
            Return n
        End Function

        Friend Function ColumnLetters(ByVal column As Integer) As String
            Dim s As String = String.Empty
            While column > 0
                s = ChrW(AscW("A"c) + (column - 1) Mod 26) & s
                column = (column - 1) \ 26
            End While
            Return s
        End Function
    End Module

End Namespace
