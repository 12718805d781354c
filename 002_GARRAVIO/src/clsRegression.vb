' Fits a polynomial of degree one to four through (x, y) pairs by least squares and derives
' quality figures, outlier flags and, for the straight line, decision, detection and determination
' limits. Callers set Values, optionally Used_Values, Force_Zero or Null_Is_Member, Significance
' and Fixed_Grad, and then Regression; whichever of Values and Regression is set second starts
' Berechnen. Berechnen accumulates power sums over the used rows and solves the normal equations
' by Cramer's rule in Linear, Quadratisch, Kubisch or VierterGrad. It then runs Calc_Variance and,
' for degree one, the limit functions, and copies the results into the Statistic structure. Every
' step shares the class fields as working state; results are read back through the read-only
' properties, and failures show up in Status, Error_Description, message boxes and the parent
' form's error log.
Imports System.Globalization


''' <summary>
''' All intermediate sums live in fields, so an instance serves one calculation at a time, and each
''' Berechnen overwrites every result of the previous one.
''' </summary>
Friend Class clsRegression
    Implements IDisposable


    Private disposed As Boolean = False
    ''' <summary>
    ''' Owning form: it supplies the message-box title text through its _lang object and receives
    ''' error reports in WriteError, so it has to be assigned through SetMyParent before any
    ''' calculation that can fail or show a message.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' Values 1 to 4 match the Grad numbers that the Regression setter accepts and Berechnen
    ''' dispatches on; the class itself works with plain Integers.
    ''' </summary>
    Friend Enum RegressionTyp

        Linear = 1
        Quadratic
        Cubic
        Grade4

    End Enum

    ''' <summary>
    ''' Snapshot of one calculation, filled at the end of Berechnen. Because it is a structure,
    ''' Statistic_Parameters hands out a copy, and a later calculation does not change a copy a
    ''' caller already holds.
    ''' </summary>
    Public Structure Statistic_Values


        ''' <summary>
        ''' Receives ZTeiler: the count of used rows, plus one when Force_Zero is on.
        ''' </summary>
        Friend N As Integer
        Friend Summe_X As Double
        Friend Summe_X2 As Double
        Friend Summe_X3 As Double
        Friend Summe_X4 As Double
        Friend Summe_X5 As Double
        Friend Summe_X6 As Double
        Friend Summe_X7 As Double
        Friend Summe_X8 As Double
        Friend Summe_X9 As Double
        Friend Summe_Y As Double
        Friend Summe_XY As Double
        Friend Summe_XY2 As Double
        Friend Summe_XY3 As Double
        Friend Summe_XY4 As Double
        Friend Summe_XY5 As Double
        Friend Mean_X As Double
        Friend Mean_Y As Double
        ''' <summary>
        ''' Standard deviations of intercept and slope, taken from SF0b and SF1b under Force_Zero
        ''' and from SF0a and SF1a otherwise.
        ''' </summary>
        Friend SF0 As Double
        Friend SF1 As Double
        ''' <summary>
        ''' VerfSt·100/Xquer, or 1 when EM or Xquer is zero.
        ''' </summary>
        Friend VerVarKo As Double
        Friend VerStd As Double
        ''' <summary>
        ''' Holds the last t that was read: for degree one this is the one-sided value from
        ''' GetCriticalY_Value.
        ''' </summary>
        Friend T_Value As Double
        ''' <summary>
        ''' All three limits are -99 when the linear slope B is zero.
        ''' </summary>
        Friend DecisionLimit As Double
        Friend DetectionLimit As Double
        Friend DeterminationLimit As Double
        Friend CriticalY_Value As Double   'maximal erlaubte Abweichung zwischen m-Wert (y) und Regressionsgerade (x) ; ist der Abstand zwischen einem y-Wert unsd der Regressionsgerade kleiner dann t*Sf, dann ist der y-Wert Nachweisend
                                            ' CriticalY_Value(m) = a1*x+a0+Sf*t   ;  dadurch gibt es inder Regressionsgraphik eine obere und eine untere "Grenzkurve" 


    End Structure

    ''' <summary>
    ''' Numbered one below Grad. 0 enables the linear failure message, 1 the quadratic, 2 the cubic
    ''' and 3 the fourth-degree message and the Calc_Variance fallbacks; any other value keeps them
    ''' all silent.
    ''' </summary>
    Friend WriteOnly Property Fixed_Grad() As Integer
        Set(ByVal value As Integer)
            FixedGrad = value
        End Set
    End Property
    ''' <summary>
    ''' Mean of y over the used rows, divided by ZTeiler. Under Force_Zero the extra count pulls it
    ''' toward zero: y = 2, 4, 6 give 4 normally and 12/4 = 3 when forced.
    ''' </summary>
    Friend ReadOnly Property Y_quer() As Double
        Get
            Return Yquer
        End Get
    End Property
    ''' <summary>
    ''' When True, the degree-specific failure messages and the system sound are skipped even if
    ''' Fixed_Grad matches; the message boxes in Calc_Variance do not check this flag.
    ''' </summary>
    Friend Property Suppress_Info() As Boolean
        Get
            Return SuppressInfo
        End Get
        Set(ByVal Value As Boolean)
            SuppressInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Invariant culture for number-to-text in messages, so the decimal separator is always a point
    ''' regardless of the user's locale.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' Each flag records that one of the two triggering setters has run. Berechnen clears
    ''' RegressionIsSet at its end, so assigning Values alone does not recalculate until Regression
    ''' is set again.
    ''' </summary>
    Private ArrayIsSet As Boolean = False
    Private RegressionIsSet As Boolean = False
    ''' <summary>
    ''' Force_Zero flag: the fit goes through the origin, A is fixed at 0, and ZTeiler gains one
    ''' count for the origin point, which adds nothing to any power sum.
    ''' </summary>
    Private NullErzwingen As Boolean = False
    Private MitNull As Boolean = False

    ''' <summary>
    ''' Polynomial degree 1 to 4, chosen through Regression.
    ''' </summary>
    Private Grad As Integer = 0
    ''' <summary>
    ''' A field rather than a local: Berechnen, FillUsed and Calc_Variance all use it as their loop
    ''' counter.
    ''' </summary>
    Private Zähler As Integer = 0
    ''' <summary>
    ''' Index Grad − 1 receives 1 − residual/total sum of squares. The other entries keep whatever
    ''' earlier calculations stored there, since ClearVariables does not reset them.
    ''' </summary>
    Private Korrelation(3) As Double
    ''' <summary>
    ''' Jagged array of rows, each holding x at index 0 and y at index 1.
    ''' </summary>
    Private Werte()() As Double = Nothing
    ''' <summary>
    ''' Row mask parallel to Werte; only rows marked True enter the sums, the residuals and the
    ''' outlier tests.
    ''' </summary>
    Private UsedY() As Boolean = Nothing
    ''' <summary>
    ''' Sized like UsedY by ClearAusreißer before each outlier test.
    ''' </summary>
    Private IsAusreißer() As Boolean = Nothing
    ''' <summary>
    ''' Threshold table of 36 rows by 3 columns, rebuilt by InitAusreißer on each test. The row is
    ''' the number of rows minus 5, and the column follows Signifikanz.
    ''' </summary>
    Private Ausr()() As Double = Nothing
    Private Statistic As Statistic_Values
    Private Varianz As Double = 0
    ''' <summary>
    ''' Coefficients of f(x) = E·x⁴ + D·x³ + C·x² + B·x + A. Each fit zeroes the coefficients above
    ''' its own degree, so Calc_Variance can always evaluate the full quartic.
    ''' </summary>
    Private A As Double = 0
    Private B As Double = 0
    Private C As Double = 0
    Private E As Double
    Private D As Double = 0
    ''' <summary>
    ''' Cramer's rule determinants. Determinante0 is the system determinant, and the later ones
    ''' replace one row by the right-hand side; they give A, B, C, D, E in order, or B onward when A
    ''' is fixed at 0.
    ''' </summary>
    Private Determinante0 As Double = 0
    Private Determinante1 As Double = 0
    Private Determinante2 As Double = 0
    Private Determinante3 As Double = 0
    Private Determinante4 As Double = 0
    Private Determinante5 As Double = 0
    Private Xquer As Double = 0
    Private Yquer As Double = 0
    ''' <summary>
    ''' Power sums over the used rows: XXk is Σx^k, YY is Σy, YY2 is Σy², and XYk is Σy·x^k, with XY
    ''' alone being Σxy.
    ''' </summary>
    Private XX As Double = 0
    Private XX2 As Double = 0
    Private XX3 As Double = 0
    Private XX4 As Double = 0
    Private XX5 As Double = 0
    Private XX6 As Double = 0
    Private XX7 As Double = 0
    Private XX8 As Double = 0
    Private YY As Double = 0
    Private YY2 As Double = 0
    Private XY As Double = 0
    Private XY2 As Double = 0
    Private XY3 As Double = 0
    Private XY4 As Double = 0
    Private XY5 As Double = 0
    ''' <summary>
    ''' Residual standard deviation from Calc_Variance, with divisor ZTeiler − (Grad + 1).
    ''' </summary>
    Private Sy1 As Double = 0
    Private SF0a As Double = 0
    Private SF1a As Double = 0
    Private SF0b As Double = 0
    Private SF1b As Double = 0
    ''' <summary>
    ''' Slope of the fitted curve at Xquer; it is the denominator of VerfSt.
    ''' </summary>
    Private EM As Double = 0

    Private T_Wert As Double
    Private Bestimmungsgrenze As Double = 0
    Private Nachweisgrenze As Double = 0
    Private Erfassungsgrenze As Double = 0
    ''' <summary>
    ''' Default 0.05. It is compared by exact equality against 0.1, 0.05, 0.01, 0.005 and 0.001 when
    ''' table columns and polynomials are chosen.
    ''' </summary>
    Private Signifikanz As Double = 0.05
    Private VerfSt As Double = 0
    Private VerfVarKo As Double = 0
    Private SigmaXY As Double = 0
    Private SigmaY As Double = 0
    Private SigmaX As Double = 0
    ''' <summary>
    ''' True only between an assignment to Used_Values and the next Berechnen; while it is False,
    ''' FillUsed marks every row as used.
    ''' </summary>
    Private UsedIsSet As Boolean = False
    Private Fehlerbeschreibung As String = String.Empty
    ''' <summary>
    ''' Each helper writes this on success and on failure alike, so the value reported reflects the
    ''' last step that ran.
    ''' </summary>
    Private Status2 As String = String.Empty
    Private strFormel As String = String.Empty
    Private Meldung As String = String.Empty
    ''' <summary>
    ''' Divisor N: the count of used rows, plus one under Force_Zero.
    ''' </summary>
    Private ZTeiler As Integer = 0

    ''' <summary>
    ''' Centred sums: QX = Σx² − (Σx)²/N, QY likewise for y, QXY = Σxy − ΣxΣy/N, QX3 = Σx³ − ΣxΣx²/N
    ''' and QX4 = Σx⁴ − (Σx²)²/N.
    ''' </summary>
    Private QX As Double = 0
    Private QY As Double = 0
    Private QXY As Double = 0
    Private QX4 As Double = 0
    Private QX3 As Double = 0
    Private FixedGrad As Integer = 0
    ''' <summary>
    ''' 26 rows by 5 columns, filled once by Set_t_values; Get_T_Value reads row F − 5.
    ''' </summary>
    Private t_values()() As Double
    Private SuppressInfo As Boolean = False


    ''' <summary>
    ''' One flag per UsedY entry; only used rows can be flagged. Below 6 or above 40 rows no test
    ''' runs and every flag is False.
    ''' </summary>
    Friend ReadOnly Property Get_Outliers() As Boolean()
        Get
            Return IsAusreißer
        End Get
    End Property
    Friend ReadOnly Property X_quer() As Double
        Get
            Return Xquer
        End Get
    End Property
    Friend ReadOnly Property Quadrat_Summe_X() As Double
        Get
            Return XX2
        End Get
    End Property
    Friend ReadOnly Property Abweichungs_Summe_XY() As Double
        Get
            Return QXY
        End Get
    End Property
    Friend ReadOnly Property Abweichungs_Summe_X() As Double
        Get
            Return QX
        End Get
    End Property
    Friend ReadOnly Property Abweichungs_Summe_X3() As Double
        Get
            Return QX3
        End Get
    End Property
    Friend ReadOnly Property Abweichungs_Summe_X4() As Double
        Get
            Return QX4
        End Get
    End Property
    Friend ReadOnly Property Abweichungs_Summe_Y() As Double
        Get
            Return QY
        End Get
    End Property
    Friend ReadOnly Property Rest_Standard_Abweichung() As Double
        Get
            Return Sy1
        End Get
    End Property
    Friend ReadOnly Property Verfahrens_Variations_Koeffizient() As Double
        Get
            Return VerfVarKo
        End Get
    End Property
    Friend ReadOnly Property Verfahrens_Standard_Abweichung() As Double
        Get
            Return VerfSt
        End Get
    End Property
    ''' <summary>
    ''' Only the linear fit reports an intercept deviation; the empty Case 2 to 4 branches fall
    ''' through to the final Return 0.
    ''' </summary>
    Friend ReadOnly Property Standard_Abweichung_X0() As Double
        Get
            Select Case Grad
                Case 1
                    If NullErzwingen Then
                        Return SF0b
                    Else
                        Return SF0a
                    End If
                Case 2
                Case 3
                Case 4
            End Select
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 for any degree other than 1.
    ''' </summary>
    Friend ReadOnly Property Standard_Abweichung_X1() As Double
        Get
            Select Case Grad
                Case 1
                    If NullErzwingen Then
                        Return SF1b
                    Else
                        Return SF1a
                    End If
                Case 2
                Case 3
                Case 4
            End Select
            Return 0
        End Get
    End Property
    Friend ReadOnly Property Statistic_Parameters() As Statistic_Values
        Get
            Return Statistic
        End Get
    End Property

    Friend ReadOnly Property Error_Description() As String
        Get
            Return Fehlerbeschreibung
        End Get
    End Property
    Friend ReadOnly Property T() As Double
        Get
            Return T_Wert
        End Get
    End Property
    Friend ReadOnly Property Determination_Limit() As Double
        Get
            Return Bestimmungsgrenze
        End Get
    End Property
    Friend ReadOnly Property Decision_Limit() As Double
        Get
            Return Nachweisgrenze
        End Get
    End Property
    Friend ReadOnly Property Detection_Limit() As Double
        Get
            Return Erfassungsgrenze
        End Get
    End Property
    Friend ReadOnly Property Used_Formula() As String
        Get
            Return strFormel
        End Get
    End Property
    Friend ReadOnly Property Status() As String
        Get
            Return Status2
        End Get
    End Property
    ''' <summary>
    ''' Returns the field's own four-element array, not a copy, so a later calculation changes what
    ''' the caller holds; the current fit is at index Grad − 1.
    ''' </summary>
    Friend ReadOnly Property Correlation_Coefficient() As Double()
        Get
            Return Korrelation
        End Get
    End Property
    Friend ReadOnly Property Variance() As Double
        Get
            Return Varianz
        End Get
    End Property
    Friend ReadOnly Property Sigma_XY() As Double
        Get
            Return SigmaXY
        End Get
    End Property
    Friend ReadOnly Property Sigma_X() As Double
        Get
            Return SigmaX
        End Get
    End Property
    Friend ReadOnly Property Sigma_Y() As Double
        Get
            Return SigmaY
        End Get
    End Property
    ''' <summary>
    ''' F0 to F4 map to A, B, C, D and E, the coefficients of x⁰ to x⁴.
    ''' </summary>
    Friend ReadOnly Property F0() As Double
        Get
            Return A
        End Get
    End Property
    Friend ReadOnly Property F1() As Double
        Get
            Return B
        End Get
    End Property
    Friend ReadOnly Property F2() As Double
        Get
            Return C
        End Get
    End Property
    Friend ReadOnly Property F3() As Double
        Get
            Return D
        End Get
    End Property
    Friend ReadOnly Property F4() As Double
        Get
            Return E
        End Get
    End Property
    Friend WriteOnly Property Force_Zero() As Boolean
        Set(ByVal Value As Boolean)
            NullErzwingen = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting True also switches Force_Zero on; setting False leaves Force_Zero as it was.
    ''' </summary>
    Friend WriteOnly Property Null_Is_Member() As Boolean
        Set(ByVal Value As Boolean)
            MitNull = Value
            If MitNull Then
                NullErzwingen = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Degrees outside 1 to 4 fall back to 1, so both 0 and 5 give a straight line. Once Values has
    ''' been set, this starts a calculation at once.
    ''' </summary>
    Friend WriteOnly Property Regression() As Integer
        Set(ByVal Value As Integer)
            Grad = Value
            If Value < 1 Then
                Grad = 1
            End If
            If Value > 4 Then
                Grad = 1
            End If
            RegressionIsSet = True
            If ArrayIsSet Then
                Berechnen()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Keeps the caller's array itself, with rows of upper bound 1 holding x then y. If Regression
    ''' was set since the last calculation, this recalculates immediately.
    ''' </summary>
    Friend WriteOnly Property Values() As Double()()
        Set(ByVal Value As Double()())
            ReDim Werte(Value.GetUpperBound(0))

            For x As Integer = 0 To UBound(Value)
                ReDim Werte(x)(1)
            Next
            Werte.Initialize()
            Werte = Value
            ArrayIsSet = True
            If RegressionIsSet Then
                Berechnen()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before the setter that triggers Berechnen, and must have at least as many
    ''' entries as Werte has rows. It applies to that one calculation only; afterwards all rows
    ''' count again.
    ''' </summary>
    Friend WriteOnly Property Used_Values() As Boolean()
        Set(ByVal Value As Boolean())
            UsedY = Value
            UsedIsSet = True
        End Set
    End Property
    ''' <summary>
    ''' Set this before Regression or Values, because the t values and outlier thresholds are looked
    ''' up during Berechnen.
    ''' </summary>
    Friend WriteOnly Property Significance() As Double
        Set(ByVal Value As Double)
            Signifikanz = Value
        End Set
    End Property
    ''' <summary>
    ''' -99 when its computation throws.
    ''' </summary>
    Friend ReadOnly Property Critical_Y_Value() As Double
        Get
            Return Statistic.CriticalY_Value


        End Get
    End Property
