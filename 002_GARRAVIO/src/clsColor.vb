' Builds chromaticity reference tables for several colour scales and holds 3x3 chromatic
' adaptation matrices for the rest of the partial class. Most table builders take three stored
' values per reference point, pass them with the white-point components xn and zn to Lab_To_XYZ,
' and reduce the result to x = X/(X+Y+Z) and y = Y/(X+Y+Z). The Saybolt and ASTM tables are fixed
' and the Gardner table is copied as stored. The series arrays and the error sink MyParent are
' shared state. SetMyParent must be assigned after construction and before the tables are read,
' and Dispose clears all of this state.
Option Strict On
Imports System.Data.OleDb
Imports System.Globalization

Imports System.Threading
Imports System.Data.OracleClient
Partial Friend Class clsColor
    Implements IDisposable

    ''' <summary>
    ''' Receives every error message through WriteError. It stays Nothing from construction until
    ''' SetMyParent is assigned, and CleanUp sets it back to Nothing.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Set by Dispose(Boolean) so that CleanUp runs at most once.
    ''' </summary>
    Private disposed As Boolean = False
    Private Const H257 As Double = 6103515625.0

    ''' <summary>
    ''' A 3x3 jagged matrix allocated in Initialize_Arrays and fully overwritten by whichever
    ''' conversion loader (A_To_C, C_To_D65 and so on) ran last. The loaders fill it column by
    ''' column: the first index varies, the second stays fixed.
    ''' </summary>
    Private MBrad(2)() As Double
    ''' <summary>
    ''' A companion 3x3 matrix written by the same loaders as MBrad, always in the same call.
    ''' </summary>
    Private MKries(2)() As Double
    ''' <summary>
    ''' Created in New with the thread culture as its locale, and disposed in CleanUp together with
    ''' dtColor.
    ''' </summary>
    Private dsColor As DataSet = Nothing
    Private dtColor As DataTable = Nothing
    Private rowColor As DataRow = Nothing
    Private MA()() As Double = Nothing
    Private InvMA()() As Double = Nothing
    Private XYZ(2) As Double
    Private CalibrationPoint()() As Double
    ''' <summary>
    ''' Filled by Initialize_Gardner and read by Get_Gardner_Table. Each row holds two values, which
    ''' are copied as they stand.
    ''' </summary>
    Private Gardner()() As Double = Nothing
    Private USP()() As Double = Nothing
    ''' <summary>
    ''' Red, Brown, BrownYellow, Yellow and GreenYellow are the five series that Get_Ph_Eur_Table
    ''' joins. Each row holds three values that go to Lab_To_XYZ.
    ''' </summary>
    Private Red()() As Double = Nothing
    Private Brown()() As Double = Nothing
    Private BrownYellow()() As Double = Nothing
    Private Yellow()() As Double = Nothing
    Private GreenYellow()() As Double = Nothing
    Private OldMatrix As Integer = -999
    Private Const oriAlpha As Double = 45.4 ' Alpha = Faktor zur parallelen Verschiebung der konzentrischen Kreise in der Y-Achse
    Private Const oriBeta As Double = 32.8077 ' Beta = Faktor zur Drehung der konzentrischen Kreise um die x-Achse
    Private Const oriTheta As Double = 2.2356 ' Theta = Spread über die Y-Achse
    ''' <summary>
    ''' Starts True. CleanUp is the only shown code that changes it, setting it to False.
    ''' </summary>
    Private IsOriginalSaybolt As Boolean = True
    Private ColorType As Int32 = 0
    Private MyOpener As frmFarbe = Nothing
    ''' <summary>
    ''' The culture of the thread that creates the object. It formats xn and zn in error messages
    ''' and is the locale of dsColor.
    ''' </summary>
    Private CI As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

#Region "General Calculations and Properties"

    ''' <summary>
    ''' Write-only: the shown code stores the form and never reads it back.
    ''' </summary>
    Friend WriteOnly Property Opener() As frmFarbe
        Set(ByVal value As frmFarbe)
            MyOpener = value
        End Set
    End Property
    Friend Property Color_Type() As Integer
        Get
            Return ColorType
        End Get
        Set(ByVal value As Integer)
            ColorType = value
        End Set
    End Property
