Option Strict On
Option Explicit On

Imports System.Windows.Forms.Cursors
Imports System.Data.OleDb
Imports System.Globalization
Imports System.ComponentModel
Imports System.Data.DataTable
Imports System.Math

''' <summary>
''' Turns semicolon-separated device records into rows of the parent form's table. SetMyParent and
''' SetMyParentForm must both be set before Seperate_Memory or Seperate_Original is called.
''' </summary>
Friend Class clsMemorySeparator
  Implements IDisposable
  Private disposed As Boolean = False
  ''' <summary> class wide reference to form MyParent </summary>
  Private MyParent As frmUVIS = Nothing
  ''' <summary> class wide reference to form MyParentForm </summary>
  Private MyParentForm As frmOnline = Nothing
  ''' <summary> format provider used in all parse or convert functions, corresponds to using "." as decimal delimiter </summary>
  Private CI As CultureInfo = CultureInfo.InvariantCulture
  ''' <summary> if set to true causes to copy everything to the clipboard </summary>
  Private CopyToClipboard As Boolean = False
  ''' <summary> field seperator within CSV string </summary>
  Private SEP As Char = CType(";", Char)
  ''' <summary> database field names, as stored in xml file </summary>
  Private XMLnames() As String = Nothing
  ''' <summary> just must be initialized </summary>
  Private myDT As DataTable = Nothing
  ''' <summary> if true this object handles the received string from  quariria_stick.exe </summary>
  Private IsFromStick As Boolean = False
  ''' <summary> seriennummer of the quariria device </summary>
  Private SerialNumber As String = String.Empty

#Region " constructor and disposing "
  Friend Property SetMyParent() As frmUVIS
    Get
      Return MyParent
    End Get
    Set(ByVal Value As frmUVIS)
      Try
        MyParent = Value
        ' SeperateMemoryLine needs these field names, so this must be set before any import.
        XMLnames = MyParent._Quariria_DB_Manager.Get_XML_Names
      Catch ex As Exception
        WriteError("Property SetMyParent", ex)
      End Try
    End Set
  End Property

  Friend Property Is_From_Stick() As Boolean
    Get
      Return IsFromStick
    End Get
    Set(ByVal Value As Boolean)
      IsFromStick = Value
    End Set
  End Property

  Friend Property SetMyParentForm() As frmOnline
    Get
      Return MyParentForm
    End Get
    Set(ByVal Value As frmOnline)
      Try
        MyParentForm = Value
        ' Any source not named DataTable is taken as a DataView, and rows go to its underlying
        ' table, so they show up in the view.
        If MyParentForm.Grid1.DataSource.GetType.Name <> "DataTable" Then
          Dim MyDV As DataView = CType(MyParentForm.Grid1.DataSource, DataView)
          myDT = MyDV.Table
        Else
          myDT = CType(MyParentForm.Grid1.DataSource, DataTable)
        End If
      Catch ex As Exception
        WriteError("Property SetMyParent", ex)
      End Try
    End Set
  End Property

  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposed = False Then
        If disposing = True Then
          CleanUp()
          disposed = True
        End If
      End If
      disposed = True
    Catch ex As Exception
      WriteError("Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
    End Try
  End Sub
  ''' <summary> since there is no inherited class from this one, the keyword Overridable is omitted, so that a child class cant acidently override this method, setting member = nothing can cause problems, so we omit additionally Overrides keyword. Any child class should have its own Dispose(disposing) method, because this Sub NotOverridable mustnt be polymorph </summary>
  Private Sub CleanUp()
    Try
      MyParent = Nothing
      MyParentForm = Nothing
      CI = Nothing
      CopyToClipboard = Nothing
      SEP = Nothing
      XMLnames = Nothing
      XMLnames = Nothing
      myDT = Nothing
      IsFromStick = Nothing
      SerialNumber = String.Empty
      SerialNumber = Nothing
    Catch ex As Exception
      Return
    End Try
  End Sub
  ''' <summary> recommended by ms to be called with parameter true, parameter is passed as <paramref name="disposing">disposing</paramref> to Overloads Sub Dispose(ByVal disposing As Boolean), so resources are disposed immediatly, in the objects overloaded dispose method, the composite codesnippet is in all classes identical, do execute code only once, so we call Dispose only if it has not been called previously. -> GC.SuppressFinalize(self) </summary>
  Friend Overloads Sub Dispose() Implements IDisposable.Dispose
    Try
      Dispose(True)
      ' tell the GC that the Finalize process no longer needs to be run for this object.
      GC.SuppressFinalize(Me)
    Catch ex As Exception
      WriteError("Overloads Sub Dispose", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Errors reach the log only through MyParent; before it is set they are dropped.
  ''' </summary>
  Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
    Try
      Dim s As String = "Class clsMemorySeparator, " & Caller & ControlChars.NewLine & e.ToString
      MyParent.WriteErrorM(s, e)
    Catch ex As Exception
      ' ignore error
    End Try
  End Sub

  Friend Sub New(ByVal Copy_To_Clipboard As Boolean)
    Try
      CopyToClipboard = Copy_To_Clipboard
      disposed = False
    Catch ex As Exception
      WriteError("Sub New", ex)
    End Try
  End Sub
