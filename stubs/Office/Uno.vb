' Stand-in for the CLI-UNO types of OpenOffice/LibreOffice (uno.*, unoidl.com.sun.star.*), not the
' real bridge and no part of either office: only the types and members that GARRAVIO calls, under
' the names it calls them by. UNO interfaces are .NET interfaces and UNO structs are classes with
' public fields, as in CLI-UNO. uno.util.Bootstrap.bootstrap() starts no office: it hands out the
' in-process Calc of UnoCalc.vb, which keeps the cells in memory and stores a document as an XML
' spreadsheet.

Namespace uno

    ''' <summary>A value of any UNO type.</summary>
    Public Structure Any
        Private ReadOnly _value As Object

        Public Sub New(ByVal value As Object)
            _value = value
        End Sub

        Public ReadOnly Property Value As Object
            Get
                Return _value
            End Get
        End Property
    End Structure

End Namespace

Namespace uno.util

    Public NotInheritable Class Bootstrap
        Private Sub New()
        End Sub

        ''' <summary>The component context of a new in-process Calc.</summary>
        Public Shared Function bootstrap() As Global.unoidl.com.sun.star.uno.XComponentContext
            Return New OfficeStandIn.CalcContext()
        End Function
    End Class

End Namespace

Namespace unoidl.com.sun.star.uno

    Public Interface XComponentContext
        Function getServiceManager() As Global.unoidl.com.sun.star.lang.XMultiServiceFactory
    End Interface

End Namespace

Namespace unoidl.com.sun.star.lang

    Public Interface XMultiServiceFactory
        Function createInstance(ByVal aServiceSpecifier As String) As Object
    End Interface

    ''' <summary>
    ''' Empty in this stub; the UNO interface declares dispose, addEventListener and
    ''' removeEventListener.
    ''' </summary>
    Public Interface XComponent
    End Interface

    Public Class Locale
        Public Language As String
        Public Country As String
        Public [Variant] As String

        Public Sub New(ByVal Language As String, ByVal Country As String, ByVal [Variant] As String)
            Me.Language = Language
            Me.Country = Country
            Me.[Variant] = [Variant]
        End Sub
    End Class

End Namespace

Namespace unoidl.com.sun.star.frame

    Public Interface XComponentLoader
        Function loadComponentFromURL(ByVal URL As String, ByVal TargetFrameName As String, ByVal SearchFlags As Integer,
                                      ByVal Arguments As Global.unoidl.com.sun.star.beans.PropertyValue()) As Global.unoidl.com.sun.star.lang.XComponent
    End Interface

    Public Interface XStorable
        Sub storeAsURL(ByVal sURL As String, ByVal lArguments As Global.unoidl.com.sun.star.beans.PropertyValue())
    End Interface

End Namespace

Namespace unoidl.com.sun.star.beans

    ''' <summary>A load or store argument; GARRAVIO passes none (an array of one Nothing).</summary>
    Public Class PropertyValue
    End Class

    Public Interface XPropertySet
        Sub setPropertyValue(ByVal aPropertyName As String, ByVal aValue As Global.uno.Any)
    End Interface

End Namespace

Namespace unoidl.com.sun.star.container

    Public Interface XIndexAccess
        Function getCount() As Integer
        Function getByIndex(ByVal Index As Integer) As Global.uno.Any
    End Interface

    Public Interface XNamed
        Function getName() As String
        Sub setName(ByVal aName As String)
    End Interface

End Namespace

Namespace unoidl.com.sun.star.table

    Public Interface XCellRange
        Function getCellByPosition(ByVal nColumn As Integer, ByVal nRow As Integer) As XCell
        Function getCellRangeByName(ByVal aRange As String) As XCellRange
    End Interface

    Public Interface XCell
        Function getValue() As Double
        Sub setValue(ByVal nValue As Double)
    End Interface

    Public Interface XCellCursor
        Inherits XCellRange
        Sub gotoEnd()
    End Interface

    ''' <summary>Row counts from 0.</summary>
    Public Class CellAddress
        ''' <summary>
        ''' Only Row is kept; the UNO struct also has Sheet and Column fields.
        ''' </summary>
        Public Row As Integer
    End Class

    ''' <summary>Columns and rows count from 0.</summary>
    Public Class CellRangeAddress
        ''' <summary>
        ''' The UNO struct also has a Sheet field, which this stub leaves out.
        ''' </summary>
        Public StartColumn As Integer
        Public StartRow As Integer
        Public EndColumn As Integer
        Public EndRow As Integer
    End Class

End Namespace

Namespace unoidl.com.sun.star.sheet

    Public Interface XSpreadsheetDocument
        Function getSheets() As XSpreadsheets
    End Interface

    Public Interface XSpreadsheets
        Function getElementNames() As String()
        Sub insertNewByName(ByVal aName As String, ByVal nPosition As Short)
        Function getByName(ByVal aName As String) As Global.uno.Any
        Sub removeByName(ByVal Name As String)
    End Interface

    Public Interface XSheetCellRange
        Inherits Global.unoidl.com.sun.star.table.XCellRange
        Function getSpreadsheet() As XSpreadsheet
    End Interface

    Public Interface XSpreadsheet
        Inherits XSheetCellRange
        Function createCursorByRange(ByVal aRange As XSheetCellRange) As XSheetCellCursor
    End Interface

    Public Interface XSheetCellCursor
        Inherits Global.unoidl.com.sun.star.table.XCellCursor
    End Interface

    Public Interface XCellAddressable
        Function getCellAddress() As Global.unoidl.com.sun.star.table.CellAddress
    End Interface

    Public Interface XCellRangeAddressable
        Function getRangeAddress() As Global.unoidl.com.sun.star.table.CellRangeAddress
    End Interface

End Namespace

Namespace unoidl.com.sun.star.text

    ''' <summary>
    ''' Empty in this stub; in UNO a text cursor can move and select, through gotoStart, gotoEnd,
    ''' collapseToEnd and more.
    ''' </summary>
    Public Interface XTextCursor
    End Interface

    Public Interface XText
        Function getString() As String
        Function createTextCursor() As XTextCursor
        Sub insertString(ByVal xRange As XTextCursor, ByVal aString As String, ByVal bAbsorb As Boolean)
    End Interface

End Namespace

Namespace unoidl.com.sun.star.util

    Public Interface XNumberFormatsSupplier
        Function getNumberFormats() As XNumberFormats
    End Interface

    Public Interface XNumberFormats
        Function generateFormat(ByVal nBaseKey As Integer, ByVal nLocale As Global.unoidl.com.sun.star.lang.Locale, ByVal bThousands As Boolean,
                                ByVal bRed As Boolean, ByVal nDecimals As Short, ByVal nLeading As Short) As String
        Function queryKey(ByVal aFormat As String, ByVal nLocale As Global.unoidl.com.sun.star.lang.Locale, ByVal bScan As Boolean) As Integer
        Function addNew(ByVal aFormat As String, ByVal nLocale As Global.unoidl.com.sun.star.lang.Locale) As Integer
    End Interface

    Public Class MalformedNumberFormatException
        Inherits Exception

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

End Namespace
