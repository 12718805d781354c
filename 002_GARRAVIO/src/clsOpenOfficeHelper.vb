' Wraps a UNO connection to an installed OpenOffice or LibreOffice so the caller can open a
' spreadsheet document, add, list and remove its sheets, turn cell positions into A1-style text
' and save the result. SpreadsheetDocHelper must run first. It calls Connect, which sets PATH and
' UNO_PATH from the registry before bootstrapping, and then initDocument, which loads the file and
' fills the shared fields xcomp and mxDocument. The sheet and save members read those fields.
' Members that can fail catch the exception, log it through WriteError to the parent form and
' return Nothing, an empty string or a sentinel instead of throwing. Dispose only drops the held
' UNO references.
Imports unoidl.com.sun.star.beans

Friend Class clsOpenOfficeHelper
    Implements IDisposable
    '***********************************************
    '*** Classname: clsOpenOfficeHelper
    '*** Comment: helps to build new OpenOffices / LibreOffice documents
    '***********************************************

#Region "Deklarations"
    ''' <summary>
    ''' Set by Dispose and read by IsDisposed; VB is case-insensitive, so the Disposed spelling used
    ''' elsewhere refers to this same field.
    ''' </summary>
    Private disposed As Boolean = False
    ''' <summary>
    ''' Must be assigned before use: InitPathes reads its office flags and writer, and WriteError
    ''' forwards every error to it.
    ''' </summary>
    Friend MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Invariant culture keeps the numbers built into addresses and log texts free of locale
    ''' formatting.
    ''' </summary>
    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

