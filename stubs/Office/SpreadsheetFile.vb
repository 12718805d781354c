' Stand-in, not part of any host program: how the stand-ins for Excel and for
' OpenOffice/LibreOffice Calc save and open a workbook. The file is an XML spreadsheet
' (SpreadsheetML, the Excel 2003 XML format), written through 003_SpreadsheetML; Excel and
' LibreOffice Calc both open it, whatever its extension.

Namespace OfficeStandIn

    Friend Module SpreadsheetFile
        Private Const SS As String = "urn:schemas-microsoft-com:office:spreadsheet"
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        ''' <summary>Writes the sheets, in their order, to path.</summary>
        Friend Sub Write(ByVal path As String, ByVal sheets As IEnumerable(Of SheetData))
            Dim doc As New CSpreadsheetMLDocument()
            Dim styles As New Dictionary(Of String, CSpreadsheetMlStyle)
            For Each sheet In sheets
                Dim ws = doc.AddWorkSheet(sheet.Name)
                For Each row In sheet.Rows
                    Dim tr As CSpreadsheetMlTableRow = Nothing
                    For Each entry In row.Value
                        Dim cell = entry.Value
                        If cell.IsEmpty Then Continue For
                        If tr Is Nothing Then
                            tr = ws.Tbl.AddRow()
                            tr.Indx = row.Key
                        End If
                        Dim tc = tr.AddCell(entry.Key)
                        Dim format As String = cell.NumberFormat
                        If Not String.IsNullOrEmpty(cell.Formula) Then tc.Formel = ToR1C1(cell.Formula, row.Key, entry.Key)
                        If TypeOf cell.Content Is Double Then
                            tc.Datentyp = CellDataTypes.Number
                            tc.Value = DirectCast(cell.Content, Double).ToString("R", Inv)
                        ElseIf TypeOf cell.Content Is Boolean Then
                            tc.Datentyp = CellDataTypes.Boolean
                            tc.Value = If(DirectCast(cell.Content, Boolean), "1", "0")
                        ElseIf TypeOf cell.Content Is DateTime Then
                            tc.Datentyp = CellDataTypes.DateTime
                            tc.Value = DirectCast(cell.Content, DateTime).ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv)
                            ' A date shows as a date only through its format, as in Excel.
                            If String.IsNullOrEmpty(format) Then format = "Short Date"
                        ElseIf cell.Content IsNot Nothing Then
                            tc.Datentyp = CellDataTypes.String
                            tc.Value = CStr(cell.Content)
                        End If
                        If Not String.IsNullOrEmpty(format) OrElse Not String.IsNullOrEmpty(cell.Alignment) Then
                            Dim key As String = format & ChrW(0) & cell.Alignment
                            Dim style As CSpreadsheetMlStyle = Nothing
                            If Not styles.TryGetValue(key, style) Then
                                style = New CSpreadsheetMlStyle("s" & (styles.Count + 1).ToString(Inv))
                                If Not String.IsNullOrEmpty(format) Then
                                    style.NumberFormat = eStyleNumberFormat.ExcelNumberFormatSyntax
                                    style.NumberFormatString = format
                                End If
                                If Not String.IsNullOrEmpty(cell.Alignment) Then
                                    style.HoriAlignement = DirectCast([Enum].Parse(GetType(eStyleAlignmentHorizontal), cell.Alignment), eStyleAlignmentHorizontal)
                                End If
                                styles.Add(key, style)
                                doc.AddStyle(style)
                            End If
                            tc.SetStyle(style)
                        End If
                    Next
                Next
            Next
            doc.WriteDocument(path)
        End Sub

        ''' <summary>Reads the sheets of an XML spreadsheet; any other file throws.</summary>
        Friend Function Read(ByVal path As String) As List(Of SheetData)
            Dim xml As New XmlDocument()
            xml.Load(path)
            If xml.DocumentElement Is Nothing OrElse xml.DocumentElement.LocalName <> "Workbook" OrElse xml.DocumentElement.NamespaceURI <> SS Then
                Throw New FormatException("not an XML spreadsheet: " & path)
            End If
            Dim ns As New XmlNamespaceManager(xml.NameTable)
            ns.AddNamespace("ss", SS)

            Dim formats As New Dictionary(Of String, String)
            Dim alignments As New Dictionary(Of String, String)
            ' Only the number format and the horizontal alignment of each style are read back;
            ' fonts, borders, fills and other style settings in the file are dropped, where Excel
            ' and Calc keep them.
            For Each st As XmlElement In xml.SelectNodes("/ss:Workbook/ss:Styles/ss:Style", ns)
                Dim id As String = st.GetAttribute("ID", SS)
                Dim nf = TryCast(st.SelectSingleNode("ss:NumberFormat", ns), XmlElement)
                If nf IsNot Nothing Then formats(id) = nf.GetAttribute("Format", SS)
                Dim al = TryCast(st.SelectSingleNode("ss:Alignment", ns), XmlElement)
                If al IsNot Nothing AndAlso al.GetAttribute("Horizontal", SS) <> String.Empty Then alignments(id) = al.GetAttribute("Horizontal", SS)
            Next

            Dim sheets As New List(Of SheetData)
            For Each ws As XmlElement In xml.SelectNodes("/ss:Workbook/ss:Worksheet", ns)
                Dim sheet As New SheetData(ws.GetAttribute("Name", SS))
                Dim r As Integer = 0
                For Each rowEl As XmlElement In ws.SelectNodes("ss:Table/ss:Row", ns)
                    r = NextIndex(rowEl, r)
                    Dim c As Integer = 0
                    For Each cellEl As XmlElement In rowEl.SelectNodes("ss:Cell", ns)
                        c = NextIndex(cellEl, c)
                        Dim cell = sheet.GetCell(r, c, True)
                        If cellEl.GetAttribute("Formula", SS) <> String.Empty Then cell.Formula = ToA1(cellEl.GetAttribute("Formula", SS), r, c)
                        Dim data = TryCast(cellEl.SelectSingleNode("ss:Data", ns), XmlElement)
                        If data IsNot Nothing Then cell.Content = DataValue(data.GetAttribute("Type", SS), data.InnerText)
                        Dim styleId As String = cellEl.GetAttribute("StyleID", SS)
                        formats.TryGetValue(styleId, cell.NumberFormat)
                        alignments.TryGetValue(styleId, cell.Alignment)
                        ' MergeAcross only moves the column count past the covered cells; the
                        ' merge itself is not kept, unlike Excel and Calc, which open those cells
                        ' as merged.
                        If cellEl.GetAttribute("MergeAcross", SS) <> String.Empty Then c += Integer.Parse(cellEl.GetAttribute("MergeAcross", SS), Inv)
                    Next
                Next
                sheets.Add(sheet)
            Next
            Return sheets
        End Function

        Private Function NextIndex(ByVal el As XmlElement, ByVal previous As Integer) As Integer
            Dim index As String = el.GetAttribute("Index", SS)
            If index = String.Empty Then Return previous + 1
            Return Integer.Parse(index, Inv)
        End Function

        Private Function DataValue(ByVal type As String, ByVal text As String) As Object
            Select Case type
                Case "Number" : Return Double.Parse(text, Inv)
                Case "Boolean" : Return text.Trim() = "1"
                Case "DateTime" : Return DateTime.Parse(text, Inv)
                ' A cell of type Error comes back as its text, a plain string, where Excel opens
                ' it as an error value.
                Case Else : Return If(text = String.Empty, Nothing, text)
            End Select
        End Function

        ' A cell reference in A1 notation ("B7", "$B$7") and in R1C1 notation ("R[1]C", "R7C2").
        Private ReadOnly A1Ref As New Regex("(?<![A-Za-z0-9_.$])(\$?)([A-Za-z]{1,3})(\$?)([0-9]+)(?![A-Za-z0-9_(])")
        Private ReadOnly R1C1Ref As New Regex("(?<![A-Za-z0-9_.])R(\[-?[0-9]+\]|[0-9]+)?C(\[-?[0-9]+\]|[0-9]+)?(?![A-Za-z0-9_(])")

        ''' <summary>A formula of the cell at row, column in the R1C1 form an XML spreadsheet holds.</summary>
        Private Function ToR1C1(ByVal formula As String, ByVal row As Integer, ByVal column As Integer) As String
            Return A1Ref.Replace(formula,
                Function(m As Match) "R" & R1C1Part(m.Groups(3).Value = "$", Integer.Parse(m.Groups(4).Value, Inv), row) &
                                     "C" & R1C1Part(m.Groups(1).Value = "$", ColumnNumber(m.Groups(2).Value), column))
        End Function

        Private Function R1C1Part(ByVal absolute As Boolean, ByVal n As Integer, ByVal here As Integer) As String
            If absolute Then Return n.ToString(Inv)
            If n = here Then Return String.Empty
            Return "[" & (n - here).ToString(Inv) & "]"
        End Function

        ''' <summary>An R1C1 formula of the cell at row, column in A1 notation.</summary>
        Private Function ToA1(ByVal formula As String, ByVal row As Integer, ByVal column As Integer) As String
            Return R1C1Ref.Replace(formula,
                Function(m As Match)
                    Dim c As String = m.Groups(2).Value
                    Dim r As String = m.Groups(1).Value
                    Return If(c.StartsWith("[") OrElse c = String.Empty, "", "$") & ColumnLetters(A1Part(c, column)) &
                           If(r.StartsWith("[") OrElse r = String.Empty, "", "$") & A1Part(r, row).ToString(Inv)
                End Function)
        End Function

        Private Function A1Part(ByVal part As String, ByVal here As Integer) As Integer
            If part = String.Empty Then Return here
            If part.StartsWith("[") Then Return here + Integer.Parse(part.Trim("["c, "]"c), Inv)
            Return Integer.Parse(part, Inv)
        End Function
    End Module

End Namespace