#End Region

  ''' <summary> As long as Memory defined Separator is avid and writable to hear, do append complete lines or sub strings seperated by complete lines, to a string builder object, as soon as a complete line is available write the sub string to the data table </summary>
  ''' <returns>true if successfully separated</returns>
  Friend Function Seperate_Memory(ByRef Memory As String) As Boolean
    Dim Titel As String = String.Empty
    Dim FL As Integer = 0
    Dim Zeile As String = String.Empty
    Dim ZeileVonBis As Integer = 0
    Dim DF() As String
    Dim z As Integer
    Dim Complete As Boolean = True
    Try
      ' Clipboard.SetText raises on an empty string, which ends the import with False.
      If CopyToClipboard = True Then Clipboard.SetText(Memory)
      ' A field holding only "?" becomes "NN", which the numeric conversions below read as 0.
      Memory = Memory.Replace(";?;", ";NN;").Replace(";?;", ";NN;")
      ' Lines are split on CR only, so a following LF stays at the start of the next piece and is
      ' trimmed away below.
      DF = Memory.Split(CType(vbCr, Char))
      Titel = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - OFFLINE"
      Titel &= " ,  " & MyParent._lang.GetLangVal("frmOnline", "Zeile") & " : "
      ' The count includes empty pieces, such as the one after a final CR.
      MyParentForm.Text = Titel & DF.Length.ToString(CI)
      SerialNumber = MyParent._Geraet.Seriennummer
      If IsFromStick Then
        ZeileVonBis = 3
        SerialNumber = DF(0).Replace(vbLf, String.Empty)
        FL = SeperateMemoryLine(DF(5), False)
      Else
        FL = SeperateMemoryLine(DF(0), False)
      End If
      ' FL is an upper bound: 25 means 26 fields and 24 means 25 fields. Any other count in the
      ' probed line rejects the whole dump before a row is added.
      If (FL <> 25) And (FL <> 24) Then
        MyParent.ShowWarnMessage(String.Empty)
        Return False
      End If

      ' 25-field lines are accepted only from the stick.
      If (FL = 24) And IsFromStick = False Then
        MyParent.ShowWarnMessage(String.Empty)
        Return False
      End If
      For z = ZeileVonBis To DF.GetUpperBound(0)
        Zeile = DF(z)
        Zeile = Zeile.Trim()
        If Zeile <> String.Empty Then
          If Zeile.Substring(0, 1) = ControlChars.Lf Then Zeile = Zeile.Substring(1)
          Zeile = Zeile.Trim
          SeperateMemoryLine(Zeile, True)
          ' Zeile is cleared only when the line was imported.
          If Zeile <> String.Empty Then Complete = False
          ' The bar advances by 10 per imported line and wraps to 0 one step before the maximum.
          ' With a maximum of 100 it runs 0, 10 ... 90, 0.
          If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum - 10 Then _
            MyParent.ToolStripProgressBar1.Value += 10 Else _
            MyParent.ToolStripProgressBar1.Value = 0
        End If
      Next
      MyParentForm.SetDatagridColor()
      Application.UseWaitCursor = False
      MyParent.ToolStripProgressBar1.Value = MyParent.ToolStripProgressBar1.Maximum
      ' Runs after all rows are in, since each row's decimal count in Item 12 sets its display
      ' format.
      SetDecimals()
      MyParent.ToolStripProgressBar1.Visible = False
      MyParentForm.CheckQuaririaData()
      ' Runs last so the read-only state reflects the final cell values.
      SetWritable()
      Return Complete
    Catch ex As Exception
      WriteError("Function Seperate_Memory, Memory.Length = " & Memory.Length.ToString(CI), ex)
      Return False
    Finally
      ' Runs also after the early Return False.
      Erase DF
      DF = Nothing
      Zeile = String.Empty
      Titel = String.Empty
      Zeile = Nothing
      Titel = Nothing
      FL = Nothing
      ZeileVonBis = Nothing
    End Try
  End Function

  ''' <summary> As long as Original defined Separator is avid and writable to hear, do append complete lines or sub strings seperated by complete lines, to a string builder object, as soon as a complete line is available write the sub string to the data table </summary>
  ''' <returns>true if successfully separated</returns>
  Friend Function Seperate_Original(ByRef Original As String) As Boolean
    ' Unlike Seperate_Memory, no field count is checked (but for the raw memory below) and every
    ' non-empty line is imported from the first one on.
    Dim Zeile As String = String.Empty
    Dim FL As Integer = 0
    Dim Titel As String = String.Empty
    Try
      If CopyToClipboard = True Then Clipboard.SetText(Original)
      Dim DF() As String = Original.Split(CType(vbCr, Char))
      ' The original of the raw memory (26 fields a line, as the device sends them) is read as
      ' the memory is.
      If SeperateMemoryLine(DF(0), False) = 25 Then Return Seperate_Memory(Original)
      Titel = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - ORIGINALS"
      Titel &= " ,  " & MyParent._lang.GetLangVal("frmOnline", "Zeile") & " : "
      MyParentForm.Text = Titel & DF.Length.ToString(CI)
      SerialNumber = MyParent._Geraet.Seriennummer
      For x As Integer = 0 To DF.GetUpperBound(0)
        Zeile = DF(x)
        Zeile = Zeile.Trim()
        If Zeile <> String.Empty Then
          If Zeile.Substring(0, 1) = ControlChars.Lf Then Zeile = Zeile.Substring(1)
          Zeile = Zeile.Trim
          SeperateOriginalLine(Zeile, True)
          If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum - 10 Then _
            MyParent.ToolStripProgressBar1.Value += 10 Else _
            MyParent.ToolStripProgressBar1.Value = 0
        End If
      Next
      MyParentForm.SetDatagridColor()
      Application.UseWaitCursor = False
      MyParent.ToolStripProgressBar1.Value = MyParent.ToolStripProgressBar1.Maximum
      SetDecimals()
      MyParent.ToolStripProgressBar1.Visible = False
      MyParentForm.CheckQuaririaData()
      SetWritable()
      Return True
    Catch ex As Exception
      WriteError("Function Seperate_Original, Original.Length = " & Original.Length.ToString(CI), ex)
      Return False
    End Try
  End Function

  ''' <summary> Split the Zeile(string) with Separator defined in clsMemorySeparator and save the substrings in the underlying DataTable </summary>
  ''' <param name="Zeile">Line, ByRefer only to avoid a copy of the string</param>
  ''' <param name="WriteToDB">if false only the number of database fields is returned</param>
  ''' <returns>number of database fields</returns>
  ''' <remarks>invokes Add to DataTable</remarks>
  Private Function SeperateMemoryLine(ByRef Zeile As String, ByVal WriteToDB As Boolean) As Integer
    Dim DF() As String = Nothing '  array containig data fields
    Dim DFCount As Integer = 0  ' number of data fields
    Dim myDR As DataRow = Nothing
    Dim StartNameIndex As Integer = 0
    Dim Estimeated As String = String.Empty
    Dim Density As Double = -99
    Dim ExpVal As Double = -99
    Dim EstVal As Double = -99
    Dim Decimals As Integer = -99
    Dim z As Integer
    Try
      MyParentForm.Table_Is_Filled = False
      ' extract raw data
      DF = Zeile.Split(SEP)
      ' length is not constant this can poison several measurements, since the error shows up only later in the memory search 
      DFCount = DF.GetUpperBound(0)
      ' DFCount is the upper bound, one less than the field count. A 25-field line (upper bound
      ' 24) lacks one field after the first three, so StartNameIndex 1 shifts every index from 3
      ' on down by one. For example, Item 2 then comes from DF(6) instead of DF(7). DF(0) to DF(2)
      ' are never shifted.
      If DFCount = 24 Then StartNameIndex = 1
      ' The probe returns before Zeile is cleared, so the line used to count fields stays intact
      ' and is imported again by the caller's loop.
      If Not WriteToDB Then Return DFCount
      For z = 0 To DF.GetUpperBound(0) : DF(z) = DF(z).Trim() : Next
      ' A line with more fields than known names is still imported, and the message is shown once
      ' for each such line.
      If DF.GetUpperBound(0) > XMLnames.GetUpperBound(0) Then
        Dim msg As String = MyParent._lang.GetLangVal("frmOnline", "AnzahlDatenfelder")
        MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        MyParent._Writer.Save_Message = " - number of data fields exceeds epected field number, software update required"
      End If
      ' Lines of 11 fields or fewer build no row.
      If DF.Length > 10 Then
        ' Val only takes "." as decimal separator and stops at the first other character, so
        ' "1,25" would read as 1. After the replacement it reads 1.25.
        DF(2) = DF(2).Replace(",", ".")
        DF(3 - StartNameIndex) = DF(3 - StartNameIndex).Replace(",", ".")
        DF(18 - StartNameIndex) = DF(18 - StartNameIndex).Replace(",", ".")
        ' With "E" left in, Val would read it as an exponent, "1.2E3" giving 1200. With "E"
        ' removed the text is "1.23", giving 1.23.
        DF(18 - StartNameIndex) = DF(18 - StartNameIndex).Replace("A", String.Empty)
        DF(18 - StartNameIndex) = DF(18 - StartNameIndex).Replace("E", String.Empty)
        DF(12 - StartNameIndex) = DF(12 - StartNameIndex).Replace(",", ".") ' ist wichtig wegen abhängigkeiten bei der formel AutoArray
        DF(13 - StartNameIndex) = DF(13 - StartNameIndex).Replace(",", ".") ' ist wichtig wegen abhängigkeiten bei der formel AutoArray
        ' Without "<" or ">" the value is numeric and goes to Density. Otherwise the text is kept
        ' in Item 8, Density is 0, and the expected value comes from DF(3), or from the database
        ' for 25-field lines.
        If (DF(2).IndexOf("<", StringComparison.Ordinal) = -1) And (DF(2).IndexOf(">", StringComparison.Ordinal) = -1) Then
          ' this has to be a measurement, we strictly assume, that each measurement is heaving a value in database field 2 (which is bound to intensity BBCOLOR) at indexes 2 and 3 of DF
          Density = GetDBL(DF(2))
          ExpVal = 0
          Estimeated = String.Empty
          Decimals = MyParent.GetDecimals(DF(2))
        Else
          Density = 0
          Estimeated = DF(2).Trim()
          If DFCount = 25 Then
            ExpVal = GetDBL(DF(3))
            Decimals = MyParent.GetDecimals(DF(3))
          Else ' Neue Einheit
            ' DF(17) is a raw index here. With StartNameIndex 1 it is the same field EstVal reads,
            ' already stripped of "A" and "E" above.
            ExpVal = MyParent._Quariria_DB_Manager.Get_Expected_Value(DF(0), Val(DF(17)))
            ' Drops the first character before counting decimals, e.g. "<0.05" is counted as
            ' "0.05".
            Decimals = MyParent.GetDecimals(DF(2).Substring(1))
          End If
        End If
        EstVal = GetDBL(DF(18 - StartNameIndex))
        myDR = myDT.NewRow()
        myDR.Item(0) = DF(0)
        myDR.Item(1) = DF(1)
        myDR.Item(2) = DF(7 - StartNameIndex)
        myDR.Item(3) = DF(8 - StartNameIndex)
        myDR.Item(4) = DF(9 - StartNameIndex)
        myDR.Item(5) = DF(6 - StartNameIndex)
        myDR.Item(6) = Density
        myDR.Item(7) = DF(4 - StartNameIndex) & Space(1) & DF(5 - StartNameIndex)
        myDR.Item(8) = Estimeated
        ' CInt rounds halves to even, so "2.5" gives 2.
        myDR.Item(9) = CInt(Val(DF(10 - StartNameIndex).Trim))
        myDR.Item(10) = DF(11 - StartNameIndex)
        myDR.Item(11) = SerialNumber
        myDR.Item(12) = Decimals
        ' Memory rows always get Item 13 True and Item 21 False, and Item 29 is left empty.
        myDR.Item(13) = True
        myDR.Item(14) = GetDBL(DF(12 - StartNameIndex))
        myDR.Item(15) = GetDBL(DF(13 - StartNameIndex))
        myDR.Item(16) = DF(14 - StartNameIndex)
        myDR.Item(17) = DF(15 - StartNameIndex)
        myDR.Item(18) = CInt(Val(DF(16 - StartNameIndex).Trim))
        myDR.Item(19) = CInt(Val(DF(17 - StartNameIndex).Trim))
        myDR.Item(20) = EstVal
        myDR.Item(21) = False
        myDR.Item(22) = CInt(Val(DF(19 - StartNameIndex).Trim))
        myDR.Item(23) = CInt(Val(DF(20 - StartNameIndex).Trim))
        myDR.Item(24) = DF(21 - StartNameIndex)
        myDR.Item(25) = DF(22 - StartNameIndex)
        myDR.Item(26) = DF(23 - StartNameIndex)
        myDR.Item(27) = DF(24 - StartNameIndex)
        myDR.Item(28) = ExpVal
        myDR.Item(29) = String.Empty
      End If
      If WriteToDB Then
        myDT.Rows.Add(myDR)
        MyParentForm.Check_Invoke()
      End If
      ' Clears the caller's string as well, since Zeile is ByRef.
      Zeile = String.Empty
    Catch ex As Exception
      WriteError("Sub SeperateMemoryLine, Zeile = " & Zeile, ex)
    Finally
      Erase DF
      DF = Nothing
      DFCount = 0
      myDR = Nothing
      StartNameIndex = 0
      Density = Nothing
      ExpVal = Nothing
      EstVal = Nothing
      Decimals = Nothing
      Estimeated = String.Empty
      Estimeated = Nothing
    End Try
    ' True whenever the table holds rows, including rows from earlier imports. After the probe's
    ' early return this line is skipped and the flag stays False.
    If myDT.Rows.Count > 0 Then MyParentForm.Table_Is_Filled = True
    Return DFCount
  End Function

  ''' <summary> convert string to double value, catching any error. invoked by SeperateMemoryLine(Byval Zeile as string). The DecimalFormat property is setted by the function, beginning at which position (index) the decimal separator appears in <paramref name="Feld"></paramref> </summary>
  Private Shared Function GetDBL(ByRef Feld As String) As Double
    ' ByRef, so the caller's string gets the dot as well. Val returns 0 for text that does not
    ' start with a number.
    Feld = Feld.Replace(",", ".")
    Return Val(Feld)
  End Function

  ''' <summary> Split the Zeile(string) with Separator defined in clsMemorySeparator and save the substrings in the underlying DataTable </summary>
  ''' <param name="Zeile">Line, ByRefer only to avoid a copy of the string</param>
  ''' <param name="WriteToDB">if false only the number of database fields is returned</param>
  ''' <returns>number of database fields</returns>
  ''' <remarks>invokes Add to DataTable</remarks>
  Private Function SeperateOriginalLine(ByRef Zeile As String, ByVal WriteToDB As Boolean) As Integer
    Dim DF() As String = Nothing '  array containing data fields
    Dim DFCount As Integer = 0  ' number of data fields
    Dim myDR As DataRow = Nothing
    Try
      MyParentForm.Table_Is_Filled = False
      DF = Zeile.Split(SEP)
      DFCount = DF.GetUpperBound(0)
      If Not WriteToDB Then Return DFCount
      For x As Integer = 0 To DF.GetUpperBound(0) : DF(x) = DF(x).Trim() : Next
      myDR = myDT.NewRow
      myDR.Item(0) = DF(0)
      myDR.Item(1) = DF(1)
      myDR.Item(2) = DF(2)
      myDR.Item(3) = DF(3)
      myDR.Item(4) = DF(4)
      ' Empty fields are skipped so the column keeps its default instead of 0.
      If DF(5).Trim <> String.Empty Then myDR.Item(5) = CInt(Val(DF(5)))
      myDR.Item(6) = Val(DF(6).Replace(",", "."))
      myDR.Item(7) = DF(7)
      myDR.Item(8) = DF(8)
      myDR.Item(9) = DF(9)
      myDR.Item(10) = DF(10)
      myDR.Item(11) = DF(11)
      If DF(12).Trim <> String.Empty Then myDR.Item(12) = CInt(DF(12))
      If DF(13).Trim <> String.Empty Then myDR.Item(13) = CBool(DF(13))
      ' Cases are upper bounds: 13 is a 14-field message, 17 an 18-field collection, 21 a 22-field
      ' line, and more than 22 means 24 fields or more. A 23-field line, or any other count, gets
      ' only Items 0 to 13.
      Select Case DFCount
        Case 13
          ' this is a message, some attributes must be set the same, as database definition of a collection
          myDR.Item(21) = False
        Case 17
          ' this is a collection
          DF(14) = DF(14).Replace(",", ".")
          DF(15) = DF(15).Replace(",", ".")
          ' A nonzero DF(14) with a zero DF(15) goes to Item 20 instead, and Items 14 to 17 stay
          ' unset.
          If (Val(DF(14)) <> 0) And (Val(DF(15)) = 0) Then
            If DF(14).Trim() <> String.Empty Then myDR.Item(20) = Val(DF(14).Replace(",", "."))
          Else
            If DF(14).Trim <> String.Empty Then myDR.Item(14) = Val(DF(14))
            If DF(15).Trim <> String.Empty Then myDR.Item(15) = Val(DF(15))
            If DF(16).Trim <> String.Empty Then myDR.Item(16) = DF(16)
            If DF(17).Trim <> String.Empty Then myDR.Item(17) = DF(17)
          End If
          myDR.Item(21) = False
        Case 21
          If DF(14).Trim() <> String.Empty Then myDR.Item(14) = Val(DF(14).Replace(",", "."))
          If DF(15).Trim() <> String.Empty Then myDR.Item(15) = Val(DF(15).Replace(",", "."))
          myDR.Item(16) = DF(16)
          myDR.Item(17) = DF(17)
          If DF(18).Trim <> String.Empty Then myDR.Item(18) = CInt(DF(18))
          If DF(19).Trim <> String.Empty Then myDR.Item(19) = CInt(DF(19))
          If DF(20).Trim <> String.Empty Then myDR.Item(20) = Val(DF(20).Replace(",", "."))
          If DF(21).Trim <> String.Empty Then myDR.Item(21) = CBool(DF(21))
          myDR.Item(22) = 0
          myDR.Item(23) = 0
        Case Is > 22
          If DF(14).Trim() <> String.Empty Then myDR.Item(14) = Val(DF(14).Replace(",", "."))
          If DF(15).Trim() <> String.Empty Then myDR.Item(15) = Val(DF(15).Replace(",", "."))
          myDR.Item(16) = DF(16)
          myDR.Item(17) = DF(17)
          If DF(18).Trim <> String.Empty Then myDR.Item(18) = CInt(DF(18))
          If DF(19).Trim <> String.Empty Then myDR.Item(19) = CInt(DF(19))
          If DF(20).Trim <> String.Empty Then myDR.Item(20) = Val(DF(20).Replace(",", "."))
          If DF(21).Trim <> String.Empty Then myDR.Item(21) = CBool(DF(21))
          If DF(22).Trim <> String.Empty Then myDR.Item(22) = CInt(DF(22))
          If DF(23).Trim <> String.Empty Then myDR.Item(23) = CInt(DF(23))
          ' Each further field is optional: upper bound 27 adds Items 24 to 27, 28 adds Item 28,
          ' and so on.
          If DFCount > 26 Then
            If DF(24).Trim <> String.Empty Then myDR.Item(24) = DF(24)
            If DF(25).Trim <> String.Empty Then myDR.Item(25) = DF(25)
            If DF(26).Trim <> String.Empty Then myDR.Item(26) = DF(26)
            If DF(27).Trim <> String.Empty Then myDR.Item(27) = DF(27)
          End If
          If DFCount > 27 Then
            If DF(28).Trim <> String.Empty Then myDR.Item(28) = Val(DF(28))
          End If
          If DFCount > 28 Then
            If DF(29).Trim <> String.Empty Then myDR.Item(29) = DF(29)
          End If
          If DFCount > 29 Then
            If DF(30).Trim <> String.Empty Then myDR.Item(30) = DF(30)
          End If
      End Select
      ' Item(28) and Item(29) are not null and dont need to be set here
      If WriteToDB Then
        myDT.Rows.Add(myDR)
        MyParentForm.Check_Invoke()
      End If
      Zeile = String.Empty
    Catch ex As Exception
      WriteError("Sub SeperateOriginalLine, Zeile = " & Zeile, ex)
    Finally
      Erase DF
      DF = Nothing
      DFCount = Nothing
      myDR = Nothing
    End Try
    If myDT.Rows.Count > 0 Then MyParentForm.Table_Is_Filled = True
    Return DFCount
  End Function

  Private Sub SetDecimals()
    Dim MyRow As DataRow = Nothing
    Try
      For i As Integer = 0 To MyParentForm.Grid1.Rows.Count - 1
        Dim MyDGVR As DataGridViewRow = MyParentForm.Grid1.Rows(i)
        Try
          ' The table row is taken from the grid row's bound item, so formats match in any
          ' sort or filter order.
          MyRow = CType(MyDGVR.DataBoundItem, DataRowView).Row
          Dim DecForm As String = frmUVIS.GetDecimalFormat(CInt(MyRow.Item(12)))
          ' Density and expected value share the row's decimal count.
          MyDGVR.Cells(6).Style.Format = DecForm
          MyDGVR.Cells(28).Style.Format = DecForm
        Finally
          If (MyDGVR Is Nothing = False) Then MyDGVR.Dispose()
        End Try
      Next
    Catch ex As Exception
      WriteError("Sub SetDecimals", ex)
    Finally
      MyRow = Nothing
    End Try
  End Sub

  Private Sub SetWritable()
    Try
      If MyParentForm.Grid1.DataSource Is Nothing Then Return
      If MyParentForm.Grid1.Rows.Count < 1 Then Return
      If MyParent._LIMS.StandardFieldsSendTo Is Nothing Then Return
      Dim g As Integer = -1
      For x As Integer = 0 To MyParent._LIMS.StandardFieldsSendTo.GetUpperBound(0)
        If MyParent._LIMS.StandardFieldsSendTo(x) Then g = g + 1
      Next
      ' g ends as the number of true flags minus one, so the array has exactly one slot per flag.
      ' For example, flags F,T,F,T give MyVariables {1,3}. With no true flag, g is -1, the array
      ' is empty and no cell changes.
      Dim MyVariables(g) As Integer : MyVariables.Initialize()
      g = -1
      For x As Integer = 0 To MyParent._LIMS.StandardFieldsSendTo.GetUpperBound(0)
        If MyParent._LIMS.StandardFieldsSendTo(x) Then
          g = g + 1
          MyVariables(g) = x
        End If
      Next
      ' The flag positions are used directly as grid column indices.
      For i As Integer = 0 To MyParentForm.Grid1.Rows.Count - 1
        Dim MyDGVR As DataGridViewRow = MyParentForm.Grid1.Rows(i)
        For x As Integer = 0 To MyVariables.GetUpperBound(0)
          ' Only DBNull or empty cells become editable, so the user can fill gaps before sending;
          ' filled cells are locked.
          If MyDGVR.Cells(MyVariables(x)).Value Is DBNull.Value Then
            MyDGVR.Cells(MyVariables(x)).ReadOnly = False
          ElseIf MyDGVR.Cells(MyVariables(x)).Value.ToString = String.Empty Then
            MyDGVR.Cells(MyVariables(x)).ReadOnly = False
          Else
            MyDGVR.Cells(MyVariables(x)).ReadOnly = True
          End If
        Next
      Next
    Catch ex As Exception
      WriteError("Sub SetWritable", ex)
    End Try
  End Sub

  ''' <summary> looking for substring of MyString having the following form: xxxx(est|ValueIndexyyyy), the particular substring (est|ValueIndexyyyy) is deleted from MyString. The value between "(est|ValueIndex" and ")" is parsed and returned as double value. If MyString has not this form, Nothing is returned </summary>
  Private Function GetEstimeatedValue(ByRef myString As String) As Double
    Try
      Dim StartIndex As Integer = myString.IndexOf("|", StringComparison.CurrentCulture) - 1
      If StartIndex > 0 Then
        Dim EndIndex As Integer = myString.IndexOf(")", StringComparison.CurrentCulture) - 1
        If EndIndex > 0 Then
          Dim MySub As String = myString.Substring(StartIndex, EndIndex - StartIndex + 2)
          myString = myString.Replace(MySub, String.Empty)
          MySub = MySub.Substring(5, MySub.Length - 6)
          Return Val(MySub)
        End If
      End If
    Catch ex As Exception
      WriteError("Function GetEstimeatedValue, myString = " & myString.Trim, ex)
    End Try
    Return Nothing
  End Function

End Class