#End Region 'Deklarations
#Region "OOo variables"
    'interface to craete new OOo objects
    Private mxContext As unoidl.com.sun.star.uno.XComponentContext = Nothing
    ''' <summary>
    ''' Filled by Connect; initDocument uses it to create the Desktop service, so it must be set
    ''' before a document can be loaded.
    ''' </summary>
    Private mxMSFactory As unoidl.com.sun.star.lang.XMultiServiceFactory = Nothing
    ''' <summary>
    ''' The loaded component seen as a spreadsheet document; all sheet members read it and fail into
    ''' their catch blocks while it is Nothing.
    ''' </summary>
    Private mxDocument As unoidl.com.sun.star.sheet.XSpreadsheetDocument = Nothing
    ''' <summary>
    ''' The same loaded component kept in its general form; SaveODSFile stores through it.
    ''' </summary>
    Private xcomp As unoidl.com.sun.star.lang.XComponent = Nothing

    ''' <summary>
    ''' Becomes True only after both PATH and UNO_PATH were set, so InitPathes runs its registry
    ''' work again on later calls until that happens.
    ''' </summary>
    Private IsInitialized As Boolean = False
#End Region 'OOo variables
#Region "OOoProperties"
    ''' <summary>
    ''' Default property, so an instance can be indexed as (column, row) with both zero-based.
    ''' Column 27, row 4 gives Chr(65 + 1 - 1) = "A", then Chr(65 + 1) = "B", then "5", so "AB5";
    ''' column 0, row 0 gives "A1".
    ''' </summary>
    Default Friend ReadOnly Property Get_Cell_Address(ByVal Column As Integer, ByVal Row As Integer) As String
        Get
            Dim ret As String = String.Empty
            Try
                ' The first letter is added only from the 27th column (index 26) onward.
                If Column > 25 Then
                    ret &= Chr(65 + Column \ 26 - 1)
                End If
                ret &= Chr(65 + Column Mod 26)
                ret &= (Row + 1).ToString(CI)
            Catch ex As Exception
                WriteError("Property GetCellAddress, Column = " &
                           Column.ToString(CI) & ", Row = " &
                           Row.ToString(CI), ex)
            End Try
            Return ret
        End Get
    End Property 'Get_Cell_Address
    ''' <summary>
    ''' Joins the start and end cells with a colon. For example, start (0,0) and end (2,9) give
    ''' "A1:C10".
    ''' </summary>
    Private ReadOnly Property Get_Cell_Range_Address_String(ByVal CellRange As unoidl.com.sun.star.table.CellRangeAddress) As String
        Get
            Try
                Dim str As String = Get_Cell_Address(CellRange.StartColumn, CellRange.StartRow)
                str &= ":"
                str &= Get_Cell_Address(CellRange.EndColumn, CellRange.EndRow)
                Return str
            Catch ex As Exception
                WriteError("Property Get_Cell_Range_Address_String", ex)
                Return String.Empty
            End Try
        End Get
    End Property 'Get_Cell_Range_Address_String
    Friend ReadOnly Property Get_Service_Manager() As unoidl.com.sun.star.lang.XMultiServiceFactory
        Get
            Return mxMSFactory
        End Get
    End Property 'Get_Service_Manager
    Friend ReadOnly Property Get_Document() As unoidl.com.sun.star.sheet.XSpreadsheetDocument
        Get
            Return mxDocument
        End Get
    End Property 'Get_Document
    ''' <summary>
    ''' Takes a zero-based sheet position through the XIndexAccess view of the sheet container. An
    ''' index outside the range, or a missing document, is logged and gives Nothing.
    ''' </summary>
    Friend ReadOnly Property Get_Spread_Sheet(ByVal index As Integer) As unoidl.com.sun.star.sheet.XSpreadsheet
        Get
            Try
                Dim Sheets As unoidl.com.sun.star.sheet.XSpreadsheets
                Sheets = mxDocument.getSheets()
                Dim Names() As String = Sheets.getElementNames()
                Dim xIndex As unoidl.com.sun.star.container.XIndexAccess
                xIndex = Sheets
                Return xIndex.getByIndex(index).Value
            Catch ex As Exception
                WriteError("Property Get_Spread_Sheet, index = " & index.ToString(CI), ex)
                Return Nothing
            End Try
        End Get
    End Property 'Get_Spread_Sheet
    ''' <summary>
    ''' Counts the sheet names; -99 signals a failure, such as being called before a document was
    ''' loaded.
    ''' </summary>
    Friend ReadOnly Property Get_Sheet_Count() As Integer
        Get
            Try
                Dim Sheets As unoidl.com.sun.star.sheet.XSpreadsheets
                Sheets = mxDocument.getSheets()
                Return Sheets.getElementNames().Length
            Catch ex As Exception
                WriteError("Property Get_Sheet_Count", ex)
                Return -99
            End Try
        End Get
    End Property 'Get_Sheet_Count
    ''' <summary>
    ''' On failure, returns a two-element array whose entries are Nothing instead of the names.
    ''' </summary>
    Friend ReadOnly Property Get_Sheet_Names() As String()
        Get
            Try
                Dim Sheets As unoidl.com.sun.star.sheet.XSpreadsheets
                Sheets = mxDocument.getSheets()
                Return Sheets.getElementNames()
            Catch ex As Exception
                WriteError("Property Get_Sheet_Names", ex)
                ReDim Get_Sheet_Names(1)
                Return Get_Sheet_Names
            End Try
        End Get
    End Property 'Get_Sheet_Names
    ''' <summary>
    ''' Inserts a sheet at the given position and then looks it up by name to return it. Unlike
    ''' InsertSpreadsheet2, the name is used exactly as given.
    ''' </summary>
    Friend ReadOnly Property Insert_Spread_Sheet(ByVal sName As String, ByVal Index As Int16) As unoidl.com.sun.star.sheet.XSpreadsheet
        Get
            Try
                Dim xSpreadSheets As unoidl.com.sun.star.sheet.XSpreadsheets
                xSpreadSheets = mxDocument.getSheets()
                xSpreadSheets.insertNewByName(sName, Index)
                Return xSpreadSheets.getByName(sName).Value
            Catch ex As Exception
                WriteError("Property Insert_Spread_Sheet", ex)
                Return Nothing
            End Try
        End Get
    End Property 'Insert_Spread_Sheet
    ''' <summary>
    ''' Resolves a cell or range name on the sheet and returns its top-left cell, because position
    ''' (0,0) is relative to that range.
    ''' </summary>
    Friend ReadOnly Property Create_Cell_Address(ByVal Sheet As unoidl.com.sun.star.sheet.XSpreadsheet, ByVal CellName As String) As unoidl.com.sun.star.sheet.XCellAddressable
        Get
            Try
                Return Sheet.getCellRangeByName(CellName).getCellByPosition(0, 0)
            Catch ex As Exception
                WriteError("Property Create_Cell_Address", ex)
                Return Nothing
            End Try
        End Get
    End Property 'Create_Cell_Address
    ''' <summary>
    ''' Returns the numeric sheet, column and row bounds of a named range, as used by the private
    ''' address-string overload.
    ''' </summary>
    Friend ReadOnly Property Create_Cell_Range_Address(ByVal Sheet As unoidl.com.sun.star.sheet.XSpreadsheet, ByVal RangeName As String) As unoidl.com.sun.star.table.CellRangeAddress
        Get
            Try
                Return CType(Sheet.getCellRangeByName(RangeName), unoidl.com.sun.star.sheet.XCellRangeAddressable).getRangeAddress()
            Catch ex As Exception
                WriteError("Property Create_Cell_Range_Address", ex)
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' With WithSheet set, the sheet name and a dot come first, as in "Sheet1.A1:C10". If a step
    ''' fails, whatever text was built so far is returned.
    ''' </summary>
    Friend ReadOnly Property Get_Cell_Range_Address_String(ByVal CellRange As unoidl.com.sun.star.sheet.XSheetCellRange, ByVal WithSheet As Boolean) As String
        Get
            Dim str As String = String.Empty
            Try
                If WithSheet = True Then
                    Dim Sheet As unoidl.com.sun.star.sheet.XSpreadsheet = CellRange.getSpreadsheet
                    Dim inam As unoidl.com.sun.star.container.XNamed = Sheet
                    str &= inam.getName & "."
                End If
                Dim ixr As unoidl.com.sun.star.sheet.XCellRangeAddressable = CellRange
                str &= Get_Cell_Range_Address_String(ixr.getRangeAddress)
            Catch ex As Exception
                WriteError("Property GetCellRangeAddressString", ex)
            End Try
            Return str
        End Get
    End Property 'Get_Cell_Range_Address_String
    ''' <summary>
    ''' Joins every range of an indexed collection with single spaces and no sheet names, such as
    ''' "A1:B2 D4:D9". An empty collection gives "", and a failure partway returns the part already
    ''' built.
    ''' </summary>
    Friend ReadOnly Property Get_Cell_Range_List_String(ByVal RangeIA As unoidl.com.sun.star.container.XIndexAccess) As String
        Get
            Dim str As String = String.Empty
            Try
                Dim iMax As Integer = RangeIA.getCount
                For i As Integer = 0 To iMax - 1
                    If i > 0 Then
                        str &= " "
                    End If
                    Dim Item As uno.Any = RangeIA.getByIndex(i)
                    Dim CR As unoidl.com.sun.star.sheet.XSheetCellRange = Item.Value
                    str &= Get_Cell_Range_Address_String(CR, False)
                Next i
            Catch ex As Exception
                WriteError("Property GetCellRangeListString", ex)
            End Try
            Return str
        End Get
    End Property 'Get_Cell_Range_List_String
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property
#End Region 'OOoProperties
#Region "Wichtige Sub-Routinen"
    ''' <summary>
    ''' A disposing call drops the UNO references through CleanUp. The flag is set in every case, so
    ''' later calls do nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        Try
            If Not Disposed Then

                If disposing Then
                    ' DISPOSE UNMANAGED OBJECTS
                    Call CleanUp()

                    Disposed = True
                End If
            End If
            Disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub 'Public Overloads Sub Dispose(ByVal disposing As Boolean)
    ''' <summary>
    ''' Only sets the references to Nothing; no close call is made on the loaded document here.
    ''' </summary>
    Private Sub CleanUp()
        Try
            mxContext = Nothing
            mxMSFactory = Nothing
            mxDocument = Nothing
            xcomp = Nothing
        Catch ex As Exception
        End Try
    End Sub 'CleanUp
    ''' <summary>
    ''' Suppresses finalization after cleanup, because Dispose(True) has already released the
    ''' references.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements System.IDisposable.Dispose

        Try
            ' CLEAR ALL RESOURCES ASSOCIATED WITH COMPONENT
            Call Dispose(True)
            GC.SuppressFinalize(Me)

        Catch ex As Exception

            WriteError("Overloads Sub Dispose", ex)

        End Try

    End Sub 'Overloads Sub Dispose()
    ''' <summary>
    ''' Adds the class name and the full exception text to the caller tag. If MyParent is Nothing,
    ''' the resulting exception is swallowed and nothing is recorded.
    ''' </summary>
    Friend Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim stemp As String = "Class clsOpenOfficeHelper, " & Caller & vbCrLf & e.ToString()
            MyParent.WriteErrorM(stemp, e)
        Catch ex As Exception

        End Try
    End Sub 'WriteError

#End Region 'Wichtige Sub-Routinen
#Region "New"
    Friend Sub New()
        MyBase.New()
        Try
            Disposed = False
        Catch ex As Exception
        End Try
    End Sub
#End Region 'New
#Region "Overrides"
#End Region 'Overrides
#Region "IDisposable Support"
#End Region 'IDisposable Support

#Region "protected Subs / Function"
    ''' <summary>
    ''' Dots in the name are turned into underscores first, so "a.b" becomes "a_b"; the log message
    ''' shows the changed name.
    ''' </summary>
    Friend Sub InsertSpreadsheet2(ByVal sName As String, ByVal Index As Int16)
        Try
            sName = sName.Replace(".", "_")
            Dim xSpreadSheets As unoidl.com.sun.star.sheet.XSpreadsheets
            xSpreadSheets = mxDocument.getSheets()
            xSpreadSheets.insertNewByName(sName, Index)
        Catch ex As Exception
            WriteError("Sub InsertSpreadsheet2, sName = " & sName & ", Index = " & Index.ToString(CI), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps only the sheet named TabName and removes every other sheet. The same dot-to-underscore
    ''' change as InsertSpreadsheet2 lets names created there match.
    ''' </summary>
    Friend Sub RemoveSheet(ByVal TabName As String)
        Try
            TabName = TabName.Replace(".", "_")
            Dim Sheets As unoidl.com.sun.star.sheet.XSpreadsheets
            Sheets = mxDocument.getSheets()
            Dim Names() As String = Sheets.getElementNames()
            ' Walks a copy of the names taken before any removal, so deleting sheets does not
            ' disturb the loop; marking an entry "deleted" touches only that local copy.
            For I As Integer = 0 To Names.GetUpperBound(0)
                If TabName <> Names(I) Then
                    Sheets.removeByName(Names(I))
                    Names(I) = "deleted"
                End If
            Next I

        Catch ex As Exception
            WriteError("Sub RemoveSheet, TabName = " & TabName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters: Connect supplies the factory that initDocument needs. If connecting
    ''' fails, the factory is Nothing and loading is logged as failed, which leaves mxDocument as
    ''' Nothing.
    ''' </summary>
    Friend Sub SpreadsheetDocHelper(ByVal args() As String, ByVal Path As String, ByVal Frame As String)
        '*** connect to office
        mxMSFactory = Connect(args)
        '*** open the output file
        mxDocument = initDocument(Path, Frame)
    End Sub
    ''' <summary>
    ''' Stores the component loaded by initDocument to the given URL, passing a one-element property
    ''' array without setting any property.
    ''' </summary>
    Friend Sub SaveODSFile(ByVal Path As String)
        Try
            Dim xStore As unoidl.com.sun.star.frame.XStorable = xcomp
            Dim ARD(0) As PropertyValue
            xStore.storeAsURL(Path, ARD)
        Catch ex As Exception
            WriteError("Sub RemoveSheet, Path = " & Path, ex)
        End Try
    End Sub
    ''' <summary>
    ''' args is used only in the error text; the connection comes from the environment that
    ''' InitPathes prepares before bootstrapping.
    ''' </summary>
    Private Function Connect(ByVal args() As String) As unoidl.com.sun.star.lang.XMultiServiceFactory
        Try
            'change the environment variables to find the office DLL's
            InitPathes()

            '*** connect:
            mxContext = uno.util.Bootstrap.bootstrap()


            '*** Retrieve a new service manager instance:
            Return CType(mxContext.getServiceManager(), unoidl.com.sun.star.lang.XMultiServiceFactory)
        Catch ex As Exception
            WriteError("Function Connect, args = " & args.ToString, ex)
            Return Nothing
        End Try
    End Function 'Connect
    ''' <summary>
    ''' Finds the office runtime through the registry and exposes it to the UNO bootstrap through
    ''' environment variables.
    ''' </summary>
    Private Sub InitPathes()
        If IsInitialized = False Then
            Dim basekey As String = String.Empty
            Dim ureKey As String = String.Empty
            Dim key As Microsoft.Win32.RegistryKey = Nothing

            Dim sPath As String = String.Empty
            Dim sUnoPath As String = String.Empty
            Try
                With MyParent
                    If ._Office_Applications.UseOpenOffice = True And ._Office_Applications.HasOpenOffice = True Then
                        ' An 8-byte IntPtr means a 64-bit process, so the keys are read under
                        ' Wow6432Node.
                        If System.Runtime.InteropServices.Marshal.SizeOf(Type.GetType("System.IntPtr")) = 8 Then
                            ' 64 Bits
                            basekey = "SOFTWARE\Wow6432Node\OpenOffice.org\"
                        Else
                            ' 32 Bits
                            basekey = "SOFTWARE\OpenOffice.org\"
                        End If
                        ureKey = basekey & "Layers\URE\1"
                    End If
                    ' LibreOffice keys are chosen when OpenOffice is not requested and LibreOffice
                    ' is present. For example, on a 64-bit process this gives
                    ' "SOFTWARE\Wow6432Node\LibreOffice\".
                    If ._Office_Applications.UseOpenOffice = False And ._Office_Applications.HasLibreOffice = True Then
                        If System.Runtime.InteropServices.Marshal.SizeOf(Type.GetType("System.IntPtr")) = 8 Then
                            ' 64 Bits
                            basekey = "SOFTWARE\Wow6432Node\LibreOffice\"
                        Else
                            ' 32 Bits
                            basekey = "SOFTWARE\LibreOffice\"
                        End If
                        ureKey = basekey & "Layers_\URE\1"
                    End If
                End With
                ' When neither office choice applied, the OpenOffice keys are tried as a fallback.
                If basekey = String.Empty Then
                    If System.Runtime.InteropServices.Marshal.SizeOf(Type.GetType("System.IntPtr")) = 8 Then
                        ' 64 Bits
                        basekey = "SOFTWARE\Wow6432Node\OpenOffice.org\"
                    Else
                        ' 32 Bits
                        basekey = "SOFTWARE\OpenOffice.org\"
                    End If
                    ureKey = basekey & "Layers\URE\1"
                End If

                ' The current-user hive is read first and the local-machine hive only when the key
                ' is absent there.
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ureKey)
                Try
                    If key Is Nothing Then
                        key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(ureKey)
                    End If
                    If Not (key Is Nothing) Then
                        ' The runtime's bin folder under UREINSTALLLOCATION becomes the directory
                        ' added to PATH.
                        sPath = CType(key.GetValue("UREINSTALLLOCATION"), String)
                        sPath = System.IO.Path.Combine(sPath, "bin")
                    End If
                Catch ex As Exception
                    WriteError("Sub InitPathes(I), basekey = " & basekey, ex)
                End Try
                If Not (key Is Nothing) Then
                    key.Close()
                End If

                ' The same key variable is reused for the second lookup, which is why it was
                ' closed just before.
                ureKey = basekey & "UNO\InstallPath"

                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ureKey)
                Try
                    If key Is Nothing Then
                        key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(ureKey)
                    End If
                    If Not (key Is Nothing) Then
                        ' Reading with Nothing as the value name returns the key's default value,
                        ' which becomes UNO_PATH.
                        sUnoPath = CType(key.GetValue(Nothing), String)
                    End If
                Catch ex As Exception
                    WriteError("Sub InitPathes(II), basekey = " & basekey, ex)
                End Try
                If Not (key Is Nothing) Then
                    key.Close()
                End If


                ' The bin folder is appended at the end of PATH, so directories already listed
                ' there are searched first.
                If sPath <> String.Empty Then
                    ' Change the PATH environment variable.
                    Dim path As String = String.Format(CI, "{0};{1}",
                                                       Environment.GetEnvironmentVariable("PATH"),
                                                       sPath)

                    Environment.SetEnvironmentVariable("PATH", path)
                    MyParent._Writer.Save_Message = " --- changed environment variable PATH to " & path

                    ' UNO_PATH is set only when a bin path was found too, and only then is the
                    ' setup marked as done.
                    If sUnoPath <> String.Empty Then
                        Environment.SetEnvironmentVariable("UNO_PATH", sUnoPath)
                        IsInitialized = True
                        MyParent._Writer.Save_Message = " --- changed environment variable UNO_PATH to " & sUnoPath
                    End If
                End If

            Catch ex As Exception
                WriteError("Sub InitPathes(III), basekey = " & basekey, ex)
            End Try
        End If
    End Sub 'InitPathes
    ''' <summary>
    ''' Creates the Desktop service and loads Path as a URL into the named frame. Any failure is
    ''' logged and gives Nothing.
    ''' </summary>
    Private Function initDocument(ByVal Path As String, ByVal Frame As String) As unoidl.com.sun.star.sheet.XSpreadsheetDocument
        Dim xDocument As unoidl.com.sun.star.sheet.XSpreadsheetDocument = Nothing
        Try
            'create a new  database
            Dim xcl As unoidl.com.sun.star.frame.XComponentLoader
            xcl = mxMSFactory.createInstance("com.sun.star.frame.Desktop")
            Dim ARD(0) As PropertyValue
            ' The loaded component is kept in xcomp before the spreadsheet cast, so it stays set
            ' for SaveODSFile even if that cast fails.
            xcomp = xcl.loadComponentFromURL(Path, Frame, 0, ARD)
            xDocument = xcomp
            Return xDocument
        Catch ex As Exception
            WriteError("Function initDocument, Path = " & Path & ", Frame = " & Frame, ex)
            Return xDocument
        End Try
    End Function
#End Region 'protected Subs / Function
End Class 'clsOpenOfficeHelper