#Region "Dispose-Methoden"
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property
    ''' <summary>
    ''' Resets every field to its default and releases the arrays and the parent; afterwards the
    ''' result properties read zero, False or Nothing.
    ''' </summary>
    Private Sub CleanUp()
        Try
            Korrelation = Nothing
            Werte = Nothing
            UsedY = Nothing
            IsAusreißer = Nothing
            Ausr = Nothing
            t_values = Nothing
            Korrelation = Nothing
            Werte = Nothing
            UsedY = Nothing
            IsAusreißer = Nothing
            Ausr = Nothing
            Statistic = Nothing
            SuppressInfo = Nothing
            t_values = Nothing
            CI = Nothing

            ArrayIsSet = Nothing
            RegressionIsSet = Nothing
            NullErzwingen = Nothing
            MitNull = Nothing

            Grad = Nothing
            Zähler = Nothing
            Varianz = Nothing
            A = Nothing
            B = Nothing
            C = Nothing
            E = Nothing
            D = Nothing
            Determinante0 = Nothing
            Determinante1 = Nothing
            Determinante2 = Nothing
            Determinante3 = Nothing
            Determinante4 = Nothing
            Determinante5 = Nothing
            Xquer = Nothing
            Yquer = Nothing
            XX = Nothing
            XX2 = Nothing
            XX3 = Nothing
            XX4 = Nothing
            XX5 = Nothing
            XX6 = Nothing
            XX7 = Nothing
            XX8 = Nothing
            YY = Nothing
            YY2 = Nothing
            XY = Nothing
            XY2 = Nothing
            XY3 = Nothing
            XY4 = Nothing
            XY5 = Nothing
            Sy1 = Nothing
            SF0a = Nothing
            SF1a = Nothing
            SF0b = Nothing
            SF1b = Nothing
            EM = Nothing

            T_Wert = Nothing
            Bestimmungsgrenze = Nothing
            Nachweisgrenze = Nothing
            Erfassungsgrenze = Nothing
            Signifikanz = Nothing
            VerfSt = Nothing
            VerfVarKo = Nothing
            SigmaXY = Nothing
            SigmaY = Nothing
            SigmaX = Nothing
            UsedIsSet = Nothing
            Fehlerbeschreibung = String.Empty
            Status2 = String.Empty
            strFormel = String.Empty
            Meldung = String.Empty
            Fehlerbeschreibung = Nothing
            Status2 = Nothing
            strFormel = Nothing
            Meldung = Nothing
            ZTeiler = Nothing

            QX = Nothing
            QY = Nothing
            QXY = Nothing
            QX4 = Nothing
            QX3 = Nothing
            FixedGrad = Nothing
            MyParent = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Clears the calculation state and then all fields only when called with disposing True. The
    ''' disposed flag ends True on either path, so any later call does nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not disposed Then
                If disposing Then
                    ClearVariables()
                    CleanUp()
                    disposed = True

                End If
            End If

            disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' IDisposable entry point. SuppressFinalize tells the runtime that no finalization is needed
    ''' after this explicit cleanup.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Prefixes the class and caller name, appends the exception text when one is given, and hands
    ''' the result to the parent form. Any exception raised while doing so, including one from a
    ''' missing parent, is caught and dropped, so error reporting itself never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim ErrorMessage As String = "Class clsRegression, " & Caller
        Try

            If e Is Nothing Then
                ErrorMessage &= vbNewLine
                MyParent.WriteErrorM(ErrorMessage, Nothing)
                Exit Sub
            End If
            ErrorMessage &= vbNewLine & e.ToString

            MyParent.WriteErrorM(ErrorMessage, e)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the t table at construction, so Get_T_Value can read it without a check; the parent
    ''' form still has to be set separately.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

        UsedIsSet = False
        Korrelation.Initialize()

        Set_t_values()


    End Sub
    ''' <summary>
    ''' Parent form, used for message-box titles and error logging.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Get_T_Value reads row r for F = r + 5 degrees of freedom, so row 25 serves F = 30.
    ''' </summary>
    Private Sub Set_t_values()
        Try
            'Get table "t"
            'taken from table for r of chemichal computing rules (CCRT81) ,page 72

            ReDim t_values(25)
            ' Each row needs its own ReDim, because the rows of a jagged array start as Nothing.
            For x As Integer = 0 To 25
                ReDim t_values(x)(4)
            Next
            t_values.Initialize()

            't_1-Werte (signifikanz)   (95%;99%;99,5%;99,9%)
            t_values(0)(0) = 1.476
            t_values(0)(1) = 2.015
            t_values(0)(2) = 3.365
            t_values(0)(3) = 4.032
            t_values(0)(4) = 5.893

            t_values(1)(0) = 1.44
            t_values(1)(1) = 1.943
            t_values(1)(2) = 3.143
            t_values(1)(3) = 3.707
            t_values(1)(4) = 5.208

            t_values(2)(0) = 1.415
            t_values(2)(1) = 1.895
            t_values(2)(2) = 2.998
            t_values(2)(3) = 3.499
            t_values(2)(4) = 4.785

            t_values(3)(0) = 1.397
            t_values(3)(1) = 1.86
            t_values(3)(2) = 2.896
            t_values(3)(3) = 3.355
            t_values(3)(4) = 4.501

            t_values(4)(0) = 1.383
            t_values(4)(1) = 1.833
            t_values(4)(2) = 2.821
            t_values(4)(3) = 3.25
            t_values(4)(4) = 4.297

            t_values(5)(0) = 1.372
            t_values(5)(1) = 1.812
            t_values(5)(2) = 2.764
            t_values(5)(3) = 3.169
            t_values(5)(4) = 4.144

            t_values(6)(0) = 1.363
            t_values(6)(1) = 1.796
            t_values(6)(2) = 2.718
            t_values(6)(3) = 3.106
            t_values(6)(4) = 4.025

            t_values(7)(0) = 1.356
            t_values(7)(1) = 1.782
            t_values(7)(2) = 2.681
            t_values(7)(3) = 3.055
            t_values(7)(4) = 3.93

            t_values(8)(0) = 1.35
            t_values(8)(1) = 1.771
            t_values(8)(2) = 2.65
            t_values(8)(3) = 3.012
            t_values(8)(4) = 3.852

            t_values(9)(0) = 1.345
            t_values(9)(1) = 1.761
            t_values(9)(2) = 2.624
            t_values(9)(3) = 2.977
            t_values(9)(4) = 3.787

            t_values(10)(0) = 1.341
            t_values(10)(1) = 1.753
            t_values(10)(2) = 2.602
            t_values(10)(3) = 2.947
            t_values(10)(4) = 3.733

            t_values(11)(0) = 1.337
            t_values(11)(1) = 1.746
            t_values(11)(2) = 2.583
            t_values(11)(3) = 2.921
            t_values(11)(4) = 3.686

            t_values(12)(0) = 1.333
            t_values(12)(1) = 1.74
            t_values(12)(2) = 2.567
            t_values(12)(3) = 2.898
            t_values(12)(4) = 3.646

            t_values(13)(0) = 1.33
            t_values(13)(1) = 1.734
            t_values(13)(2) = 2.552
            t_values(13)(3) = 2.878
            t_values(13)(4) = 3.61

            t_values(14)(0) = 1.328
            t_values(14)(1) = 1.729
            t_values(14)(2) = 2.539
            t_values(14)(3) = 2.861
            t_values(14)(4) = 3.579

            t_values(15)(0) = 1.325
            t_values(15)(1) = 1.725
            t_values(15)(2) = 2.528
            t_values(15)(3) = 2.845
            t_values(15)(4) = 3.552

            t_values(16)(0) = 1.323
            t_values(16)(1) = 1.721
            t_values(16)(2) = 2.518
            t_values(16)(3) = 2.831
            t_values(16)(4) = 3.527

            t_values(17)(0) = 1.321
            t_values(17)(1) = 1.717
            t_values(17)(2) = 2.508
            t_values(17)(3) = 2.819
            t_values(17)(4) = 3.505

            t_values(18)(0) = 1.319
            t_values(18)(1) = 1.714
            t_values(18)(2) = 2.5
            t_values(18)(3) = 2.807
            t_values(18)(4) = 3.485

            t_values(19)(0) = 1.318
            t_values(19)(1) = 1.711
            t_values(19)(2) = 2.492
            t_values(19)(3) = 2.797
            t_values(19)(4) = 3.467

            t_values(20)(0) = 1.316
            t_values(20)(1) = 1.708
            t_values(20)(2) = 2.485
            t_values(20)(3) = 2.787
            t_values(20)(4) = 3.45

            t_values(21)(0) = 1.315
            t_values(21)(1) = 1.706
            t_values(21)(2) = 2.479
            t_values(21)(3) = 2.779
            t_values(21)(4) = 3.435

            t_values(22)(0) = 1.314
            t_values(22)(1) = 1.703
            t_values(22)(2) = 2.473
            t_values(22)(3) = 2.771
            t_values(22)(4) = 3.421

            t_values(23)(0) = 1.313
            t_values(23)(1) = 1.701
            t_values(23)(2) = 2.467
            t_values(23)(3) = 2.763
            t_values(23)(4) = 3.408

            t_values(24)(0) = 1.311
            t_values(24)(1) = 1.699
            t_values(24)(2) = 2.462
            t_values(24)(3) = 2.756
            t_values(24)(4) = 3.396

            t_values(25)(0) = 1.31
            t_values(25)(1) = 1.697
            t_values(25)(2) = 2.457
            t_values(25)(3) = 2.75
            t_values(25)(4) = 3.385


        Catch ex As Exception
            WriteError("Sub Set_t_values", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs one complete calculation: it validates the input, clears the sums, accumulates power
    ''' sums over the used rows, derives centred sums and means, and fits the chosen degree. It then
    ''' computes the variance figures and, for degree one, the limits, and copies everything into
    ''' Statistic. Validation failures set Error_Description and return before any field is cleared.
    ''' Exceptions are logged and set Status to 'Err'.
    ''' </summary>
    Private Sub Berechnen()
        Try
            ' FillUsed runs before the array checks, so that UsedY exists for GetRealPoints and
            ' for the sum loop.
            If Not UsedIsSet Then FillUsed()
            Fehlerbeschreibung = String.Empty
            Status2 = "OK"

            If Not ArrayIsSet Then
                Fehlerbeschreibung = "No value array found!"
                Status2 = "Err"
                Exit Sub
            End If
            ' A single row (upper bound 0) cannot be fitted.
            If UBound(Werte) = 0 Then
                Fehlerbeschreibung = "Value array is zero!"
                Status2 = "Err"
                Exit Sub
            End If
            ' A polynomial of degree Grad needs more than Grad rows: degree 2 with two rows is
            ' rejected, and with three it is accepted. This count includes unused rows.
            If UBound(Werte) + 1 <= Grad Then
                Fehlerbeschreibung = "Value array contains too less values!"
                Status2 = "Err"
                Exit Sub
            End If
            If Werte Is Nothing Then
                Fehlerbeschreibung = "Array is nothing!"
                Status2 = "Err"
                Exit Sub
            ElseIf Werte.Length < 2 Then
                Fehlerbeschreibung = "Array length is < 2!"
                Status2 = "Err"
                Exit Sub
            ElseIf Werte(0).GetUpperBound(0) <> 1 Then
                Fehlerbeschreibung = "Array dimensions must be '2'!"
                Status2 = "Err"
                Exit Sub
            End If

            Status2 = "BUSY"
            ' Zeroes coefficients, sums, means and sigmas from any previous run before they are
            ' accumulated again.
            ClearVariables()

            ' Example: 8 rows with 6 of them used give ZTeiler = 6, or 7 under Force_Zero. The
            ' origin adds only to the count, since all its x and y powers are zero.
            ZTeiler = GetRealPoints()
            If NullErzwingen Then
                ZTeiler += 1
            End If

            ' Powers 5 to 8 are summed only when the degree needs them. Sums that are not needed
            ' stay 0 from ClearVariables and are reported as 0 in Statistic.
            For Zähler = 0 To UBound(Werte)
                If UsedY(Zähler) Then
                    XX = XX + Werte(Zähler)(0)
                    XX2 = XX2 + Werte(Zähler)(0) ^ 2
                    XX3 = XX3 + Werte(Zähler)(0) ^ 3
                    XX4 = XX4 + Werte(Zähler)(0) ^ 4
                    If Grad > 2 Then
                        XX5 = XX5 + Werte(Zähler)(0) ^ 5
                        XX6 = XX6 + Werte(Zähler)(0) ^ 6
                    End If
                    If Grad > 3 Then
                        XX7 = XX7 + Werte(Zähler)(0) ^ 7
                        XX8 = XX8 + Werte(Zähler)(0) ^ 8
                    End If
                    YY = YY + Werte(Zähler)(1)
                    YY2 = YY2 + Werte(Zähler)(1) ^ 2
                    XY = XY + Werte(Zähler)(1) * Werte(Zähler)(0)
                    XY2 = XY2 + Werte(Zähler)(1) * Werte(Zähler)(0) ^ 2
                    XY3 = XY3 + Werte(Zähler)(1) * Werte(Zähler)(0) ^ 3
                    XY4 = XY4 + Werte(Zähler)(1) * Werte(Zähler)(0) ^ 4
                    XY5 = XY5 + Werte(Zähler)(1) * Werte(Zähler)(0) ^ 5
                End If
            Next

            ' Example: x = 1, 2, 3 and y = 2, 4, 6 give XX = 6, XX2 = 14, YY = 12 and XY = 28, so
            ' QX = 14 − 36/3 = 2 and QXY = 28 − 72/3 = 4.
            QX = XX2 - (XX ^ 2) / ZTeiler
            QY = YY2 - (YY ^ 2) / ZTeiler
            QXY = XY - ((XX * YY) / ZTeiler)
            QX3 = XX3 - (XX * XX2) / ZTeiler
            QX4 = XX4 - (XX2 ^ 2) / ZTeiler

            ' Population-style deviations with divisor N. SigmaXY takes |QXY| so the root stays
            ' defined for a falling trend. With the example above, SigmaX = √(2/3) ≈ 0.816.
            SigmaX = Math.Sqrt(QX / ZTeiler)
            SigmaY = Math.Sqrt(QY / ZTeiler)
            SigmaXY = Math.Sqrt(Math.Abs(QXY) / ZTeiler)
            Xquer = XX / ZTeiler
            Yquer = YY / ZTeiler

            'Determinanten zur Berechnung von Koeffizienten

            Select Case Grad
                Case 1
                    Linear()
                Case 2
                    Quadratisch()
                Case 3
                    Kubisch()
                Case 4
                    VierterGrad()
                Case Else
                    Exit Sub
            End Select

            ' Calc_Variance needs the coefficients just fitted, and the limits below need its Sy1,
            ' so this order has to stay.
            Calc_Variance()
            T_Wert = 0
            Nachweisgrenze = 0
            Erfassungsgrenze = 0
            Bestimmungsgrenze = 0
            Statistic.CriticalY_Value = 0
            Dim Borders() As Double

            ' The limits and the critical y value are computed for the linear fit only. For Grad 2
            ' to 4, T_Wert, the three limits and the critical y value stay 0.
            If Grad = 1 Then
                ' GetAdditionalFreiheitsgerade supplies z for the 1/z term. Get_Detection_Borders
                ' runs before GetCriticalY_Value, whose one-sided t is the value left in T_Wert.
                Borders = Get_Detection_Borders(GetAdditionalFreiheitsgerade(), Signifikanz)
                Nachweisgrenze = Borders(0)
                Erfassungsgrenze = Borders(1)
                Bestimmungsgrenze = Borders(2)
                Statistic.CriticalY_Value = GetCriticalY_Value(1, Signifikanz)


            End If

            ' N is ZTeiler, so under Force_Zero it counts the origin.
            Statistic.N = ZTeiler

            Statistic.Mean_X = Xquer
            Statistic.Mean_Y = Yquer
            Statistic.Summe_X = XX
            Statistic.Summe_X2 = XX2
            Statistic.Summe_X3 = XX3
            Statistic.Summe_X4 = XX4
            Statistic.Summe_X5 = XX5
            Statistic.Summe_X6 = XX6
            Statistic.Summe_X7 = XX7
            Statistic.Summe_X8 = XX8
            Statistic.Summe_Y = YY
            Statistic.Summe_XY = XY
            Statistic.Summe_XY2 = XY2
            Statistic.Summe_XY3 = XY3
            Statistic.Summe_XY4 = XY4
            Statistic.Summe_XY5 = XY5
            If NullErzwingen Then
                Statistic.SF0 = SF0b
                Statistic.SF1 = SF1b

            Else
                Statistic.SF0 = SF0a
                Statistic.SF1 = SF1a

            End If

            Statistic.VerStd = VerfSt
            Statistic.VerVarKo = VerfVarKo
            Statistic.T_Value = T_Wert
            Statistic.DecisionLimit = Nachweisgrenze
            Statistic.DetectionLimit = Erfassungsgrenze
            Statistic.DeterminationLimit = Bestimmungsgrenze


            RegressionIsSet = False
            UsedIsSet = False
            Status2 = "OK"


        Catch ex As Exception
            WriteError("Sub Berechnen", ex)
            Status2 = "Err"
        End Try

    End Sub

    ''' <summary>
    ''' Replaces UsedY with a new all-True array as long as Werte; a mask the caller handed in
    ''' earlier is left unchanged.
    ''' </summary>
    Private Sub FillUsed()
        Try
            ReDim UsedY(Werte.GetUpperBound(0))
            UsedY.Initialize()

            For Zähler = 0 To Werte.GetUpperBound(0)
                UsedY(Zähler) = True

            Next

        Catch ex As Exception
            WriteError("Sub FillUsed", ex)
            Status2 = "Err"
        End Try

    End Sub

    ''' <summary>
    ''' Counts the True entries in UsedY; if an exception occurs, the count reached so far is
    ''' returned.
    ''' </summary>
    Private Function GetRealPoints() As Integer

        Dim Vorhandene As Integer = 0
        Dim x As Integer
        Try
            For x = 0 To UsedY.GetUpperBound(0)
                If UsedY(x) = True Then
                    Vorhandene += 1
                End If
            Next


        Catch ex As Exception
            WriteError("Function GetRealPoints", ex)
            Status2 = "Err"
        End Try
        Return Vorhandene
    End Function

    ''' <summary>
    ''' Fits y = B·x + A from the centred sums, or y = B·x through the origin under Force_Zero, and
    ''' then runs the x-based outlier test. A degenerate input leaves every coefficient at 0 with
    ''' Status 'Err'; the message appears only when Fixed_Grad is 0 and Suppress_Info is off.
    ''' </summary>
    Private Sub Linear()
        Try
            If Not NullErzwingen Then
                strFormel = "f(x)= a1*x+a0"
                'B = QXY ÷ QX, A = Yquer - B * Xquer
                If QX = 0 Then
                    A = 0
                    B = 0
                    C = 0
                    D = 0
                    E = 0
                    Status2 = "Err"
                    If FixedGrad = 0 And Not SuppressInfo Then
                        System.Media.SystemSounds.Hand.Play()
                        Fehlerbeschreibung = "Linear regression X2X is zero!"
                        Meldung = "X-Variance is zero, linear regression analysis not possible, QX = " & QX.ToString("0.000", CI) & " ,  QY = " & QY.ToString("0.000", CI)
                        Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    Exit Sub
                End If

                ' With the example from Berechnen, B = 4/2 = 2 and A = 4 − 2·2 = 0.
                B = QXY / QX
                A = Yquer - B * Xquer
                C = 0
                D = 0
                E = 0

                Ausreißertest()

            Else
                strFormel = "f(x)= a1*x"
                'B = Yquer ÷ Xquer, A = 0

                If Xquer = 0 Then
                    A = 0
                    B = 0
                    C = 0
                    D = 0
                    E = 0
                    Status2 = "Err"

                    If FixedGrad = 0 And Not SuppressInfo Then
                        System.Media.SystemSounds.Hand.Play()
                        Fehlerbeschreibung = "Linear regression Xyquer is zero!"
                        Meldung = "Linear regression analysis not possible, QX = " & QX.ToString("0.000", CI) & " ,  QY = " & QY.ToString("0.000", CI)
                        Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                        Exit Sub

                    End If
                    Exit Sub
                End If

                A = 0
                C = 0
                D = 0
                E = 0
                ' ZTeiler cancels in the ratio, so B is Σy/Σx. For the example with ZTeiler = 4,
                ' Xquer = 1.5, Yquer = 3 and B = 2.
                B = Yquer / Xquer

                Ausreißertest()
            End If
            Status2 = "OK"
        Catch ex As Exception
            WriteError("Sub Linear", ex)
            Status2 = "Err"
        End Try
    End Sub


    ''' <summary>
    ''' Solves the 3×3 normal equations for A, B and C by Cramer's rule, or under Force_Zero a 2×2
    ''' system for B and C with A = 0, and then tests the residuals in y. A zero system determinant
    ''' zeroes every coefficient and sets 'Err'; the message needs Fixed_Grad 1.
    ''' </summary>
    Private Sub Quadratisch()

        Try
            If Not NullErzwingen Then
                ' The system rows are (N, Σx, Σx²), (Σx, Σx², Σx³) and (Σx², Σx³, Σx⁴), and
                ' Determinante1 to 3 replace row 1, 2 or 3 by (Σy, Σxy, Σx²y). Because the matrix
                ' is symmetric, replacing a row gives the same determinant as replacing the column
                ' that Cramer's rule calls for.
                Determinante0 = Determinante(ZTeiler, XX, XX2, XX, XX2, XX3, XX2, XX3, XX4)
                Determinante1 = Determinante(YY, XY, XY2, XX, XX2, XX3, XX2, XX3, XX4)
                Determinante2 = Determinante(ZTeiler, XX, XX2, YY, XY, XY2, XX2, XX3, XX4)
                Determinante3 = Determinante(ZTeiler, XX, XX2, XX, XX2, XX3, YY, XY, XY2)
                If Determinante0 = 0 Then
                    A = 0
                    B = 0
                    C = 0
                    D = 0
                    E = 0
                    Status2 = "Err"
                    If FixedGrad = 1 And Not SuppressInfo Then
                        System.Media.SystemSounds.Hand.Play()
                        Fehlerbeschreibung = "Quadratic regression determinante is zero!"
                        Meldung = "Determinante is zero, quadratic regression analysis not possible, D0 = " & Determinante0.ToString("0.000", CI) & " ,  D1 = " & Determinante1.ToString("0.000", CI) _
                            & " , D2 = " & Determinante2.ToString("0.000", CI) & " ,  D3 = " & Determinante3.ToString("0.000", CI)

                        Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    End If
                    Exit Sub
                End If
                strFormel = "f(x)= C*X2+B*X+A"
                A = Determinante1 / Determinante0
                B = Determinante2 / Determinante0
                C = Determinante3 / Determinante0
                D = 0
                E = 0
                Status2 = "OK"

                Ausreißertest2()
            Else
                ' Under Force_Zero the system has rows (Σx, Σx²) and (Σx², Σx³) with right side
                ' (Σy, Σxy); DeterminanteC gives its 2×2 determinants.
                Determinante0 = DeterminanteC(XX, XX2, XX2, XX3)
                Determinante1 = DeterminanteC(YY, XY, XX2, XX3)
                Determinante2 = DeterminanteC(XX, XX2, YY, XY)
                If Determinante0 = 0 Then
                    A = 0
                    B = 0
                    C = 0
                    D = 0
                    E = 0
                    Status2 = "Err"
                    If FixedGrad = 1 And Not SuppressInfo Then
                        System.Media.SystemSounds.Hand.Play()
                        Fehlerbeschreibung = "Quadratic regression determinante is zero!"
                        Meldung = "Determinante is zero, quadratic regression analysis not possible, D0 = " & Determinante0.ToString("0.000", CI) & " ,  D1 = " & Determinante1.ToString("0.000", CI) _
                            & " , D2 = " & Determinante2.ToString("0.000", CI) & " ,  D3 = " & Determinante3.ToString("0.000", CI)

                        Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    End If
                    Exit Sub
                End If
                strFormel = "f(x)= C*X2+B*X"
                A = 0
                D = 0
                E = 0
                B = Determinante1 / Determinante0
                C = Determinante2 / Determinante0
                Status2 = "OK"

                Ausreißertest2()

            End If

            Status2 = "OK"
        Catch ex As Exception
            WriteError("Sub Quadratisch", ex)
            Status2 = "Err"
        End Try
    End Sub

    ''' <summary>
    ''' Same scheme with 4×4 determinants from DeterminanteA for A to D, or 3×3 ones for B to D
    ''' under Force_Zero. It needs Σx⁵ and Σx⁶, which Berechnen sums only for degree 3 and above;
    ''' the message needs Fixed_Grad 2.
    ''' </summary>
    Private Sub Kubisch()
        Try
            If Not NullErzwingen Then
                ' Row i of the system holds Σx^(i−1) to Σx^(i+2), with N serving as Σx⁰; the right
                ' side is (Σy, Σxy, Σx²y, Σx³y).
                Determinante0 = DeterminanteA(ZTeiler, XX, XX2, XX3, XX, XX2, XX3, XX4, XX2, XX3, XX4, XX5, XX3, XX4, XX5, XX6)
                Determinante1 = DeterminanteA(YY, XY, XY2, XY3, XX, XX2, XX3, XX4, XX2, XX3, XX4, XX5, XX3, XX4, XX5, XX6)
                Determinante2 = DeterminanteA(ZTeiler, XX, XX2, XX3, YY, XY, XY2, XY3, XX2, XX3, XX4, XX5, XX3, XX4, XX5, XX6)
                Determinante3 = DeterminanteA(ZTeiler, XX, XX2, XX3, XX, XX2, XX3, XX4, YY, XY, XY2, XY3, XX3, XX4, XX5, XX6)
                Determinante4 = DeterminanteA(ZTeiler, XX, XX2, XX3, XX, XX2, XX3, XX4, XX2, XX3, XX4, XX5, YY, XY, XY2, XY3)

                If Determinante0 = 0 Then
                    A = 0
                    B = 0
                    C = 0
                    D = 0
                    E = 0
                    Status2 = "Err"
                    If FixedGrad = 2 And Not SuppressInfo Then
                        System.Media.SystemSounds.Hand.Play()
                        Fehlerbeschreibung = "Cubic regression determinante is zero!"
                        Meldung = "Determinante is zero, cubic regression analysis not possible, D0 = " & Determinante0.ToString("0.000", CI) & " ,  D1 = " & Determinante1.ToString("0.000", CI) _
                            & " , D2 = " & Determinante2.ToString("0.000", CI) & " ,  D3 = " & Determinante3.ToString("0.000", CI) & " , D4 = " & Determinante4.ToString("0.000", CI)

                        Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    End If
                    Exit Sub
                End If
                strFormel = "f(x)= D*X3+C*X2+B*X+A"
                A = Determinante1 / Determinante0
                B = Determinante2 / Determinante0
                C = Determinante3 / Determinante0
                D = Determinante4 / Determinante0
                E = 0
                Ausreißertest3()
            Else
                ' Without the constant term, the rows start one power higher, from (Σx, Σx², Σx³)
                ' up to (Σx³, Σx⁴, Σx⁵).
                Determinante0 = Determinante(XX, XX2, XX3, XX2, XX3, XX4, XX3, XX4, XX5)
                Determinante1 = Determinante(YY, XY, XY2, XX2, XX3, XX4, XX3, XX4, XX5)
                Determinante2 = Determinante(XX, XX2, XX3, YY, XY, XY2, XX3, XX4, XX5)
                Determinante3 = Determinante(XX, XX2, XX3, XX2, XX3, XX4, YY, XY, XY2)

                If Determinante0 = 0 Then
                    A = 0
                    B = 0
                    C = 0
                    D = 0
                    E = 0
                    Status2 = "Err"
                    If FixedGrad = 2 And Not SuppressInfo Then
                        System.Media.SystemSounds.Hand.Play()
                        Fehlerbeschreibung = "Cubic regression determinante is zero!"
                        Meldung = "Determinante is zero, cubic regression analysis not possible, D0 = " & Determinante0.ToString("0.000", CI) & " ,  D1 = " & Determinante1.ToString("0.000", CI) _
                            & " , D2 = " & Determinante2.ToString("0.000", CI) & " ,  D3 = " & Determinante3.ToString("0.000", CI) & " , D4 = " & Determinante4.ToString("0.000", CI)
                        Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    End If
                    Exit Sub
                End If
                strFormel = "f(x)= D*X3+C*X2+B*X"
                A = 0
                B = Determinante1 / Determinante0
                C = Determinante2 / Determinante0
                D = Determinante3 / Determinante0
                E = 0
                Ausreißertest3()
            End If
            Status2 = "OK"
        Catch ex As Exception
            WriteError("Sub Kubisch", ex)
            Status2 = "Err"
        End Try
    End Sub


    ''' <summary>
    ''' Fourth-degree fit through 5×5 determinants from DeterminanteB, or 4×4 ones under Force_Zero.
    ''' Each 5×5 determinant expands into five 4×4 and twenty 3×3 determinants, so the six computed
    ''' here cost 120 Sarrus evaluations. It needs Σx⁷ and Σx⁸, which are summed only for degree 4;
    ''' the message needs Fixed_Grad 3.
    ''' </summary>
    Private Sub VierterGrad()
        Try
            If Not NullErzwingen Then
                ' The rows run from (N, Σx, …, Σx⁴) to (Σx⁴, …, Σx⁸). Determinante1 to 5 swap row
                ' 1 to 5 for (Σy, Σxy, …, Σx⁴y) and give A to E.
                Determinante0 = DeterminanteB(ZTeiler, XX, XX2, XX3, XX4, XX, XX2, XX3, XX4, XX5, XX2, XX3, XX4, XX5, XX6, XX3, XX4, XX5, XX6, XX7, XX4, XX5, XX6, XX7, XX8)

                Determinante1 = DeterminanteB(YY, XY, XY2, XY3, XY4, XX, XX2, XX3, XX4, XX5, XX2, XX3, XX4, XX5, XX6, XX3, XX4, XX5, XX6, XX7, XX4, XX5, XX6, XX7, XX8)

                Determinante2 = DeterminanteB(ZTeiler, XX, XX2, XX3, XX4, YY, XY, XY2, XY3, XY4, XX2, XX3, XX4, XX5, XX6, XX3, XX4, XX5, XX6, XX7, XX4, XX5, XX6, XX7, XX8)

                Determinante3 = DeterminanteB(ZTeiler, XX, XX2, XX3, XX4, XX, XX2, XX3, XX4, XX5, YY, XY, XY2, XY3, XY4, XX3, XX4, XX5, XX6, XX7, XX4, XX5, XX6, XX7, XX8)

                Determinante4 = DeterminanteB(ZTeiler, XX, XX2, XX3, XX4, XX, XX2, XX3, XX4, XX5, XX2, XX3, XX4, XX5, XX6, YY, XY, XY2, XY3, XY4, XX4, XX5, XX6, XX7, XX8)

                Determinante5 = DeterminanteB(ZTeiler, XX, XX2, XX3, XX4, XX, XX2, XX3, XX4, XX5, XX2, XX3, XX4, XX5, XX6, XX3, XX4, XX5, XX6, XX7, YY, XY, XY2, XY3, XY4)

                If Determinante0 = 0 Then
                    A = 0
                    B = 0
                    C = 0
                    D = 0
                    E = 0
                    Status2 = "Err"
                    If FixedGrad = 3 And Not SuppressInfo Then
                        System.Media.SystemSounds.Hand.Play()
                        Fehlerbeschreibung = "4th grade regression determinante is zero!"
                        Meldung = "Determinante is zero, 4th-grade regression analysis not possible, D0 = " & Determinante0.ToString("0.000", CI) & " ,  D1 = " & Determinante1.ToString("0.000", CI) _
                            & " , D2 = " & Determinante2.ToString("0.000", CI) & " ,  D3 = " & Determinante3.ToString("0.000", CI) & " , D4 = " & Determinante4.ToString("0.000", CI) _
                             & " , D5 = " & Determinante5.ToString("0.000", CI)
                        Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    End If

                    Exit Sub
                End If
                strFormel = "f(x)= E*X4+D*X3+C*X2+B*X+A"
                A = Determinante1 / Determinante0
                B = Determinante2 / Determinante0
                C = Determinante3 / Determinante0
                D = Determinante4 / Determinante0
                E = Determinante5 / Determinante0

                Ausreißertest4()
            Else
                Determinante0 = DeterminanteA(XX, XX2, XX3, XX4, XX2, XX3, XX4, XX5, XX3, XX4, XX5, XX6, XX4, XX5, XX6, XX7)
                Determinante1 = DeterminanteA(YY, XY, XY2, XY3, XX2, XX3, XX4, XX5, XX3, XX4, XX5, XX6, XX4, XX5, XX6, XX7)
                Determinante2 = DeterminanteA(XX, XX2, XX3, XX4, YY, XY, XY2, XY3, XX3, XX4, XX5, XX6, XX4, XX5, XX6, XX7)
                Determinante3 = DeterminanteA(XX, XX2, XX3, XX4, XX2, XX3, XX4, XX5, YY, XY, XY2, XY3, XX4, XX5, XX6, XX7)
                Determinante4 = DeterminanteA(XX, XX2, XX3, XX4, XX2, XX3, XX4, XX5, XX3, XX4, XX5, XX6, YY, XY, XY2, XY3)

                If Determinante0 = 0 Then
                    A = 0
                    B = 0
                    C = 0
                    D = 0
                    E = 0
                    Status2 = "ERR"
                    If FixedGrad = 3 And Not SuppressInfo Then
                        System.Media.SystemSounds.Hand.Play()
                        Fehlerbeschreibung = "4th grade regression determinante is zero!"
                        Meldung = "Determinante is zero, 4th-grade regression analysis not possible, D0 = " & Determinante0.ToString("0.000", CI) & " ,  D1 = " & Determinante1.ToString("0.000", CI) _
                            & " , D2 = " & Determinante2.ToString("0.000", CI) & " ,  D3 = " & Determinante3.ToString("0.000", CI) & " , D4 = " & Determinante4.ToString("0.000", CI) _
                             & " , D5 = " & Determinante5.ToString("0.000", CI)
                        Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    End If
                    Exit Sub
                End If
                strFormel = "f(x)= E*X4+D*X3+C*X2+B*X"
                A = 0
                B = Determinante1 / Determinante0
                C = Determinante2 / Determinante0
                D = Determinante3 / Determinante0
                E = Determinante4 / Determinante0
                Ausreißertest4()
            End If
            Status2 = "OK"
        Catch ex As Exception
            WriteError("Sub VierterGrad", ex)
            Status2 = "Err"
        End Try
    End Sub

    ''' <summary>
    ''' Measures fit quality from the residuals of the coefficients just set. The loop gathers the
    ''' residual sum Delta_y and the total sum yq about Yquer. The degree branch sets Sy1, Varianz,
    ''' the coefficient of determination in Korrelation(Grad − 1) and EM, the curve's slope at
    ''' Xquer. The last block turns these into VerfSt and VerfVarKo.
    ''' </summary>
    Private Sub Calc_Variance()


        Dim Delta_y As Double = 0
        Dim yq As Double = 0
        Dim Gx As Double
        Try
            Gx = 0

            Varianz = 0
            For Zähler = 0 To UBound(Werte)
                If UsedY(Zähler) Then
                    ' Evaluating the full quartic works for every degree, because each fit zeroes
                    ' the coefficients above its own degree.
                    Gx = E * Werte(Zähler)(0) ^ 4 + D * Werte(Zähler)(0) ^ 3 + C * Werte(Zähler)(0) ^ 2 + B * Werte(Zähler)(0) + A
                    Delta_y += (Werte(Zähler)(1) - Gx) ^ 2
                    yq += (Werte(Zähler)(1) - Yquer) ^ 2
                End If
            Next

            ' Zero spread in x or y ends the method here, before Sy1, Varianz, Korrelation, EM and
            ' the procedure figures are computed.
            If SigmaX = 0 Or SigmaY = 0 Then
                Status2 = "Err"
                Fehlerbeschreibung = "Sx * Sy is zero, calculation of R not possible!"

                Exit Sub
            End If

        Catch ex As Exception
            Meldung = "SquareRoot=0; Sub Calc_Variance, Class clsRegression" & vbNewLine & ex.ToString
            WriteError(Meldung, ex)
            Meldung = "SquareRoot=0!"
            Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try

        Select Case Grad
            Case 1
                ' Sy1 uses N − 2; SF0a = Sy1·√(1/N + Xquer²/QX) and SF1a = Sy1/√QX. Example:
                ' Delta_y = 0.2 and N = 6 give Sy1 = √0.05 ≈ 0.224, and with yq = 10,
                ' Korrelation(0) = 0.98. Varianz here divides by N, unlike the other degrees.
                Sy1 = Math.Sqrt(Delta_y / (ZTeiler - 2))
                SF0a = Sy1 * Math.Sqrt(1 / ZTeiler + Xquer ^ 2 / QX)
                SF1a = Sy1 / Math.Sqrt(QX)
                Korrelation(0) = 1 - (Delta_y / yq)
                Varianz = Delta_y / ZTeiler
                EM = B
            Case 2
                ' The guard keeps the divisor N − 3 positive, as do the N − 4 and N − 5 guards
                ' below; with three or fewer points this branch computes nothing.
                If ZTeiler > 3 Then
                    Sy1 = Math.Sqrt(Delta_y / (ZTeiler - 3))

                    SF1a = Sy1 / Math.Sqrt(QX)

                    Varianz = Delta_y / (ZTeiler - 2)

                    Korrelation(1) = 1 - (Delta_y / yq)
                    ' EM is |B + 2·C·Xquer|, the derivative of C·x² + B·x + A at the mean. For
                    ' example, B = 1, C = 0.5 and Xquer = 2 give EM = 3.
                    EM = Math.Abs(B + 2 * C * Xquer)
                End If
            Case 3
                Try
                    If ZTeiler > 4 Then
                        Sy1 = Math.Sqrt(Delta_y / (ZTeiler - 4))

                        SF1a = Sy1 / Math.Sqrt(QX)

                        Varianz = Delta_y / (ZTeiler - 3)
                        Korrelation(2) = 1 - (Delta_y / yq)
                        ' Derivative of the cubic at the mean, B + 2C·x̄ + 3D·x̄²; the
                        ' fourth-degree branch adds 4E·x̄³ in the same way.
                        EM = Math.Abs(B + 2 * C * Xquer + 3 * D * Xquer ^ 2)
                    End If
                Catch ex As Exception
                    If FixedGrad = 2 Then
                        If EM = 0 Then
                            Meldung = "EM=0; Sub Calc_Variance, Class clsRegression" & vbNewLine & ex.ToString
                            WriteError(Meldung, Nothing)
                            Meldung = "EM=0!"
                            Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                        End If
                        If B = 0 Then
                            Meldung = "B=0; Sub Calc_Variance, Class clsRegression" & vbNewLine & ex.ToString
                            WriteError(Meldung, Nothing)
                            Meldung = "B=0!"
                            Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                        End If
                    End If

                End Try
            Case 4
                Try
                    If ZTeiler > 5 Then
                        Sy1 = Math.Sqrt(Delta_y / (ZTeiler - 5))

                        Varianz = Delta_y / (ZTeiler - 4)
                        Korrelation(3) = 1 - (Delta_y / yq)
                        EM = Math.Abs(B + 2 * C * Xquer + 3 * D * Xquer ^ 2 + 4 * E * Xquer ^ 3)
                    End If
                Catch ex As Exception
                    If FixedGrad = 3 Then
                        If EM = 0 Then
                            Meldung = "EM=0; Sub Calc_Variance, Class clsRegression" & vbNewLine & ex.ToString
                            WriteError(Meldung, Nothing)
                            Meldung = "EM=0!"
                            Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                        End If
                        If B = 0 Then
                            Meldung = "B=0; Sub Calc_Variance, Class clsRegression" & vbNewLine & ex.ToString
                            WriteError(Meldung, Nothing)
                            Meldung = "B=0!"
                            Windows.Forms.MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                        End If
                    End If
                End Try

        End Select

        Try
            ' VerfSt = |Sy1/EM| converts the scatter in y into x units, and VerfVarKo expresses it
            ' as a percentage of Xquer. Example: Sy1 = 0.02 and EM = 0.5 give 0.04, and Xquer = 2
            ' gives 2.
            If EM <> 0 And Xquer <> 0 Then

                VerfSt = Math.Abs(Sy1 / EM)
                VerfVarKo = VerfSt * 100 / Xquer
            Else
                VerfSt = 1
                VerfVarKo = 1
            End If
            Status2 = "OK"

        Catch ex As Exception
            WriteError("Sub Calc_Variance", ex)
            Status2 = "Err"
        End Try


    End Sub


    ''' <summary>
    ''' Resets coefficients, power sums, means, sigmas, Status and the error text, so the sums in
    ''' Berechnen start from 0. Dispose also calls it before CleanUp.
    ''' </summary>
    Private Sub ClearVariables()

        A = 0
        B = 0
        C = 0
        D = 0
        E = 0
        XX = 0
        XX2 = 0
        XX3 = 0
        XX4 = 0
        XX5 = 0
        XX6 = 0
        XX7 = 0
        XX8 = 0
        XY5 = 0
        XY = 0
        XY2 = 0
        XY3 = 0
        XY4 = 0
        YY = 0
        YY2 = 0
        Xquer = 0
        Yquer = 0
        SigmaX = 0
        SigmaY = 0
        SigmaXY = 0
        Status2 = String.Empty
        Fehlerbeschreibung = String.Empty

    End Sub

    ''' <summary>
    ''' Gives outside access to the same lookup that Berechnen uses, with F degrees of freedom,
    ''' Seite 1 or 2, and the Signifikanz set through Significance.
    ''' </summary>
    Friend Function Calc_T(ByVal F As Integer, ByVal Seite As Integer) As Double

        Return Get_T_Value(F, Seite)

    End Function


    ''' <summary>
    ''' Seite 2 moves the table column one place right of the Seite 1 choice: at 0.05, the one-sided
    ''' lookup reads column 1 and the two-sided one column 2. At 0.001 the two-sided value comes
    ''' from Get_T2_Value because there is no sixth column. Example: Seite 1, Signifikanz 0.05 and F
    ''' = 8 read t_values(3)(1) = 1.86.
    ''' </summary>
    Private Function Get_T_Value(ByVal F As Integer, ByVal Seite As Integer) As Double
        ' This starting value of 1 is what gets returned if the lookup throws.
        Dim dT As Double = 1
        Dim Spalte As Integer = 0
        Try
            Spalte = 0
            ' For 6 ≤ F ≤ 30 the value comes from t_values row F − 5; otherwise it comes from the
            ' polynomials, rounded to 4 decimals. Signifikanz is matched exactly. Any other value
            ' leaves Spalte at 0, so column 0 is read.
            If F < 31 And F > 5 Then

                If Seite = 2 Then
                    Select Case Signifikanz
                        Case 0.1
                            Spalte = 1
                        Case 0.05
                            Spalte = 2
                        Case 0.01
                            Spalte = 3
                        Case 0.005
                            Spalte = 4
                        Case 0.001
                            dT = Math.Round(Get_T2_Value(F), 4)
                            Return dT
                    End Select
                    dT = t_values(F - 5)(Spalte)
                Else
                    Select Case Signifikanz
                        Case 0.1
                            Spalte = 0
                        Case 0.05
                            Spalte = 1
                        Case 0.01
                            Spalte = 2
                        Case 0.005
                            Spalte = 3
                        Case 0.001
                            Spalte = 4
                    End Select
                    dT = t_values(F - 5)(Spalte)
                End If
            Else

                If Seite = 2 Then
                    dT = Math.Round(Get_T2_Value(F), 4)
                Else
                    dT = Math.Round(Get_T1_Value(F), 4)
                End If

            End If

        Catch ex As Exception
            WriteError("Function Get_T_Value, F = " & F.ToString(CI) & ", Seite = " & Seite.ToString(CI), ex)
            Status2 = "Err"
        End Try

        Return dT
    End Function

    ''' <summary>
    ''' Approximates the one-sided value by a polynomial in F chosen by Signifikanz, in three bands:
    ''' F below 13, 13 to 100, and above 101. Get_T_Value calls it only for F outside 6 to 30. An
    ''' unmatched Signifikanz uses the 0.05 curve in the lowest band. Example: 0.05 and F = 4 give
    ''' 0.0976 − 0.5504 + 2.5647 = 2.1119.
    ''' </summary>
    Private Function Get_T1_Value(ByVal F As Integer) As Double
        'Funktionsweise: aus der Signifikanz-Funktion

        Dim dT As Double = 1

        Try

            Select Case Signifikanz
                Case 0.1

                    If F < 13 Then
                        dT = 0.003 * F ^ 2 - 0.0681 * F + 1.7484
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.00002 * F ^ 2 - 0.0025 * F + 1.3728
                    End If
                    If F > 101 Then
                        dT = -0.000004 * F + 1.2851

                    End If
                Case 0.05

                    If F < 13 Then
                        dT = 0.0061 * F ^ 2 - 0.1376 * F + 2.5647
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.00003 * F ^ 2 - 0.0045 * F + 1.811
                    End If
                    If F > 101 Then
                        dT = -0.00001 * F + 1.6562

                    End If
                Case 0.01
                    If F < 13 Then
                        dT = -0.0033 * F ^ 3 + 0.0983 * F ^ 2 - 1.0265 * F + 6.4747
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.000000045 * F ^ 4 - 0.00001 * F ^ 3 + 0.001 * F ^ 2 - 0.00424 * F + 3.0479
                    End If
                    If F > 101 Then
                        dT = -0.00003 * F + 2.3535

                    End If
                Case 0.005
                    If F < 13 Then
                        dT = 0.0008 * F ^ 4 - 0.0313 * F ^ 3 + 0.4518 * F ^ 2 - 3.0229 * F + 11.243
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.00000006 * F ^ 4 - 0.00002 * F ^ 3 + 0.0014 * F ^ 2 - 0.0582 * F + 3.5583
                    End If
                    If F > 101 Then
                        dT = -0.00004 * F + 2.6117

                    End If
                Case 0.001
                    If F < 13 Then
                        dT = 0.0019 * F ^ 4 - 0.0742 * F ^ 3 + 1.0698 * F ^ 2 - 7.0535 * F + 22.511
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.0000001 * F ^ 4 - 0.00003 * F ^ 3 + 0.0026 * F ^ 2 - 0.1037 * F + 4.8178
                    End If
                    If F > 101 Then
                        dT = -0.00006 * F + 3.1502

                    End If
                Case Else

                    If F < 13 Then
                        dT = 0.0061 * F ^ 2 - 0.1376 * F + 2.5647
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.00003 * F ^ 2 - 0.0041 * F + 1.8023
                    End If
                    If F > 101 Then
                        dT = -0.00001 * F + 1.6562

                    End If
            End Select

        Catch ex As Exception
            WriteError("Function Get_T1_Value, F = " & F.ToString(CI), ex)
            Status2 = "Err"
        End Try
        Return dT

    End Function
    ''' <summary>
    ''' Two-sided counterpart with the same three F bands; its 0.1 curves equal the Case Else
    ''' curves. Get_T_Value also calls it for 0.001 inside the tabled range. Example: 0.05 and F = 4
    ''' give 0.1728 − 0.9596 + 3.5274 = 2.7406.
    ''' </summary>
    Private Function Get_T2_Value(ByVal F As Integer) As Double
        'Funktionsweise: aus der Signifikanz-Funktion

        Dim dT As Double = 1

        Try

            Select Case Signifikanz

                Case 0.1
                    If F < 13 Then
                        dT = 0.0061 * F ^ 2 - 0.1376 * F + 2.5647
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.00003 * F ^ 2 - 0.0041 * F + 1.8023
                    End If
                    If F > 101 Then
                        dT = -0.00001 * F + 1.6562

                    End If
                Case 0.05

                    If F < 13 Then
                        dT = 0.0108 * F ^ 2 - 0.2399 * F + 3.5274
                    End If
                    If F > 12 And F < 101 Then
                        dT = -0.000001 * F ^ 3 + 0.0002 * F ^ 2 - 0.0143 * F + 2.3011
                    End If
                    If F > 101 Then
                        dT = -0.00002 * F + 1.9774

                    End If
                Case 0.01
                    If F < 13 Then
                        dT = 0.0008 * F ^ 4 - 0.0313 * F ^ 3 + 0.4528 * F ^ 2 - 3.0229 * F + 11.243
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.00000005 * F ^ 4 - 0.00001 * F ^ 3 + 0.0013 * F ^ 2 - 0.0531 * F + 3.505
                    End If
                    If F > 101 Then
                        dT = -0.00004 * F + 2.6117

                    End If
                Case 0.005
                    If F < 13 Then
                        dT = 0.0012 * F ^ 4 - 0.0473 * F ^ 3 + 0.6797 * F ^ 2 - 4.4895 * F + 15.386
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.00000007 * F ^ 4 - 0.00002 * F ^ 3 + 0.0017 * F ^ 2 - 0.0698 * F + 4.0182
                    End If
                    If F > 101 Then
                        dT = -0.00005 * F + 2.8528

                    End If
                Case 0.001
                    If F < 13 Then
                        dT = 0.0029 * F ^ 4 - 0.1097 * F ^ 3 + 1.5561 * F ^ 2 - 10.668 * F + 30.246
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.0000001 * F ^ 4 - 0.00003 * F ^ 3 + 0.0029 * F ^ 2 - 0.119 * F + 5.3181
                    End If
                    If F > 101 Then
                        dT = -0.00008 * F + 3.3619

                    End If
                Case Else

                    If F < 13 Then
                        dT = 0.0061 * F ^ 2 - 0.1376 * F + 2.5647
                    End If
                    If F > 12 And F < 101 Then
                        dT = 0.00003 * F ^ 2 - 0.0041 * F + 1.8023
                    End If
                    If F > 101 Then
                        dT = -0.00001 * F + 1.6562

                    End If
            End Select

        Catch ex As Exception
            WriteError("Function Get_T2_Value, F = " & F.ToString(CI), ex)
            Status2 = "Err"
        End Try
        Return dT

    End Function

    ''' <summary>
    ''' Limits in x units for the linear fit. d(0), returned as Decision_Limit, is Sy1·t/B·√(1/z +
    ''' 1/N + Xquer²/QX), with the one-sided t for N − 2 degrees of freedom. d(1), Detection_Limit,
    ''' is twice d(0). d(2), Determination_Limit, uses three times Sy1, the two-sided t, and (3·d(0) −
    ''' Xquer)² in place of Xquer², the estimate k·d(0) standing for the determination limit. Example: Sy1 = 0.01, t = 1.833, B = 0.5 and a root of 1.2 give
    ''' d(0) ≈ 0.0440 and d(1) ≈ 0.0880.
    ''' </summary>
    Private Function Get_Detection_Borders(ByVal z As Integer, ByVal Significance As Double) As Double()
        'Funktionsweise: aus der Signifikanz-Funktion

        Dim d(2) As Double

        Try
            ' B divides every limit; a zero slope returns -99 for all three and leaves T_Wert as
            ' it was.
            If B <> 0 Then
                ' Uses ZTeiler − 2 degrees of freedom, one for each coefficient of the line; with
                ' 6 used points F = 4 lies below the table, so the polynomial is used. T_Wert is
                ' reassigned for the two-sided value below.
                T_Wert = Get_T_Value(ZTeiler - 2, 1)

                d(0) = Sy1 * T_Wert / B * Math.Sqrt(1 / z + 1 / ZTeiler + Xquer ^ 2 / QX)

                d(1) = 2 * d(0)
                T_Wert = Get_T_Value(ZTeiler - 2, 2)
                d(2) = 3 * Sy1 * T_Wert / B * Math.Sqrt(1 / z + 1 / ZTeiler + ((3 * d(0) - Xquer) ^ 2 / QX))

                Status2 = "OK"
            Else
                d(0) = -99
                d(1) = -99
                d(2) = -99
                Status2 = "Err"

            End If

        Catch ex As Exception
            WriteError("Function Get_Detection_Border, z = " & z.ToString(CI) & ", Significance = " & Significance.ToString(CI), ex)
            Status2 = "Err"
        End Try

        Return d
    End Function

    ''' <summary>
    ''' Returns the intercept plus Sy1·t·√(1/M + 1/N + Xquer²/QX), which is the line's value at x =
    ''' 0 raised by the one-sided margin; Berechnen passes M = 1. Example: A = 0.1, Sy1 = 0.01, t =
    ''' 1.833 and a root of 1.2 give 0.122. The lookup reads Signifikanz; Significance appears only
    ''' in the error text.
    ''' </summary>
    Private Function GetCriticalY_Value(ByVal M As Integer, ByVal Significance As Double) As Double


        Try
            'Abweichung maximal erlaubt  zwischen m-Wert (y) und Regressionsgerade (x) ;
            T_Wert = Get_T_Value(ZTeiler - 2, 1)
            Return A + Sy1 * T_Wert * Math.Sqrt(1 / M + 1 / ZTeiler + Xquer ^ 2 / QX)

        Catch ex As Exception
            WriteError("Function GetCriticalY_Value, Significance = " & Significance.ToString(CI), ex)
            Return -99
        End Try
    End Function

    ''' <summary>
    ''' Counts ordered pairs of rows with equal x across all rows, regardless of UsedY, skipping any
    ''' row whose x equals the previous row's x; because x1alt starts at 0, a first row with x = 0
    ''' is skipped too. Example: x = 1, 1, 2 give 1, but x = 1, 2, 1 give 2, so the result depends
    ''' on row order. A count of zero becomes 1, keeping 1/z finite.
    ''' </summary>
    Private Function GetAdditionalFreiheitsgerade() As Integer
        Dim Fg As Integer = 0
        Try
            Dim x1 As Double = 0
            Dim x1alt As Double = 0
            Dim c As Integer = 0
            For g = 0 To Werte.GetUpperBound(0)
                x1 = Werte(g)(0)
                For h = 0 To Werte.GetUpperBound(0)
                    If h <> g And x1 <> x1alt Then
                        If x1 = Werte(h)(0) Then
                            c += 1
                        End If

                    End If
                Next
                x1alt = x1

            Next

            Fg = c
            Status2 = "OK"
        Catch ex As Exception
            WriteError("Function GetAdditionalFreiheitsgerade", ex)
            Status2 = "Err"
        End Try
        If Fg = 0 Then
            Fg = 1
        End If
        Return Fg

    End Function

    ''' <summary>
    ''' Determinant of the 2×2 matrix with rows (x1, x2) and (X3, X4), which is x1·X4 − X3·x2.
    ''' Example: rows (2, 1) and (1, 3) give 5.
    ''' </summary>
    Private Function DeterminanteC(ByVal x1 As Double, ByVal x2 As Double, ByVal X3 As Double, ByVal X4 As Double) As Double
        Dim Det(2) As Double
        Try
            Det(0) = -99
            Dim TermD As Double = 0
            Det(1) = (x1 * X4)
            Det(2) = (X3 * x2)
            Det(0) = (Det(1) - Det(2))

            Status2 = "OK"

        Catch ex As Exception
            WriteError("Function DeterminanteC", ex)
            Status2 = "Err"
        End Try
        Return Det(0)
    End Function

    ''' <summary>
    ''' 3×3 determinant by Sarrus's rule, with arguments in row order: x1, x2, X3 form the first
    ''' row. Example: the diagonal matrix 2, 3, 4 leaves only x1·X5·X9 = 24.
    ''' </summary>
    Private Function Determinante(ByVal x1 As Double, ByVal x2 As Double, ByVal X3 As Double, ByVal X4 As Double, ByVal X5 As Double, ByVal X6 As Double, ByVal X7 As Double, ByVal X8 As Double, ByVal X9 As Double) As Double
        Dim Det(6) As Double
        Try
            Det(0) = -99
            Dim TermD As Double = 0
            Det(1) = (x1 * X5 * X9)
            Det(2) = (X4 * X8 * X3)
            Det(3) = (X7 * x2 * X6)
            Det(4) = (X3 * X5 * X7)
            Det(5) = (X6 * X8 * x1)
            Det(6) = (X9 * x2 * X4)
            Det(0) = (Det(1) + Det(2) + Det(3) - Det(4) - Det(5) - Det(6))

            Status2 = "OK"

        Catch ex As Exception
            WriteError("Function Determinante", ex)
            Status2 = "Err"
        End Try
        Return Det(0)
    End Function

    ''' <summary>
    ''' 4×4 determinant by cofactor expansion along the fourth column, with signs −, +, −, + from
    ''' row 1 down; each minor is a 3×3 Determinante of the other rows' first three columns.
    ''' Example: the diagonal matrix 1, 2, 3, 4 leaves only a44·6 = 24.
    ''' </summary>
    Private Function DeterminanteA(ByVal a11 As Double, ByVal a12 As Double, ByVal a13 As Double, ByVal a14 As Double, ByVal a21 As Double, ByVal a22 As Double, ByVal a23 As Double, ByVal a24 As Double, ByVal a31 As Double, ByVal a32 As Double, ByVal a33 As Double, ByVal a34 As Double, ByVal a41 As Double, ByVal a42 As Double,
                                   ByVal a43 As Double, ByVal a44 As Double) As Double


        Dim Det(4) As Double
        Try
            ' -99 is returned only if the calculation throws before the sum is stored.
            Det(0) = -99
            Dim TermD As Double = 0

            Det(1) = (a14 * -1 * Determinante(a21, a22, a23, a31, a32, a33, a41, a42, a43))
            Det(2) = (a24 * Determinante(a11, a12, a13, a31, a32, a33, a41, a42, a43))
            Det(3) = (a34 * -1 * Determinante(a11, a12, a13, a21, a22, a23, a41, a42, a43))
            Det(4) = (a44 * Determinante(a11, a12, a13, a21, a22, a23, a31, a32, a33))

            Det(0) = (Det(1) + Det(2) + Det(3) + Det(4))

            Status2 = "OK"

        Catch ex As Exception
            WriteError("Function DeterminanteA", ex)
            Status2 = "Err"
        End Try

        Return Det(0)
    End Function

    ''' <summary>
    ''' 5×5 determinant by expansion along the fifth column, with signs +, −, +, −, + from the top;
    ''' each minor is a 4×4 DeterminanteA.
    ''' </summary>
    Private Function DeterminanteB(ByVal a11 As Double, ByVal a12 As Double, ByVal a13 As Double, ByVal a14 As Double, ByVal a15 As Double, ByVal a21 As Double, ByVal a22 As Double, ByVal a23 As Double, ByVal a24 As Double, ByVal a25 As Double,
                                    ByVal a31 As Double, ByVal a32 As Double, ByVal a33 As Double, ByVal a34 As Double, ByVal a35 As Double, ByVal a41 As Double, ByVal a42 As Double, ByVal a43 As Double, ByVal a44 As Double, ByVal a45 As Double,
                                    ByVal a51 As Double, ByVal a52 As Double, ByVal a53 As Double, ByVal a54 As Double, ByVal a55 As Double) As Double


        Dim Det(5) As Double
        Try
            Det(0) = -99
            Dim TermD As Double = 0

            Det(1) = (a15 * DeterminanteA(a21, a22, a23, a24, a31, a32, a33, a34, a41, a42, a43, a44, a51, a52, a53, a54))
            Det(2) = (a25 * -1 * DeterminanteA(a11, a12, a13, a14, a31, a32, a33, a34, a41, a42, a43, a44, a51, a52, a53, a54))
            Det(3) = (a35 * DeterminanteA(a11, a12, a13, a14, a21, a22, a23, a24, a41, a42, a43, a44, a51, a52, a53, a54))
            Det(4) = (a45 * -1 * DeterminanteA(a11, a12, a13, a14, a21, a22, a23, a24, a31, a32, a33, a34, a51, a52, a53, a54))
            Det(5) = (a55 * DeterminanteA(a11, a12, a13, a14, a21, a22, a23, a24, a31, a32, a33, a34, a41, a42, a43, a44))

            Det(0) = (Det(1) + Det(2) + Det(3) + Det(4) + Det(5))

            Status2 = "OK"

        Catch ex As Exception
            WriteError("Function DeterminanteB", ex)
            Status2 = "Err"
        End Try

        Return Det(0)
    End Function
#Region " Ausreißertest "


    ''' <summary>
    ''' Refills the threshold table on every test call. Signi 0, 1 or 2 chooses the column, and the
    ''' number of rows minus 5 chooses the row.
    ''' </summary>
    Private Sub InitAusreißer()
        ReDim Ausr(35)
        For x As Integer = 0 To 35
            ReDim Ausr(x)(2)
        Next
        Ausr.Initialize()
        Ausr(0)(0) = 1.602
        Ausr(0)(1) = 1.672
        Ausr(0)(2) = 1.749

        Ausr(1)(0) = 1.729
        Ausr(1)(1) = 1.822
        Ausr(1)(2) = 1.944

        Ausr(2)(0) = 1.828
        Ausr(2)(1) = 1.938
        Ausr(2)(2) = 2.097

        Ausr(3)(0) = 1.909
        Ausr(3)(1) = 2.032
        Ausr(3)(2) = 2.221

        Ausr(4)(0) = 1.977
        Ausr(4)(1) = 2.11
        Ausr(4)(2) = 2.323

        Ausr(5)(0) = 2.036
        Ausr(5)(1) = 2.176
        Ausr(5)(2) = 2.41

        Ausr(6)(0) = 2.088
        Ausr(6)(1) = 2.234
        Ausr(6)(2) = 2.485

        Ausr(7)(0) = 2.134
        Ausr(7)(1) = 2.285
        Ausr(7)(2) = 2.55

        Ausr(8)(0) = 2.175
        Ausr(8)(1) = 2.331
        Ausr(8)(2) = 2.607

        Ausr(9)(0) = 2.213
        Ausr(9)(1) = 2.371
        Ausr(9)(2) = 2.659

        Ausr(10)(0) = 2.247
        Ausr(10)(1) = 2.409
        Ausr(10)(2) = 2.705

        Ausr(11)(0) = 2.279
        Ausr(11)(1) = 2.443
        Ausr(11)(2) = 2.747

        Ausr(12)(0) = 2.309
        Ausr(12)(1) = 2.475
        Ausr(12)(2) = 2.785

        Ausr(13)(0) = 2.335
        Ausr(13)(1) = 2.504
        Ausr(13)(2) = 2.821

        Ausr(14)(0) = 2.361
        Ausr(14)(1) = 2.532
        Ausr(14)(2) = 2.854

        Ausr(15)(0) = 2.385
        Ausr(15)(1) = 2.557
        Ausr(15)(2) = 2.884

        Ausr(16)(0) = 2.408
        Ausr(16)(1) = 2.58
        Ausr(16)(2) = 2.912

        Ausr(17)(0) = 2.429
        Ausr(17)(1) = 2.603
        Ausr(17)(2) = 2.939

        Ausr(18)(0) = 2.448
        Ausr(18)(1) = 2.624
        Ausr(18)(2) = 2.963

        Ausr(19)(0) = 2.467
        Ausr(19)(1) = 2.644
        Ausr(19)(2) = 2.987

        Ausr(20)(0) = 2.486
        Ausr(20)(1) = 2.663
        Ausr(20)(2) = 3.009

        Ausr(21)(0) = 2.502
        Ausr(21)(1) = 2.681
        Ausr(21)(2) = 3.029

        Ausr(22)(0) = 2.519
        Ausr(22)(1) = 2.698
        Ausr(22)(2) = 3.049

        Ausr(23)(0) = 2.534
        Ausr(23)(1) = 2.714
        Ausr(23)(2) = 3.068

        Ausr(24)(0) = 2.549
        Ausr(24)(1) = 2.73
        Ausr(24)(2) = 3.085

        Ausr(25)(0) = 2.563
        Ausr(25)(1) = 2.745
        Ausr(25)(2) = 3.103

        Ausr(26)(0) = 2.577
        Ausr(26)(1) = 2.759
        Ausr(26)(2) = 3.119

        Ausr(27)(0) = 2.591
        Ausr(27)(1) = 2.773
        Ausr(27)(2) = 3.135

        Ausr(28)(0) = 2.604
        Ausr(28)(1) = 2.786
        Ausr(28)(2) = 3.15

        Ausr(29)(0) = 2.616
        Ausr(29)(1) = 2.799
        Ausr(29)(2) = 3.164

        Ausr(30)(0) = 2.628
        Ausr(30)(1) = 2.811
        Ausr(30)(2) = 3.178

        Ausr(31)(0) = 2.639
        Ausr(31)(1) = 2.823
        Ausr(31)(2) = 3.191

        Ausr(32)(0) = 2.65
        Ausr(32)(1) = 2.835
        Ausr(32)(2) = 3.204

        Ausr(33)(0) = 2.661
        Ausr(33)(1) = 2.846
        Ausr(33)(2) = 3.216

        Ausr(34)(0) = 2.671
        Ausr(34)(1) = 2.857
        Ausr(34)(2) = 3.228

        Ausr(35)(0) = 2.682
        Ausr(35)(1) = 2.866
        Ausr(35)(2) = 3.24


    End Sub

    ''' <summary>
    ''' Linear outlier test on x: each used row's y is mapped back through x = (y − A)/B and
    ''' compared with its measured x. St is the root of the summed squared differences divided by
    ''' ZTeiler − 1, and a row is flagged when its difference over St exceeds the table threshold.
    ''' </summary>
    Private Sub Ausreißertest()

        'Ausreißer werden durch Vergleich der normierten Abweichung jedes Wertes
        'von der Regressionsgeraden mit einem Tabellenwert ermittelt.
        Try

            ClearAusreißer()

            ' Runs only for 6 to 40 rows and a non-zero slope, since B divides below.
            If Werte.GetUpperBound(0) > 39 Or Werte.GetUpperBound(0) < 5 Or B = 0 Then
                Exit Sub
            End If

            InitAusreißer()

            Dim anzahl As Integer = Werte.GetUpperBound(0)
            Dim Signi As Integer = 0

            ' Signi picks the column: exactly 0.05 gives 1, anything below 0.05 gives 2, and any
            ' larger value keeps 0.
            If Signifikanz = 0.05 Then
                Signi = 1
            End If
            If Signifikanz < 0.05 Then
                Signi = 2
            End If

            Dim St As Double = 0
            Dim Grenzwert As Double = 0

            ' anzahl is the upper bound, so 10 rows give anzahl = 9 and table row 5; 6 rows give
            ' row 1, and 40 rows give row 35, the last. The row limits and the table row count all
            ' rows, while the divisor ZTeiler − 1 counts only the used ones.
            Grenzwert = Ausr(anzahl - 4)(Signi)

            Dim sy3 As Double = 0
            For g As Integer = 0 To anzahl
                If UsedY(g) Then
                    sy3 = (Werte(g)(1) - A) / B
                    sy3 = (sy3 - Werte(g)(0)) ^ 2
                    St += sy3
                End If
            Next

            St /= (ZTeiler - 1)

            St = Math.Sqrt(St)

            sy3 = 0

            ' When every row lies exactly on the line, St is 0 and nothing is flagged.
            If St <> 0 Then

                For g As Integer = 0 To anzahl
                    If UsedY(g) Then
                        sy3 = (Werte(g)(1) - A) / B
                        sy3 = Math.Abs(sy3 - Werte(g)(0))
                        sy3 /= St

                        If sy3 > Grenzwert Then

                            IsAusreißer(g) = True

                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            WriteError("Sub Ausreißertest", ex)

        End Try


    End Sub

    ''' <summary>
    ''' Quadratic version: compares each used y with C·x² + B·x + A, so the deviations are in y
    ''' units. Row limits, column choice and threshold row are the same as in the linear test, but
    ''' there is no slope condition.
    ''' </summary>
    Private Sub Ausreißertest2()
        Try
            ClearAusreißer()

            If Werte.GetUpperBound(0) > 39 Or Werte.GetUpperBound(0) < 5 Then
                Exit Sub
            End If

            InitAusreißer()

            Dim anzahl As Integer = Werte.GetUpperBound(0)
            Dim Signi As Integer = 0

            If Signifikanz = 0.05 Then
                Signi = 1
            End If
            If Signifikanz < 0.05 Then
                Signi = 2
            End If

            Dim sy3 As Double = 0

            Dim St As Double = 0
            Dim Grenzwert As Double = 0

            Grenzwert = Ausr(anzahl - 4)(Signi)

            sy3 = 0
            For g As Integer = 0 To anzahl
                If UsedY(g) Then

                    sy3 = (Werte(g)(0) ^ 2 * C + Werte(g)(0) * B + A)
                    sy3 = (sy3 - Werte(g)(1)) ^ 2
                    St += sy3

                End If
            Next

            St /= (ZTeiler - 1)

            St = Math.Sqrt(St)

            sy3 = 0

            For g As Integer = 0 To anzahl
                If UsedY(g) Then
                    sy3 = (Werte(g)(0) ^ 2 * C + Werte(g)(0) * B + A)
                    sy3 = Math.Abs(sy3 - Werte(g)(1))
                    ' If every residual is zero, St is 0 and each ratio is 0/0, which gives NaN in
                    ' Double division and fails the comparison, so no row is flagged.
                    sy3 /= St

                    If sy3 > Grenzwert Then
                        IsAusreißer(g) = True
                    End If

                End If
            Next
        Catch ex As Exception
            WriteError("Sub Ausreißertest2", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Cubic version of the y-residual test, adding D·x³ to the fitted value.
    ''' </summary>
    Private Sub Ausreißertest3()
        Try
            ClearAusreißer()

            If Werte.GetUpperBound(0) > 39 Or Werte.GetUpperBound(0) < 5 Then
                Exit Sub
            End If

            InitAusreißer()

            Dim anzahl As Integer = Werte.GetUpperBound(0)
            Dim Signi As Integer = 0

            If Signifikanz = 0.05 Then
                Signi = 1
            End If
            If Signifikanz < 0.05 Then
                Signi = 2
            End If

            Dim sy3 As Double = 0

            Dim St As Double = 0
            Dim Grenzwert As Double = 0

            Grenzwert = Ausr(anzahl - 4)(Signi)

            sy3 = 0
            For g As Integer = 0 To anzahl
                If UsedY(g) Then

                    sy3 = (Werte(g)(0) ^ 3 * D + Werte(g)(0) ^ 2 * C + Werte(g)(0) * B + A)
                    sy3 = (sy3 - Werte(g)(1)) ^ 2
                    St += sy3

                End If
            Next

            St /= (ZTeiler - 1)

            St = Math.Sqrt(St)

            sy3 = 0

            For g As Integer = 0 To anzahl
                If UsedY(g) Then
                    sy3 = (Werte(g)(0) ^ 3 * D + Werte(g)(0) ^ 2 * C + Werte(g)(0) * B + A)
                    sy3 = Math.Abs(sy3 - Werte(g)(1))
                    sy3 /= St

                    If sy3 > Grenzwert Then
                        IsAusreißer(g) = True
                    End If

                End If
            Next
        Catch ex As Exception
            WriteError("Sub Ausreißertest3", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fourth-degree version of the y-residual test, adding E·x⁴ to the fitted value.
    ''' </summary>
    Private Sub Ausreißertest4()
        Try
            ClearAusreißer()

            If Werte.GetUpperBound(0) > 39 Or Werte.GetUpperBound(0) < 5 Then
                Exit Sub
            End If

            InitAusreißer()

            Dim anzahl As Integer = Werte.GetUpperBound(0)
            Dim Signi As Integer = 0

            If Signifikanz = 0.05 Then
                Signi = 1
            End If
            If Signifikanz < 0.05 Then
                Signi = 2
            End If

            Dim sy3 As Double = 0

            Dim St As Double = 0
            Dim Grenzwert As Double = 0

            Grenzwert = Ausr(anzahl - 4)(Signi)

            sy3 = 0
            For g As Integer = 0 To anzahl
                If UsedY(g) Then

                    sy3 = (Werte(g)(0) ^ 4 * E + Werte(g)(0) ^ 3 * D + Werte(g)(0) ^ 2 * C + Werte(g)(0) * B + A)
                    sy3 = (sy3 - Werte(g)(1)) ^ 2
                    St += sy3

                End If
            Next

            St /= (ZTeiler - 1)

            St = Math.Sqrt(St)
            sy3 = 0

            For g As Integer = 0 To anzahl
                If UsedY(g) Then
                    sy3 = (Werte(g)(0) ^ 4 * E + Werte(g)(0) ^ 3 * D + Werte(g)(0) ^ 2 * C + Werte(g)(0) * B + A)
                    sy3 = Math.Abs(sy3 - Werte(g)(1))
                    sy3 /= St

                    If sy3 > Grenzwert Then

                        IsAusreißer(g) = True

                    End If

                End If
            Next
        Catch ex As Exception
            WriteError("Sub Ausreißertest4", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Allocates a fresh all-False flag array sized like UsedY at the start of every test, so flags
    ''' from an earlier run never survive an early exit.
    ''' </summary>
    Private Sub ClearAusreißer()
        Try
            ReDim IsAusreißer(UsedY.GetUpperBound(0))
            IsAusreißer.Initialize()

            For x As Integer = 0 To IsAusreißer.GetUpperBound(0)
                IsAusreißer(x) = False
            Next

        Catch ex As Exception
            WriteError("Sub ClearAusreißer", ex)
        End Try

    End Sub

#End Region

End Class