#Region "USP Table"
    ''' <summary>
    ''' Joins the five series into one table of rows (unused, x, y). Column 0 is never written, so
    ''' it stays 0.
    ''' </summary>
    Friend ReadOnly Property [Get_Ph_Eur_Table](ByVal xn As Double, ByVal zn As Double) As Double()()
        Get
            Dim Eur(2) As Double
            Dim MyMatrix()() As Double
            Dim Length, I, II, III, IIII, IIIII As Integer

            ' Length ends up as the upper bound, one less than the total row count. With five
            ' series of 9 rows each (upper bound 8), it is 8 + 9 + 9 + 9 + 9 = 44, giving rows 0
            ' to 44. This sizing runs outside the Try, so a series that is still Nothing raises to
            ' the caller instead of being logged.
            Length = Red.GetUpperBound(0) + (Brown.GetUpperBound(0) + 1)
            Length = Length + Yellow.GetUpperBound(0) + 1
            Length = Length + BrownYellow.GetUpperBound(0) + 1
            Length = Length + GreenYellow.GetUpperBound(0) + 1

            ' Each row is allocated as three doubles before any loop writes to it, because a
            ' jagged array starts with Nothing rows.
            ReDim MyMatrix(Length)
            Try
                For I = 0 To Length
                    ReDim MyMatrix(I)(2)
                Next

                For I = 0 To Red.GetUpperBound(0)

                    ' For example, if Lab_To_XYZ returns X = 30, Y = 40 and Z = 30, the sum is
                    ' 100, so the row gets x = 0.30 and y = 0.40.
                    Eur = Lab_To_XYZ(Red(I)(0), Red(I)(1), Red(I)(2), xn, zn)
                    MyMatrix(I)(1) = Eur(0) / (Eur(0) + Eur(1) + Eur(2))
                    MyMatrix(I)(2) = Eur(1) / (Eur(0) + Eur(1) + Eur(2))
                Next

                ' Brown rows start right after the last Red row. With 9 Red rows, Brown row 0
                ' lands at index 9.
                Length = Red.GetUpperBound(0) + 1
                For II = 0 To Brown.GetUpperBound(0)

                    Eur = Lab_To_XYZ(Brown(II)(0), Brown(II)(1), Brown(II)(2), xn, zn)
                    MyMatrix(II + Length)(1) = Eur(0) / (Eur(0) + Eur(1) + Eur(2))
                    MyMatrix(II + Length)(2) = Eur(1) / (Eur(0) + Eur(1) + Eur(2))
                Next

                ' BrownYellow comes third in storage order, even though the sizing above adds
                ' Yellow before it. The total is the same either way.
                Length = Red.GetUpperBound(0) + 1 + Brown.GetUpperBound(0) + 1
                For III = 0 To BrownYellow.GetUpperBound(0)

                    Eur = Lab_To_XYZ(BrownYellow(III)(0), BrownYellow(III)(1), BrownYellow(III)(2), xn, zn)
                    MyMatrix(III + Length)(1) = Eur(0) / (Eur(0) + Eur(1) + Eur(2))
                    MyMatrix(III + Length)(2) = Eur(1) / (Eur(0) + Eur(1) + Eur(2))
                Next

                ' Yellow starts after Red, Brown and BrownYellow. Its offset must add all three
                ' counts, or it would overwrite BrownYellow rows.
                Length = Red.GetUpperBound(0) + 1 + Brown.GetUpperBound(0) + 1 + BrownYellow.GetUpperBound(0) + 1
                For IIII = 0 To Yellow.GetUpperBound(0)

                    Eur = Lab_To_XYZ(Yellow(IIII)(0), Yellow(IIII)(1), Yellow(IIII)(2), xn, zn)
                    MyMatrix(IIII + Length)(1) = Eur(0) / (Eur(0) + Eur(1) + Eur(2))
                    MyMatrix(IIII + Length)(2) = Eur(1) / (Eur(0) + Eur(1) + Eur(2))
                Next

                Length = Red.GetUpperBound(0) + 1 + Brown.GetUpperBound(0) + 1 + BrownYellow.GetUpperBound(0) + 1
                Length = Length + Yellow.GetUpperBound(0) + 1
                ' GreenYellow is written last, so its final row fills the last index reserved by
                ' the sizing.
                For IIIII = 0 To GreenYellow.GetUpperBound(0)

                    Eur = Lab_To_XYZ(GreenYellow(IIIII)(0), GreenYellow(IIIII)(1), GreenYellow(IIIII)(2), xn, zn)
                    MyMatrix(IIIII + Length)(1) = Eur(0) / (Eur(0) + Eur(1) + Eur(2))
                    MyMatrix(IIIII + Length)(2) = Eur(1) / (Eur(0) + Eur(1) + Eur(2))
                Next
                Length = Red.GetUpperBound(0) + 1 + Brown.GetUpperBound(0) + 1 + BrownYellow.GetUpperBound(0) + 1
                Length = Length + Yellow.GetUpperBound(0) + 1
            Catch ex As Exception
                ' After a failure, the message is logged and the partly filled matrix is still
                ' returned. Rows not reached keep zeros.
                WriteError("Property Get_Ph_Eur_Table, xn = " & xn.ToString(CI) & ", zn = " & zn.ToString(CI), ex)
            End Try
            Return MyMatrix
        End Get
    End Property

    ''' <summary>
    ''' Builds a doubled table. Rows 0 to n-1 come from the selected cell table as stored. Rows n to
    ''' 2n-1 repeat each point with its second and third stored values negated. Column 0 carries the
    ''' table's first column.
    ''' </summary>
    Friend ReadOnly Property [Get_ADMI_Table](ByVal xn As Double, ByVal zn As Double, ByVal Cell As String) As Double()()
        Get
            Dim MyMatrix()(), MyReturn()() As Double
            Dim PT() As Double
            Dim I As Integer

            ' Cell picks one of five tables by exact string match. "0" and any unknown value,
            ' including an empty string, fall back to the 50 table.
            If Cell = "50" Then
                MyMatrix = GetPT50Table()
            ElseIf Cell = "40" Then
                MyMatrix = GetPT40Table()
            ElseIf Cell = "20" Then
                MyMatrix = GetPT20Table()
            ElseIf Cell = "14" Then
                MyMatrix = GetPT14Table()
            ElseIf Cell = "10" Then
                MyMatrix = GetPT10Table()
            ElseIf Cell = "0" Then
                MyMatrix = GetPT50Table()
            Else
                MyMatrix = GetPT50Table()
            End If

            ' An upper bound of 2*UB+1 gives twice the source row count. A source with upper bound
            ' 10 (11 rows) yields rows 0 to 21.
            ReDim MyReturn((MyMatrix.GetUpperBound(0) * 2) + 1)
            ReDim PT(2)
            Try
                For I = 0 To (MyMatrix.GetUpperBound(0) * 2) + 1
                    ReDim MyReturn(I)(2)
                Next
                For I = 0 To MyMatrix.GetUpperBound(0)
                    MyReturn(I)(0) = MyMatrix(I)(0)
                    PT = Lab_To_XYZ(MyMatrix(I)(1), MyMatrix(I)(2), MyMatrix(I)(3), xn, zn)
                    MyReturn(I)(1) = PT(0) / (PT(0) + PT(1) + PT(2))
                    MyReturn(I)(2) = PT(1) / (PT(0) + PT(1) + PT(2))

                    MyReturn(I + MyMatrix.GetUpperBound(0) + 1)(0) = MyMatrix(I)(0)
                    ' Negating the second and third values before the conversion gives the point
                    ' opposite the original in those two components. The first value and column 0
                    ' stay the same.
                    PT = Lab_To_XYZ(MyMatrix(I)(1), (-1 * MyMatrix(I)(2)), (-1 * MyMatrix(I)(3)), xn, zn)
                    MyReturn(I + MyMatrix.GetUpperBound(0) + 1)(1) = PT(0) / (PT(0) + PT(1) + PT(2))
                    MyReturn(I + MyMatrix.GetUpperBound(0) + 1)(2) = PT(1) / (PT(0) + PT(1) + PT(2))
                Next
            Catch ex As Exception
                WriteError("Property GetADMITable, xn = " & xn.ToString(CI) & ", zn = " & zn.ToString(CI) & ", Cell = " & Cell, ex)
            End Try
            Return MyReturn
        End Get
    End Property

    ''' <summary>
    ''' Same cell selection and conversion as Get_ADMI_Table, but it returns one row per source
    ''' point and adds no mirrored half.
    ''' </summary>
    Friend ReadOnly Property [Get_Pt_Table](ByVal xn As Double, ByVal zn As Double, ByVal Cell As String) As Double()()
        Get
            Dim MyMatrix()(), MyReturn()() As Double
            Dim I As Integer
            Dim PT() As Double
            If Cell = "50" Then
                MyMatrix = GetPT50Table()
            ElseIf Cell = "40" Then
                MyMatrix = GetPT40Table()
            ElseIf Cell = "20" Then
                MyMatrix = GetPT20Table()
            ElseIf Cell = "14" Then
                MyMatrix = GetPT14Table()
            ElseIf Cell = "10" Then
                MyMatrix = GetPT10Table()
            ElseIf Cell = "0" Then
                MyMatrix = GetPT50Table()
            Else
                MyMatrix = GetPT50Table()
            End If
            ' The result has exactly as many rows as the chosen source table, each with (label, x,
            ' y).
            ReDim MyReturn(MyMatrix.GetUpperBound(0))
            Try
                For I = 0 To MyMatrix.GetUpperBound(0)
                    ReDim MyReturn(I)(2)
                Next
                ReDim PT(2)
                For I = 0 To MyMatrix.GetUpperBound(0)
                    MyReturn(I)(0) = MyMatrix(I)(0)
                    PT = Lab_To_XYZ(MyMatrix(I)(1), MyMatrix(I)(2), MyMatrix(I)(3), xn, zn)
                    MyReturn(I)(1) = PT(0) / (PT(0) + PT(1) + PT(2))
                    MyReturn(I)(2) = PT(1) / (PT(0) + PT(1) + PT(2))
                Next
            Catch ex As Exception
                WriteError("Property Get_Pt_Table, xn = " & xn.ToString(CI) & ", zn = " & zn.ToString(CI) & ", Cell = " & Cell, ex)
            End Try
            Return MyReturn
        End Get
    End Property

    ''' <summary>
    ''' Each read calls Initialize_Gardner again, so the table is rebuilt from its initializer every
    ''' time and no earlier copy is reused.
    ''' </summary>
    Friend ReadOnly Property [Get_Gardner_Table]() As Double()()
        Get
            Dim I As Integer
            Initialize_Gardner()
            ' The property name serves as the return variable. Its rows are sized to match Gardner
            ' before the copy loop runs.
            ReDim Get_Gardner_Table(Gardner.GetUpperBound(0))

            For I = 0 To Gardner.GetUpperBound(0)
                ReDim Get_Gardner_Table(I)(2)
            Next

            Try

                For I = 0 To Gardner.GetUpperBound(0)
                    ' Column 0 is the 1-based row number: row 0 gets 1 and row 17 gets 18. The
                    ' stored two values follow unchanged.
                    Get_Gardner_Table(I)(0) = I + 1
                    Get_Gardner_Table(I)(1) = Gardner(I)(0)
                    Get_Gardner_Table(I)(2) = Gardner(I)(1)
                Next

            Catch ex As Exception
                WriteError("Property Get_Gardner_Table", ex)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Iodine table for the chromaticity diagram: rows of iodine number, x, y.
    ''' </summary>
    Friend Function Iodine(ByVal xn As Double, ByVal zn As Double, ByVal Cell As String) As Double()()
            Dim I As Integer
            Dim MyIOD(), MyMatrix()(), Get_Iod_Table()() As Double
            MyMatrix = Nothing
            ' Unlike the Pt and ADMI tables, an unmatched Cell value here falls back to the 10
            ' table, not the 50 table.
            Select Case Cell
                Case "10" : MyMatrix = GetIod10Table()
                Case "14" : MyMatrix = GetIod14Table()
                Case "20" : MyMatrix = GetIod20Table()
                Case "40" : MyMatrix = GetIod40Table()
                Case "50" : MyMatrix = GetIod50Table()
                Case Else : MyMatrix = GetIod10Table()
            End Select
            ' The output has one row per source row, and each row is allocated before filling for
            ' the same jagged-array reason as the other builders.
            ReDim Get_Iod_Table(MyMatrix.GetUpperBound(0))

            For I = 0 To MyMatrix.GetUpperBound(0)

                ReDim Get_Iod_Table(I)(2)
            Next

            Try
                ReDim MyIOD(2)
                For I = 0 To MyMatrix.GetUpperBound(0)
                    Get_Iod_Table(I)(0) = MyMatrix(I)(0)
                    ' The stored first column goes to column 0 unchanged. The next three values
                    ' are converted and reduced to x and y in the same way as the other tables.
                    MyIOD = Lab_To_XYZ(MyMatrix(I)(1), MyMatrix(I)(2), MyMatrix(I)(3), xn, zn)
                    Get_Iod_Table(I)(1) = MyIOD(0) / (MyIOD(0) + MyIOD(1) + MyIOD(2))
                    Get_Iod_Table(I)(2) = MyIOD(1) / (MyIOD(0) + MyIOD(1) + MyIOD(2))
                Next

            Catch ex As Exception
                WriteError("Function Iodine, xn = " & xn.ToString(CI) & ", zn = " & zn.ToString(CI) & ", Cell = " & Cell, ex)
            End Try
            Return Get_Iod_Table
    End Function

    ''' <summary>
    ''' Shared and fixed: a new four-row array on each read, so callers may change it without
    ''' affecting later reads. Columns are label, x and y.
    ''' </summary>
    Friend Shared ReadOnly Property Get_Saybolt_Table() As Double()()
        Get
            Get_Saybolt_Table = New Double(3)() {}
            Get_Saybolt_Table(0) = New Double() {30, 0.311, 0.315} ' hm = 30 ; x; y 
            Get_Saybolt_Table(1) = New Double() {25, 0.315, 0.324} ' hm = 25 ; x; y 
            Get_Saybolt_Table(2) = New Double() {12, 0.334, 0.352} ' hm = 12 ; x; y
            Get_Saybolt_Table(3) = New Double() {-11, 0.371, 0.406} ' hm = -11 ; x; y
        End Get
    End Property

    ''' <summary>
    ''' Reports IsOriginalSaybolt. It reads True for a live object and False after CleanUp.
    ''' </summary>
    Friend ReadOnly Property Is_Original_Saybolt() As Boolean
        Get
            Return IsOriginalSaybolt
        End Get
    End Property

    ''' <summary>
    ''' Shared fixed table in the same label, x, y layout as Get_Saybolt_Table, rebuilt on each
    ''' read.
    ''' </summary>
    Friend Shared ReadOnly Property Get_ASTM_Table() As Double()()
        Get
            Get_ASTM_Table = New Double(3)() {}
            Get_ASTM_Table(0) = New Double(2) {0.0, 0.311, 0.315}
            Get_ASTM_Table(1) = New Double(2) {1.0, 0.423, 0.459}
            Get_ASTM_Table(2) = New Double(2) {3.0, 0.567, 0.415}
            Get_ASTM_Table(3) = New Double(2) {5.0, 0.655, 0.345}
        End Get
    End Property

#End Region

#End Region

#Region "Utilities"
    ''' <summary>
    ''' Disposes the data objects and drops every array and reference, so the object cannot build
    ''' tables after it runs. WriteError also has no parent left to report to.
    ''' </summary>
    Private Sub CleanUp()
        Try


            ' The row reference is cleared before its table and data set are disposed, so no field
            ' points into a disposed table.
            rowColor = Nothing
            If dtColor IsNot Nothing Then
                dtColor.Dispose()
                dtColor = Nothing
            End If

            If dsColor IsNot Nothing Then
                dsColor.Dispose()
                dsColor = Nothing
            End If

            MBrad = Nothing
            MKries = Nothing
            InvMA = Nothing
            CalibrationPoint = Nothing
            MA = Nothing
            XYZ = Nothing
            Gardner = Nothing
            USP = Nothing
            Red = Nothing
            Brown = Nothing
            BrownYellow = Nothing
            Yellow = Nothing
            GreenYellow = Nothing
            CalibrationPoint = Nothing
            MBrad = Nothing
            MKries = Nothing
            InvMA = Nothing
            MA = Nothing
            XYZ = Nothing
            Gardner = Nothing
            USP = Nothing
            Red = Nothing
            Brown = Nothing
            BrownYellow = Nothing
            Yellow = Nothing
            GreenYellow = Nothing
            MyParent = Nothing
            OldMatrix = 0
            IsOriginalSaybolt = False
            ColorType = 0
            MyOpener = Nothing
            CI = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs CleanUp only when disposing is True and the object is not yet disposed. Because
    ''' disposed is set to True whether or not CleanUp ran, any later call does nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    CleanUp()
                    Me.disposed = True
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The public entry point for IDisposable. It always passes True, so CleanUp runs on the first
    ''' call.
    ''' </summary>
    Friend Overloads Sub Dispose() _
     Implements IDisposable.Dispose
        Try
            Dispose(True)
            ' Tells the garbage collector that no finalization is needed once cleanup has happened
            ' here.
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the class name and the caller text to the full exception text, then forwards the
    ''' result to the parent form. If MyParent is Nothing, the resulting exception is swallowed and
    ''' the message is lost.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As System.Exception)
        Try
            Dim MSG As String = "Class clsColor, " & Caller & ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(MSG, e)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Allocates the data set and the two 3x3 matrices. Tables are not loaded until SetMyParent is
    ''' assigned.
    ''' </summary>
    Friend Sub New()
        Try
            dsColor = New DataSet
            dsColor.Locale = CI
            Initialize_Arrays()
        Catch ex As Exception
            ' MyParent is always Nothing at this point, so WriteError could not deliver the error.
            ' The exception text goes to the clipboard instead.
            Clipboard.SetText(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Assigning this property does more than store the form: it also loads the Gardner, USP and
    ''' Ph. Eur. data.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            ' The parent is stored before the initializers run, so WriteError has a form to report
            ' to if they fail.
            MyParent = value
            Initialize_Gardner()
            Initialize_USP()
            Initialize_PhEur()
        End Set
    End Property

    ''' <summary>
    ''' Creates MBrad and MKries as three rows of three zeroed doubles, so the conversion loaders
    ''' can assign any element without a null row.
    ''' </summary>
    Private Sub Initialize_Arrays()
        Try

            ReDim MBrad(2)
            ReDim MKries(2)
            For i As Integer = 0 To 2
                ReDim MBrad(i)(2)
                ReDim MKries(i)(2)
            Next
            MBrad.Initialize()
            MKries.Initialize()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads the A-to-C pair into MBrad and MKries. Like every loader below, it writes all nine
    ''' entries of both matrices, so no values from an earlier pair remain.
    ''' </summary>
    Private Sub A_To_C()
        'Cat XVII, Bradford - Stockman 2EO 
        MBrad(0)(0) = 0.853036
        MBrad(1)(0) = -0.123884
        MBrad(2)(0) = 0.091195
        MBrad(0)(1) = -0.113032
        MBrad(1)(1) = 1.085373
        MBrad(2)(1) = -0.155374
        MBrad(0)(2) = 0.440458
        MBrad(1)(2) = 0.142587
        MBrad(2)(2) = 3.47778

        '   'Kries 2EO 
        MKries(0)(0) = 0.941839
        MKries(1)(0) = -0.024699
        ' In every shown loader, MKries entries (2)(0) and (2)(1) are zero and only (2)(2) is
        ' non-zero in that row.
        MKries(2)(0) = 0.0
        MKries(0)(1) = -0.224854
        MKries(1)(1) = 1.025358
        MKries(2)(1) = 0.0
        MKries(0)(2) = 0.480676
        MKries(1)(2) = 0.004974
        MKries(2)(2) = 3.322435

    End Sub

    ''' <summary>
    ''' Loads the A-to-D50 pair, replacing whatever pair was loaded before.
    ''' </summary>
    Private Sub A_To_D50()
        'Cat XVIII, Bradford - Stockman 3EO 
        MBrad(0)(0) = 0.878034
        MBrad(1)(0) = -0.111621
        MBrad(2)(0) = 0.050313
        MBrad(0)(1) = -0.091487
        MBrad(1)(1) = 1.092265
        MBrad(2)(1) = -0.083964
        MBrad(0)(2) = 0.25707
        MBrad(1)(2) = 0.085312
        MBrad(2)(2) = 2.40222

        'Kries 3EO 
        MKries(0)(0) = 0.953214
        MKries(1)(0) = -0.019868
        MKries(2)(0) = 0.0
        MKries(0)(1) = -0.180875
        MKries(1)(1) = 1.020397
        MKries(2)(1) = 0.0
        MKries(0)(2) = 0.276267
        MKries(1)(2) = 0.004004
        MKries(2)(2) = 2.321454

    End Sub

    ''' <summary>
    ''' Loads the A-to-D55 pair into both shared matrices.
    ''' </summary>
    Private Sub A_To_D55()
        'Cat XVIXX, Bradford - Stockman 4EO 
        MBrad(0)(0) = 0.864256
        MBrad(1)(0) = -0.122489
        MBrad(2)(0) = 0.061011
        MBrad(0)(1) = -0.102279
        MBrad(1)(1) = 1.098455
        MBrad(2)(1) = -0.10234
        MBrad(0)(2) = 0.30755
        MBrad(1)(2) = 0.101476
        MBrad(2)(2) = 2.689914

        'Kries 4EO 
        MKries(0)(0) = 0.947636
        MKries(1)(0) = -0.022237
        MKries(2)(0) = 0.0
        MKries(0)(1) = -0.20244
        MKries(1)(1) = 1.022829
        MKries(2)(1) = 0.0
        MKries(0)(2) = 0.331718
        MKries(1)(2) = 0.004481
        MKries(2)(2) = 2.590505

    End Sub

    ''' <summary>
    ''' Loads the A-to-D65 pair into both shared matrices.
    ''' </summary>
    Private Sub A_To_D65()
        'Cat XX, Bradford - Stockman 5EO 
        MBrad(0)(0) = 0.844763
        MBrad(1)(0) = -0.136524
        MBrad(2)(0) = 0.080011
        MBrad(0)(1) = -0.117903
        MBrad(1)(1) = 1.103952
        MBrad(2)(1) = -0.13519
        MBrad(0)(2) = 0.39549
        MBrad(1)(2) = 0.129376
        MBrad(2)(2) = 3.196569

        'Kries 5EO 
        MKries(0)(0) = 0.939518
        MKries(1)(0) = -0.025685
        MKries(2)(0) = 0.0
        MKries(0)(1) = -0.233826
        MKries(1)(1) = 1.026369
        MKries(2)(1) = 0.0
        MKries(0)(2) = 0.428852
        MKries(1)(2) = 0.005174
        MKries(2)(2) = 3.063452

    End Sub

    ''' <summary>
    ''' Loads the A-to-D75 pair into both shared matrices.
    ''' </summary>
    Private Sub A_To_D75()

        'Cat XXI, Bradford - Stockman 6EO 
        MBrad(0)(0) = 0.830991
        MBrad(1)(0) = -0.14571
        MBrad(2)(0) = 0.095536
        MBrad(0)(1) = -0.129133
        MBrad(1)(1) = 1.106062
        MBrad(2)(1) = -0.162123
        MBrad(0)(2) = 0.466601
        MBrad(1)(2) = 0.151821
        MBrad(2)(2) = 3.608682

        'Kries 6EO 
        MKries(0)(0) = 0.93366
        MKries(1)(0) = -0.028172
        MKries(2)(0) = 0.0
        MKries(0)(1) = -0.256474
        MKries(1)(1) = 1.028923
        MKries(2)(1) = 0.0
        MKries(0)(2) = 0.507632
        MKries(1)(2) = 0.005674
        MKries(2)(2) = 3.447762

    End Sub

    ''' <summary>
    ''' Loads the A-to-E pair into both shared matrices.
    ''' </summary>
    Private Sub A_To_E()
        'Cat XXII, Bradford - Stockman 7EO 
        MBrad(0)(0) = 0.881682
        MBrad(1)(0) = -0.10056
        MBrad(2)(0) = 0.071051
        MBrad(0)(1) = -0.090783
        MBrad(1)(1) = 1.070733
        MBrad(2)(1) = -0.120888
        MBrad(0)(2) = 0.344476
        MBrad(1)(2) = 0.111711
        MBrad(2)(2) = 2.933736

        'Kries 7EO 
        MKries(0)(0) = 0.953314
        MKries(1)(0) = -0.019826
        MKries(2)(0) = 0.0
        MKries(0)(1) = -0.180491
        MKries(1)(1) = 1.020355
        MKries(2)(1) = 0.0
        MKries(0)(2) = 0.375531
        MKries(1)(2) = 0.003993
        MKries(2)(2) = 2.813168

    End Sub

    ''' <summary>
    ''' Loads the C-to-A pair. Its MBrad entry (2)(2) is below 1, whereas the A-to-C set has 3.47778
    ''' there.
    ''' </summary>
    Private Sub C_To_A()
        'Cat X, Bradford - Stockman 2OE
        MBrad(0)(0) = 1.203987
        MBrad(1)(0) = 0.140744
        MBrad(2)(0) = -0.025283
        MBrad(0)(1) = 0.102952
        MBrad(1)(1) = 0.928
        MBrad(2)(1) = 0.03876
        MBrad(0)(2) = -0.156705
        MBrad(1)(2) = -0.055873
        MBrad(2)(2) = 0.289153

        'Kries 2OE
        MKries(0)(0) = 1.067896
        MKries(1)(0) = 0.025724
        MKries(2)(0) = 0.0
        MKries(0)(1) = 0.234191
        MKries(1)(1) = 0.980909
        MKries(2)(1) = 0.0
        MKries(0)(2) = -0.154849
        MKries(1)(2) = -0.00519
        MKries(2)(2) = 0.300982

    End Sub

    ''' <summary>
    ''' Loads the C-to-D50 pair into both shared matrices.
    ''' </summary>
    Private Sub C_To_D50()

        ' Cat XII, Bradford - Stockman 3OE
        MBrad(0)(0) = 1.037765
        MBrad(1)(0) = 0.017182
        MBrad(2)(0) = -0.011978
        MBrad(0)(1) = 0.01546
        MBrad(1)(1) = 1.005438
        MBrad(2)(1) = 0.020371
        MBrad(0)(2) = -0.058148
        MBrad(1)(2) = -0.018868
        MBrad(2)(2) = 0.691416

        'Kries 3OE
        MKries(0)(0) = 1.013279
        MKries(1)(0) = 0.005031
        MKries(2)(0) = 0.0
        MKries(0)(1) = 0.045808
        MKries(1)(1) = 0.996264
        MKries(2)(1) = 0.0
        MKries(0)(2) = -0.063514
        MKries(1)(2) = -0.001014
        MKries(2)(2) = 0.698718

    End Sub

    ''' <summary>
    ''' Loads the C-to-D55 pair into both shared matrices.
    ''' </summary>
    Private Sub C_To_D55()

        'Cat XIII Bradford - Stockman 4OE
        MBrad(0)(0) = 1.018382
        MBrad(1)(0) = 0.00456
        MBrad(2)(0) = -0.008957
        MBrad(0)(1) = 0.005982
        MBrad(1)(1) = 1.010689
        MBrad(2)(1) = 0.01557
        MBrad(0)(2) = -0.040789
        MBrad(1)(2) = -0.012837
        MBrad(2)(2) = 0.773954

        'Kries 4OE
        MKries(0)(0) = 1.006768
        MKries(1)(0) = 0.002564
        MKries(2)(0) = 0.0
        MKries(0)(1) = 0.023348
        MKries(1)(1) = 0.998095
        MKries(2)(1) = 0.0
        MKries(0)(2) = -0.045848
        MKries(1)(2) = -0.000516
        MKries(2)(2) = 0.779698

    End Sub

    ''' <summary>
    ''' Loads the C-to-D65 pair. Its entries stay close to 1 on the (0)(0) and (1)(1) positions.
    ''' </summary>
    Private Sub C_To_D65()

        'Cat XIV Bradford - Stockman 5OE
        MBrad(0)(0) = 0.99049
        MBrad(1)(0) = -0.012269
        MBrad(2)(0) = -0.003515
        MBrad(0)(1) = -0.007115
        MBrad(1)(1) = 1.015427
        MBrad(2)(1) = 0.006679
        MBrad(0)(2) = -0.011434
        MBrad(1)(2) = -0.002878
        MBrad(2)(2) = 0.919313

        'Kries 5OE
        MKries(0)(0) = 0.997291
        MKries(1)(0) = -0.001026
        MKries(2)(0) = 0.0
        MKries(0)(1) = -0.00934
        MKries(1)(1) = 1.00076
        MKries(2)(1) = 0.0
        MKries(0)(2) = -0.015193
        MKries(1)(2) = 0.000208
        MKries(2)(2) = 0.922047

    End Sub

    ''' <summary>
    ''' Loads the C-to-D75 pair into both shared matrices.
    ''' </summary>
    Private Sub C_To_D75()

        ' Cat XV Bradford -Stockman 6OE
        MBrad(0)(0) = 0.970531
        MBrad(1)(0) = -0.023599
        MBrad(2)(0) = 0.000967
        MBrad(0)(1) = -0.016198
        MBrad(1)(1) = 1.017309
        MBrad(2)(1) = -0.000743
        MBrad(0)(2) = 0.011914
        MBrad(1)(2) = 0.004934
        MBrad(2)(2) = 1.037548

        ' Kries 6OE
        MKries(0)(0) = 0.990453
        MKries(1)(0) = -0.003617
        MKries(2)(0) = 0.0
        MKries(0)(1) = -0.032927
        MKries(1)(1) = 1.002683
        MKries(2)(1) = 0.0
        MKries(0)(2) = 0.009543
        MKries(1)(2) = 0.00073
        MKries(2)(2) = 1.037718

    End Sub

    ''' <summary>
    ''' Loads the C-to-E pair into both shared matrices.
    ''' </summary>
    Private Sub C_To_E()

        'Cat XVI,   Bradford - Stockman 7OE
        MBrad(0)(0) = 1.040046
        MBrad(1)(0) = 0.026802
        MBrad(2)(0) = -0.005645
        MBrad(0)(1) = 0.019876
        MBrad(1)(1) = 0.987617
        MBrad(2)(1) = 0.008842
        MBrad(0)(2) = -0.033485
        MBrad(1)(2) = -0.011765
        MBrad(2)(2) = 0.843919

        'Kries 7OE
        MKries(0)(0) = 1.013396
        MKries(1)(0) = 0.005075
        MKries(2)(0) = 0.0
        MKries(0)(1) = 0.046208
        MKries(1)(1) = 0.996233
        MKries(2)(1) = 0.0
        MKries(0)(2) = -0.033655
        MKries(1)(2) = -0.001024
        MKries(2)(2) = 0.846716

    End Sub

    ''' <summary>
    ''' Loads the D65-to-A pair into both shared matrices.
    ''' </summary>
    Private Sub D65_To_A()

        'Cat IX Bradford - Stockman 2EO
        MBrad(0)(0) = 1.216371
        MBrad(1)(0) = 0.153235
        MBrad(2)(0) = -0.023966
        MBrad(0)(1) = 0.110931
        MBrad(1)(1) = 0.915343
        MBrad(2)(1) = 0.035935
        MBrad(0)(2) = -0.154983
        MBrad(1)(2) = -0.056006
        MBrad(2)(2) = 0.314346

        'Kries 2EO
        MKries(0)(0) = 1.071049
        MKries(1)(0) = 0.026803
        MKries(2)(0) = 0.0
        MKries(0)(1) = 0.244014
        MKries(1)(1) = 0.980413
        MKries(2)(1) = 0.0
        MKries(0)(2) = -0.150348
        MKries(1)(2) = -0.005408
        MKries(2)(2) = 0.326427

    End Sub

    ''' <summary>
    ''' Loads the D65-to-C pair into both shared matrices.
    ''' </summary>
    Private Sub D65_To_C()

        'Cat XI,  Bradford - Stockman 3EO 
        MBrad(0)(0) = 1.009732
        MBrad(1)(0) = 0.012211
        MBrad(2)(0) = 0.003772
        MBrad(0)(1) = 0.006993
        MBrad(1)(1) = 0.984871
        MBrad(2)(1) = -0.007129
        MBrad(0)(2) = 0.012581
        MBrad(1)(2) = 0.003235
        MBrad(2)(2) = 1.087795

        'Kries 3EO 
        MKries(0)(0) = 1.002728
        MKries(1)(0) = 0.001028
        MKries(2)(0) = 0.0
        MKries(0)(1) = 0.009367
        MKries(1)(1) = 0.999248
        MKries(2)(1) = 0.0
        MKries(0)(2) = 0.016519
        MKries(1)(2) = -0.000208
        MKries(2)(2) = 1.084536

    End Sub

#End Region

End Class
