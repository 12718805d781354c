' Fills two shared jagged 3×3 arrays, MBrad and MKries, with fixed coefficients chosen by which
' X_To_Y setter is called, and builds one of three fixed 13-row, four-column tables in
' CalibrationPoint. Each setter writes both arrays in full and reads nothing, so whichever setter
' ran last decides what any later reader of MBrad and MKries sees. The setters never allocate, so
' MBrad, MKries and each of their first three rows must already exist with at least three cells,
' or the first assignment throws. The GetPT functions likewise replace CalibrationPoint on each
' call and hand back that array.
Imports System.IO.Ports
Imports System.Math


Partial Friend Class clsColor
    Implements IDisposable

#Region "expandable private variables"
#End Region
#Region "private methods"
#Region "Bearbeitung"
    ''' <summary>
    ''' Every X_To_Y setter writes all nine cells of MBrad and all nine of MKries, so no value from
    ''' a previously selected pair survives. When editing a setter, keep every assignment, including
    ''' those that write zero.
    ''' </summary>
    Private Sub D65_To_D50()
        ' Cells are addressed as MBrad(row)(column) and written column by column: (0)(0), (1)(0),
        ' (2)(0), then column 1, then column 2. The inverse check described on D50_To_D65
        ' multiplies first-index rows by second-index columns, so swapping the two indices
        ' throughout a setter would transpose its matrix and break that check.
        Me.MBrad(0)(0) = 1.047835
        Me.MBrad(1)(0) = 2.9556E-02
        Me.MBrad(2)(0) = -9.238E-03
        Me.MBrad(0)(1) = 2.2897E-02
        Me.MBrad(1)(1) = 0.990481
        Me.MBrad(2)(1) = 1.505E-02
        Me.MBrad(0)(2) = -5.0147E-02
        Me.MBrad(1)(2) = -1.7056E-02
        Me.MBrad(2)(2) = 0.752034

        ' In every von Kries matrix here, cells (2)(0) and (2)(1) are zero, while the Bradford
        ' matrices use all nine cells. All MKries setters share this zero pattern.
        Me.MKries(0)(0) = 1.016089
        ' Because (2)(0) and (2)(1) are zero, row 2 of one MKries matrix times column 2 of another
        ' reduces to the product of their two (2)(2) cells. That is why the inverse checks on
        ' these setters can pair the von Kries (2)(2) cells alone.
        Me.MKries(1)(0) = 6.069E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 5.526E-02
        Me.MKries(1)(1) = 0.995564
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -5.2154E-02
        Me.MKries(1)(2) = -1.224E-03
        Me.MKries(2)(2) = 0.757788
    End Sub
    ''' <summary>
    ''' Its (2)(2) cells lie between those of D65_To_D50 and 1: Bradford 0.84184 against 0.752034,
    ''' and von Kries 0.845614 against 0.757788.
    ''' </summary>
    Private Sub D65_To_D55()
        Me.MBrad(0)(0) = 1.028213
        Me.MBrad(1)(0) = 1.6898E-02
        Me.MBrad(2)(0) = -5.936E-03
        Me.MBrad(0)(1) = 1.3304E-02
        Me.MBrad(1)(1) = 0.995522
        Me.MBrad(2)(1) = 9.754E-03
        Me.MBrad(0)(2) = -3.154E-02
        Me.MBrad(1)(2) = -1.0637E-02
        Me.MBrad(2)(2) = 0.84184

        Me.MKries(0)(0) = 1.009537
        Me.MKries(1)(0) = 3.597E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 3.2756E-02
        Me.MKries(1)(1) = 0.99737
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -3.3098E-02
        Me.MKries(1)(2) = -7.26E-04
        Me.MKries(2)(2) = 0.845614
    End Sub
    ''' <summary>
    ''' Inverse of D75_To_D65 within rounding. Bradford row 2 here times column 2 there gives
    ''' 0.00488×(−0.022785) + (−0.008121)×(−0.007655) + 1.128649×0.886059 ≈ −0.000111 + 0.000062 +
    ''' 1.000049 ≈ 1.000000, so the small off-diagonal cells are needed to land on 1. The von Kries
    ''' pair needs only 1.125446×0.888531 ≈ 0.99999.
    ''' </summary>
    Private Sub D65_To_D75()
        Me.MBrad(0)(0) = 0.979823
        Me.MBrad(1)(0) = -1.1388E-02
        Me.MBrad(2)(0) = 4.88E-03
        Me.MBrad(0)(1) = -9.251E-03
        Me.MBrad(1)(1) = 1.001719
        Me.MBrad(2)(1) = -8.121E-03
        Me.MBrad(0)(2) = 2.5117E-02
        Me.MBrad(1)(2) = 8.361E-03
        Me.MBrad(2)(2) = 1.128649

        Me.MKries(0)(0) = 0.99312
        Me.MKries(1)(0) = -2.596E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -2.3629E-02
        Me.MKries(1)(1) = 1.001897
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 2.6719E-02
        Me.MKries(1)(2) = 5.23E-04
        Me.MKries(2)(2) = 1.125446
    End Sub
    ''' <summary>
    ''' Inverse of E_To_D65 within rounding: the von Kries (2)(2) cells give 0.918297×1.088965 ≈
    ''' 0.99999.
    ''' </summary>
    Private Sub D65_To_E()
        Me.MBrad(0)(0) = 1.050285
        Me.MBrad(1)(0) = 3.9078E-02
        Me.MBrad(2)(0) = -2.409E-03
        Me.MBrad(0)(1) = 2.7087E-02
        Me.MBrad(1)(1) = 0.972947
        Me.MBrad(2)(1) = 2.652E-03
        Me.MBrad(0)(2) = -2.3276E-02
        Me.MBrad(1)(2) = -9.266E-03
        Me.MBrad(2)(2) = 0.917968

        Me.MKries(0)(0) = 1.016207
        Me.MKries(1)(0) = 6.113E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 5.5662E-02
        Me.MKries(1)(1) = 0.995532
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -1.9769E-02
        Me.MKries(1)(2) = -1.234E-03
        Me.MKries(2)(2) = 0.918297
    End Sub
    ''' <summary>
    ''' Of all setters here, the ones ending in _To_A have the smallest (2)(2) cells, from 0.2788 in
    ''' this Bradford matrix up to 0.430762 in the D50_To_A von Kries matrix. Their von Kries (0)(1)
    ''' cells, 0.186 to 0.269, are also far larger than in any other setter, where that cell stays
    ''' within about 0.08 of zero.
    ''' </summary>
    Private Sub D75_To_A()
        Me.MBrad(0)(0) = 1.243649
        Me.MBrad(1)(0) = 0.167322
        Me.MBrad(2)(0) = -0.025407
        Me.MBrad(0)(1) = 0.120882
        Me.MBrad(1)(1) = 0.91483
        Me.MBrad(2)(1) = 3.7899E-02
        Me.MBrad(0)(2) = -0.165889
        Me.MBrad(1)(2) = -6.0122E-02
        Me.MBrad(2)(2) = 0.2788

        Me.MKries(0)(0) = 1.079173
        Me.MKries(1)(0) = 2.9548E-02
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 0.269008
        Me.MKries(1)(1) = 0.979254
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -0.159335
        Me.MKries(1)(2) = -5.962E-03
        Me.MKries(2)(2) = 0.290041

    End Sub
    ''' <summary>
    ''' The nearest to the identity of the _To_C setters: every diagonal cell lies within 0.037 of 1
    ''' (0.963647 to 1.030774). D55_To_C, D50_To_C and E_To_C instead have (2)(2) cells above 1.18.
    ''' </summary>
    Private Sub D75_To_C()
        Me.MBrad(0)(0) = 1.030774
        Me.MBrad(1)(0) = 2.3916E-02
        Me.MBrad(2)(0) = -9.43E-04
        Me.MBrad(0)(1) = 1.6405E-02
        Me.MBrad(1)(1) = 0.983362
        Me.MBrad(2)(1) = 6.88E-04
        Me.MBrad(0)(2) = -1.1913E-02
        Me.MBrad(1)(2) = -4.951E-03
        Me.MBrad(2)(2) = 0.963819

        Me.MKries(0)(0) = 1.009762
        Me.MKries(1)(0) = 3.643E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 3.3168E-02
        Me.MKries(1)(1) = 0.997442
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -9.311E-03
        Me.MKries(1)(2) = -7.35E-04
        Me.MKries(2)(2) = 0.963647
    End Sub
    ''' <summary>
    ''' The _To_D50 setter with the largest change: its Bradford (2)(2) is 0.666442, against
    ''' 0.752034 for D65_To_D50, 0.819186 for E_To_D50 and 0.893255 for D55_To_D50. It inverts
    ''' D50_To_D75, since the von Kries cells give 0.67332×1.485168 ≈ 0.99999.
    ''' </summary>
    Private Sub D75_To_D50()
        Me.MBrad(0)(0) = 1.070127
        Me.MBrad(1)(0) = 4.1775E-02
        Me.MBrad(2)(0) = -1.2512E-02
        Me.MBrad(0)(1) = 3.2186E-02
        Me.MBrad(1)(1) = 0.988978
        Me.MBrad(2)(1) = 2.0311E-02
        Me.MBrad(0)(2) = -6.8484E-02
        Me.MBrad(1)(2) = -2.3368E-02
        Me.MBrad(2)(2) = 0.666442

        Me.MKries(0)(0) = 1.023337
        Me.MKries(1)(0) = 8.709E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 7.9295E-02
        Me.MKries(1)(1) = 0.993884
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -7.0673E-02
        Me.MKries(1)(2) = -1.757E-03
        Me.MKries(2)(2) = 0.67332

    End Sub
    ''' <summary>
    ''' Inverse of D55_To_D75 within rounding: von Kries 0.751356×1.330918 ≈ 0.99999.
    ''' </summary>
    Private Sub D75_To_D55()
        Me.MBrad(0)(0) = 1.049904
        Me.MBrad(1)(0) = 2.8885E-02
        Me.MBrad(2)(0) = -9.591E-03
        Me.MBrad(0)(1) = 2.256E-02
        Me.MBrad(1)(1) = 0.99394
        Me.MBrad(2)(1) = 1.5697E-02
        Me.MBrad(0)(2) = -5.1476E-02
        Me.MBrad(1)(2) = -1.7431E-02
        Me.MBrad(2)(2) = 0.745981

        Me.MKries(0)(0) = 1.01668
        Me.MKries(1)(0) = 6.225E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 5.6676E-02
        Me.MKries(1)(1) = 0.995628
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -5.3572E-02
        Me.MKries(1)(2) = -1.255E-03
        Me.MKries(2)(2) = 0.751356
    End Sub
    ''' <summary>
    ''' The partner of D65_To_D75; its Bradford (2)(2) 0.886059 and von Kries (2)(2) 0.888531 are
    ''' the cells used in the row-by-column trace on that setter.
    ''' </summary>
    Private Sub D75_To_D65()
        Me.MBrad(0)(0) = 1.020813
        Me.MBrad(1)(0) = 1.1641E-02
        Me.MBrad(2)(0) = -4.33E-03
        Me.MBrad(0)(1) = 9.243E-03
        Me.MBrad(1)(1) = 0.998329
        Me.MBrad(2)(1) = 7.144E-03
        Me.MBrad(0)(2) = -2.2785E-02
        Me.MBrad(1)(2) = -7.655E-03
        Me.MBrad(2)(2) = 0.886059

        Me.MKries(0)(0) = 1.006992
        Me.MKries(1)(0) = 2.609E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 2.3758E-02
        Me.MKries(1)(1) = 0.998167
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -2.3919E-02
        Me.MKries(1)(2) = -5.26E-04
        Me.MKries(2)(2) = 0.888531

    End Sub
    ''' <summary>
    ''' Inverse of E_To_D75 within rounding: von Kries 0.815937×1.225576 ≈ 0.99999.
    ''' </summary>
    Private Sub D75_To_E()
        Me.MBrad(0)(0) = 1.07256
        Me.MBrad(1)(0) = 5.1258E-02
        Me.MBrad(2)(0) = -6.403E-03
        Me.MBrad(0)(1) = 3.6583E-02
        Me.MBrad(1)(1) = 0.971617
        Me.MBrad(2)(1) = 9.183E-03
        Me.MBrad(0)(2) = -4.4763E-02
        Me.MBrad(1)(2) = -1.6548E-02
        Me.MBrad(2)(2) = 0.813408

        Me.MKries(0)(0) = 1.023456
        Me.MKries(1)(0) = 8.754E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 7.9698E-02
        Me.MKries(1)(1) = 0.993854
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -4.19E-02
        Me.MKries(1)(2) = -1.766E-03
        Me.MKries(2)(2) = 0.815937

    End Sub
    ''' <summary>
    ''' Its diagonal lies between D50_To_A and D75_To_A cell by cell, for example Bradford (0)(0)
    ''' 1.180601 between 1.157264 and 1.243649, and (2)(2) 0.373005 between 0.417348 and 0.2788.
    ''' </summary>
    Private Sub D55_To_A()
        Me.MBrad(0)(0) = 1.180601
        Me.MBrad(1)(0) = 0.133653
        Me.MBrad(2)(0) = -0.021693
        Me.MBrad(0)(1) = 0.097012
        Me.MBrad(1)(1) = 0.918163
        Me.MBrad(2)(1) = 3.2732E-02
        Me.MBrad(0)(2) = -0.138643
        Me.MBrad(1)(2) = -4.9919E-02
        Me.MBrad(2)(2) = 0.373005

        Me.MKries(0)(0) = 1.060184
        Me.MKries(1)(0) = 2.3049E-02
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 0.209842
        Me.MKries(1)(1) = 0.982241
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -0.136121
        Me.MKries(1)(2) = -4.65E-03
        Me.MKries(2)(2) = 0.386023

    End Sub
    ''' <summary>
    ''' Unlike D75_To_C, this matrix moves well away from the identity: Bradford (2)(2) 1.292341 and
    ''' von Kries (2)(2) 1.282539.
    ''' </summary>
    Private Sub D55_To_C()
        Me.MBrad(0)(0) = 0.982433
        Me.MBrad(1)(0) = -4.287E-03
        Me.MBrad(2)(0) = 1.1457E-02
        Me.MBrad(0)(1) = -6.61E-03
        Me.MBrad(1)(1) = 0.989199
        Me.MBrad(2)(1) = -1.9977E-02
        Me.MBrad(0)(2) = 5.1668E-02
        Me.MBrad(1)(2) = 1.6181E-02
        Me.MBrad(2)(2) = 1.292341

        Me.MKries(0)(0) = 0.993339
        Me.MKries(1)(0) = -2.552E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -2.3228E-02
        Me.MKries(1)(1) = 1.001966
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 5.8394E-02
        Me.MKries(1)(2) = 5.14E-04
        Me.MKries(2)(2) = 1.282539


    End Sub
    ''' <summary>
    ''' Inverse of D50_To_D55 within rounding: von Kries 0.896136×1.115894 ≈ 0.99999.
    ''' </summary>
    Private Sub D55_To_D50()
        Me.MBrad(0)(0) = 1.018803
        Me.MBrad(1)(0) = 1.2353E-02
        Me.MBrad(2)(0) = -3.934E-03
        Me.MBrad(0)(1) = 9.594E-03
        Me.MBrad(1)(1) = 0.994842
        Me.MBrad(2)(1) = 6.418E-03
        Me.MBrad(0)(2) = -2.1278E-02
        Me.MBrad(1)(2) = -7.227E-03
        Me.MBrad(2)(2) = 0.893255

        Me.MKries(0)(0) = 1.006412
        Me.MKries(1)(0) = 2.455E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 2.2357E-02
        Me.MKries(1)(1) = 0.998107
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -2.2266E-02
        Me.MKries(1)(2) = -4.95E-04
        Me.MKries(2)(2) = 0.896136

    End Sub
    ''' <summary>
    ''' Bradford row 2 here times column 2 of D65_To_D55 gives 0.007051×(−0.03154) +
    ''' (−0.011734)×(−0.010637) + 1.187991×0.84184 ≈ −0.000222 + 0.000125 + 1.000098 ≈ 1.000001,
    ''' confirming the pair cell by cell and not only on the diagonal.
    ''' </summary>
    Private Sub D55_To_D65()
        Me.MBrad(0)(0) = 0.97299
        Me.MBrad(1)(0) = -1.644E-02
        Me.MBrad(2)(0) = 7.051E-03
        Me.MBrad(0)(1) = -1.3357E-02
        Me.MBrad(1)(1) = 1.004598
        Me.MBrad(2)(1) = -1.1734E-02
        Me.MBrad(0)(2) = 3.6285E-02
        Me.MBrad(1)(2) = 1.2078E-02
        Me.MBrad(2)(2) = 1.187991

        Me.MKries(0)(0) = 0.990671
        Me.MKries(1)(0) = -3.573E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -3.2527E-02
        Me.MKries(1)(1) = 1.002753
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 3.8746E-02
        Me.MKries(1)(2) = 7.2E-04
        Me.MKries(2)(2) = 1.182565

    End Sub
    ''' <summary>
    ''' Among the _To_D75 setters its Bradford (2)(2), 1.340903, is second to D50_To_D75 (1.501335)
    ''' and above E_To_D75 (1.229589) and D65_To_D75 (1.128649).
    ''' </summary>
    Private Sub D55_To_D75()
        Me.MBrad(0)(0) = 0.953688
        Me.MBrad(1)(0) = -2.749E-02
        Me.MBrad(2)(0) = 1.284E-02
        Me.MBrad(0)(1) = -2.2677E-02
        Me.MBrad(1)(1) = 1.006379
        Me.MBrad(2)(1) = -2.1468E-02
        Me.MBrad(0)(2) = 6.528E-02
        Me.MBrad(1)(2) = 2.1618E-02
        Me.MBrad(2)(2) = 1.340903

        Me.MKries(0)(0) = 0.983939
        Me.MKries(1)(0) = -6.152E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -5.6002E-02
        Me.MKries(1)(1) = 1.00474
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 7.006E-02
        Me.MKries(1)(2) = 1.24E-03
        Me.MKries(2)(2) = 1.330918
    End Sub
    ''' <summary>
    ''' Inverse of E_To_D55: von Kries 1.08595×0.920847 ≈ 0.99999. Bradford (0)(2) is positive here
    ''' (0.010784) while it is negative in D65_To_E and D75_To_E, so a cell's sign cannot be
    ''' inferred from a neighbouring setter.
    ''' </summary>
    Private Sub D55_To_E()
        Me.MBrad(0)(0) = 1.021308
        Me.MBrad(1)(0) = 2.1962E-02
        Me.MBrad(2)(0) = 4.085E-03
        Me.MBrad(0)(1) = 1.3455E-02
        Me.MBrad(1)(1) = 0.977009
        Me.MBrad(2)(1) = -8.075E-03
        Me.MBrad(0)(2) = 1.0784E-02
        Me.MBrad(1)(2) = 2.161E-03
        Me.MBrad(2)(2) = 1.090481

        Me.MKries(0)(0) = 1.006527
        Me.MKries(1)(0) = 2.499E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 2.2756E-02
        Me.MKries(1)(1) = 0.998075
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 1.6037E-02
        Me.MKries(1)(2) = -5.05E-04
        Me.MKries(2)(2) = 1.08595
    End Sub
    ''' <summary>
    ''' Its Bradford (2)(2), 0.417348, is the largest of the _To_A setters.
    ''' </summary>
    Private Sub D50_To_A()
        Me.MBrad(0)(0) = 1.157264
        Me.MBrad(1)(0) = 0.11983
        Me.MBrad(2)(0) = -2.005E-02
        Me.MBrad(0)(1) = 8.7174E-02
        Me.MBrad(1)(1) = 0.922061
        Me.MBrad(2)(1) = 3.0403E-02
        Me.MBrad(0)(2) = -0.126938
        Me.MBrad(1)(2) = -4.5569E-02
        Me.MBrad(2)(2) = 0.417348

        Me.MKries(0)(0) = 1.052976
        Me.MKries(1)(0) = 2.0503E-02
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 0.186659
        Me.MKries(1)(1) = 0.983644
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -0.125633
        Me.MKries(1)(2) = -4.137E-03
        Me.MKries(2)(2) = 0.430762

    End Sub
    ''' <summary>
    ''' Its Bradford (2)(2), 1.446947, is the largest among the _To_C setters. The literal
    ''' −2.9580E-02 equals −2.958E-02, since the trailing zero does not change the Double.
    ''' </summary>
    Private Sub D50_To_C()
        Me.MBrad(0)(0) = 0.964813
        Me.MBrad(1)(0) = -1.6165E-02
        Me.MBrad(2)(0) = 1.7191E-02
        Me.MBrad(0)(1) = -1.6469E-02
        Me.MBrad(1)(1) = 0.994317
        Me.MBrad(2)(1) = -2.9580E-02
        Me.MBrad(0)(2) = 8.0692E-02
        Me.MBrad(1)(2) = 2.5774E-02
        Me.MBrad(2)(2) = 1.446947


        Me.MKries(0)(0) = 0.987122
        Me.MKries(1)(0) = -4.985E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -4.5378E-02
        Me.MKries(1)(1) = 1.003977
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 8.9662E-02
        Me.MKries(1)(2) = 1.004E-03
        Me.MKries(2)(2) = 1.431183

    End Sub
    Private Sub D50_To_D55()
        Me.MBrad(0)(0) = 0.981751
        Me.MBrad(1)(0) = -1.2159E-02
        Me.MBrad(2)(0) = 4.411E-03
        Me.MBrad(0)(1) = -9.617E-03
        Me.MBrad(1)(1) = 1.005251
        Me.MBrad(2)(1) = -7.265E-03
        Me.MBrad(0)(2) = 2.3309E-02
        Me.MBrad(1)(2) = 7.844E-03
        Me.MBrad(2)(2) = 1.119548


        Me.MKries(0)(0) = 0.993685
        Me.MKries(1)(0) = -2.444E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -2.2249E-02
        Me.MKries(1)(1) = 1.001949
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 2.4676E-02
        Me.MKries(1)(2) = 4.93E-04
        Me.MKries(2)(2) = 1.115894

    End Sub
    ''' <summary>
    ''' This matrix is the inverse of the one in D65_To_D50, within six-decimal rounding. Row 0 of
    ''' that Bradford matrix times column 0 of this one gives 1.047835×0.955556 +
    ''' 0.022897×(−0.028302) + (−0.050147)×0.012305 ≈ 1.000000. The von Kries (2)(2) cells give
    ''' 0.757788×1.319622 ≈ 0.99999, and D65_To_D55 with D55_To_D65 gives 0.845614×1.182565 ≈
    ''' 0.99999 in the same way. Treat X_To_Y and Y_To_X as linked: changing one matrix of such a
    ''' pair without the other breaks a round trip.
    ''' </summary>
    Private Sub D50_To_D65()
        Me.MBrad(0)(0) = 0.955556
        Me.MBrad(1)(0) = -2.8302E-02
        Me.MBrad(2)(0) = 1.2305E-02
        Me.MBrad(0)(1) = -2.3049E-02
        Me.MBrad(1)(1) = 1.009944
        Me.MBrad(2)(1) = -2.0494E-02
        Me.MBrad(0)(2) = 6.3197E-02
        Me.MBrad(1)(2) = 2.1018E-02
        Me.MBrad(2)(2) = 1.330084

        Me.MKries(0)(0) = 0.984494
        Me.MKries(1)(0) = -6.002E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -5.4637E-02
        Me.MKries(1)(1) = 1.004788
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 6.7667E-02
        Me.MKries(1)(2) = 1.21E-03
        Me.MKries(2)(2) = 1.319622
    End Sub
    Private Sub D50_To_D75()
        Me.MBrad(0)(0) = 0.936847
        Me.MBrad(1)(0) = -3.9129E-02
        Me.MBrad(2)(0) = 1.8781E-02
        Me.MBrad(0)(1) = -3.2442E-02
        Me.MBrad(1)(1) = 1.011771
        Me.MBrad(2)(1) = -3.1445E-02
        Me.MBrad(0)(2) = 9.5135E-02
        Me.MBrad(1)(2) = 3.1456E-02
        Me.MBrad(2)(2) = 1.501335

        Me.MKries(0)(0) = 0.977862
        Me.MKries(1)(0) = -8.569E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -7.8007E-02
        Me.MKries(1)(1) = 1.006836
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 0.102432
        Me.MKries(1)(2) = 1.727E-03
        Me.MKries(2)(2) = 1.485168
    End Sub
    ''' <summary>
    ''' Its von Kries columns 0 and 1 are almost the identity: (0)(0) is 1.000115, (1)(1) is
    ''' 0.999965, and the off-diagonal cells there are 0.0004 or less, matched by near-negatives in
    ''' E_To_D50 (4.4E-05 against −4.4E-05). Most of the change sits in column 2: (0)(2) is 0.042744
    ''' and (2)(2) is 1.211809, whose product with E_To_D50's 0.825207 is ≈ 0.99999.
    ''' </summary>
    Private Sub D50_To_E()
        Me.MBrad(0)(0) = 1.002553
        Me.MBrad(1)(0) = 9.691E-03
        Me.MBrad(2)(0) = 8.918E-03
        Me.MBrad(0)(1) = 3.624E-03
        Me.MBrad(1)(1) = 0.981912
        Me.MBrad(2)(1) = -1.6079E-02
        Me.MBrad(0)(2) = 3.5984E-02
        Me.MBrad(1)(2) = 1.0595E-02
        Me.MBrad(2)(2) = 1.220878

        Me.MKries(0)(0) = 1.000115
        Me.MKries(1)(0) = 4.4E-05
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 4.01E-04
        Me.MKries(1)(1) = 0.999965
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 4.2744E-02
        Me.MKries(1)(2) = -1.0E-05
        Me.MKries(2)(2) = 1.211809
    End Sub
    ''' <summary>
    ''' Its Bradford (2)(2), 0.342214, lies between those of D75_To_A (0.2788) and D55_To_A
    ''' (0.373005).
    ''' </summary>
    Private Sub E_To_A()
        Me.MBrad(0)(0) = 1.154755
        Me.MBrad(1)(0) = 0.110892
        Me.MBrad(2)(0) = -2.3397E-02
        Me.MBrad(0)(1) = 8.2246E-02
        Me.MBrad(1)(1) = 0.937839
        Me.MBrad(2)(1) = 3.6653E-02
        Me.MBrad(0)(2) = -0.138722
        Me.MBrad(1)(2) = -4.8732E-02
        Me.MBrad(2)(2) = 0.342214

        Me.MKries(0)(0) = 1.052848
        Me.MKries(1)(0) = 2.0457E-02
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = 0.186247
        Me.MKries(1)(1) = 0.983669
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -0.14081
        Me.MKries(1)(2) = -4.127E-03
        Me.MKries(2)(2) = 0.355469
    End Sub
    ''' <summary>
    ''' Like D55_To_C and D50_To_C, and unlike D75_To_C, both its (2)(2) cells exceed 1 (1.185066
    ''' and 1.181026).
    ''' </summary>
    Private Sub E_To_C()
        Me.MBrad(0)(0) = 0.962209
        Me.MBrad(1)(0) = -2.6032E-02
        Me.MBrad(2)(0) = 6.709E-03
        Me.MBrad(0)(1) = -1.9703E-02
        Me.MBrad(1)(1) = 1.012944
        Me.MBrad(2)(1) = -1.0744E-02
        Me.MBrad(0)(2) = 3.7905E-02
        Me.MBrad(1)(2) = 1.3088E-02
        Me.MBrad(2)(2) = 1.185066

        Me.MKries(0)(0) = 0.987012
        Me.MKries(1)(0) = -5.028E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -4.5772E-02
        Me.MKries(1)(1) = 1.004013
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 3.9174E-02
        Me.MKries(1)(2) = 1.014E-03
        Me.MKries(2)(2) = 1.181026
    End Sub
    Private Sub E_To_D65()
        Me.MBrad(0)(0) = 0.953167
        Me.MBrad(1)(0) = -3.8259E-02
        Me.MBrad(2)(0) = 2.612E-03
        Me.MBrad(0)(1) = -2.66E-02
        Me.MBrad(1)(1) = 1.028843
        Me.MBrad(2)(1) = -3.042E-03
        Me.MBrad(0)(2) = 2.3901E-02
        Me.MBrad(1)(2) = 9.415E-03
        Me.MBrad(2)(2) = 1.089399

        Me.MKries(0)(0) = 0.984385
        Me.MKries(1)(0) = -6.045E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -5.5029E-02
        Me.MKries(1)(1) = 1.004824
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 2.1116E-02
        Me.MKries(1)(2) = 1.22E-03
        Me.MKries(2)(2) = 1.088965
    End Sub
    Private Sub E_To_D50()
        Me.MBrad(0)(0) = 0.997754
        Me.MBrad(1)(0) = -9.768E-03
        Me.MBrad(2)(0) = -7.417E-03
        Me.MBrad(0)(1) = -4.163E-03
        Me.MBrad(1)(1) = 1.018316
        Me.MBrad(2)(1) = 1.3442E-02
        Me.MBrad(0)(2) = -2.9371E-02
        Me.MBrad(1)(2) = -8.549E-03
        Me.MBrad(2)(2) = 0.819186

        Me.MKries(0)(0) = 0.999887
        Me.MKries(1)(0) = -4.4E-05
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -3.93E-04
        Me.MKries(1)(1) = 1.000033
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -3.527E-02
        Me.MKries(1)(2) = 1.0E-05
        Me.MKries(2)(2) = 0.825207

    End Sub
    Private Sub E_To_D55()
        Me.MBrad(0)(0) = 0.979467
        Me.MBrad(1)(0) = -2.2009E-02
        Me.MBrad(2)(0) = -3.832E-03
        Me.MBrad(0)(1) = -1.3568E-02
        Me.MBrad(1)(1) = 1.02382
        Me.MBrad(2)(1) = 7.632E-03
        Me.MBrad(0)(2) = -9.659E-03
        Me.MBrad(1)(2) = -1.811E-03
        Me.MBrad(2)(2) = 0.91705

        Me.MKries(0)(0) = 0.993574
        Me.MKries(1)(0) = -2.488E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -2.2644E-02
        Me.MKries(1)(1) = 1.001984
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = -1.4684E-02
        Me.MKries(1)(2) = 5.03E-04
        Me.MKries(2)(2) = 0.920847

    End Sub
    Private Sub E_To_D75()
        Me.MBrad(0)(0) = 0.934355
        Me.MBrad(1)(0) = -4.9157E-02
        Me.MBrad(2)(0) = 7.91E-03
        Me.MBrad(0)(1) = -3.5658E-02
        Me.MBrad(1)(1) = 1.030889
        Me.MBrad(2)(1) = -1.1919E-02
        Me.MBrad(0)(2) = 5.0694E-02
        Me.MBrad(1)(2) = 1.8268E-02
        Me.MBrad(2)(2) = 1.229589

        Me.MKries(0)(0) = 0.977754
        Me.MKries(1)(0) = -8.612E-03
        Me.MKries(2)(0) = 0
        Me.MKries(0)(1) = -7.8398E-02
        Me.MKries(1)(1) = 1.006874
        Me.MKries(2)(1) = 0
        Me.MKries(0)(2) = 5.0039E-02
        Me.MKries(1)(2) = 1.738E-03
        Me.MKries(2)(2) = 1.225576
    End Sub

#End Region
#Region "Initiations"

    ''' <summary>
    ''' Builds a 13-row table in CalibrationPoint and returns that same array reference. A caller
    ''' that changes the returned rows therefore changes the field's contents too.
    ''' </summary>
    Private Function GetPT50Table() As Double()()

        ' ReDim without Preserve allocates a new array. A table returned by an earlier GetPT call
        ' keeps its own rows; only the field is repointed.
        ReDim Me.CalibrationPoint(12)
        ' Each row has four values, since New Double(3) gives indices 0 to 3. In all three tables
        ' the first column runs 500, 400, 300, 200, 100, 75, 60, 50, 40, 30, 20, 10, 5, so a given
        ' row index means the same first value in each table. As that value falls, the second
        ' column rises toward 100 and the fourth falls toward 0. The third column is 0 in the
        ' first row and in the last one or more rows, and negative in between.
        Me.CalibrationPoint(0) = New Double(3) {500, 90.9, 0, 59.9}
        ' Rows are unevenly spaced in the first column. Between rows 0 and 1 it drops by 100 while
        ' the fourth value falls 9.6 (59.9 to 50.3); between rows 11 and 12 it drops by 5 while
        ' the fourth value falls 0.7.
        Me.CalibrationPoint(1) = New Double(3) {400, 92.5, -2, 50.3}
        Me.CalibrationPoint(2) = New Double(3) {300, 93.7, -3, 39.4}
        Me.CalibrationPoint(3) = New Double(3) {200, 95.6, -3, 27.9}
        Me.CalibrationPoint(4) = New Double(3) {100, 97.3, -2.2, 14.7}
        Me.CalibrationPoint(5) = New Double(3) {75, 97.7, -1.6, 10.7}
        Me.CalibrationPoint(6) = New Double(3) {60, 98.1, -1.4, 8.6}
        Me.CalibrationPoint(7) = New Double(3) {50, 99, -1.4, 7.7}
        Me.CalibrationPoint(8) = New Double(3) {40, 99.3, -1.2, 6.2}
        Me.CalibrationPoint(9) = New Double(3) {30, 99.5, -0.9, 4.6}
        Me.CalibrationPoint(10) = New Double(3) {20, 99.7, -0.3, 2.9}
        Me.CalibrationPoint(11) = New Double(3) {10, 99.9, 0, 1.3}
        Me.CalibrationPoint(12) = New Double(3) {5, 99.99, 0, 0.6}

        Return Me.CalibrationPoint

    End Function
    ''' <summary>
    ''' Same layout and same first column as GetPT50Table. At every row the fourth value is lower
    ''' than in the PT50 table, for example 50.58 against 59.9 at 500 and 0.5 against 0.6 at 5.
    ''' </summary>
    Private Function GetPT40Table() As Double()()

        ' Allocates a fresh 13-element array exactly as GetPT50Table does, so the PT50 array
        ' returned earlier is left untouched. In this table the third column is most negative at
        ' row 2 (−2.66), and only rows 0, 11 and 12 hold 0.
        ReDim Me.CalibrationPoint(12)
        Me.CalibrationPoint(0) = New Double(3) {500, 91.76, 0, 50.58}
        Me.CalibrationPoint(1) = New Double(3) {400, 93.1, -2.08, 41.97}
        Me.CalibrationPoint(2) = New Double(3) {300, 94.28, -2.66, 32.64}
        Me.CalibrationPoint(3) = New Double(3) {200, 95.96, -2.43, 22.94}
        Me.CalibrationPoint(4) = New Double(3) {100, 97.45, -1.67, 12.13}
        Me.CalibrationPoint(5) = New Double(3) {75, 97.85, -1.21, 8.83}
        Me.CalibrationPoint(6) = New Double(3) {60, 98.25, -1.06, 7.1}
        Me.CalibrationPoint(7) = New Double(3) {50, 99.12, -1.17, 6.14}
        ' The third value here, −1.17, is more negative than row 6's −1.06 and row 8's −1, so the
        ' third column is not monotone between its zero ends.
        Me.CalibrationPoint(8) = New Double(3) {40, 99.42, -1, 4.94}
        Me.CalibrationPoint(9) = New Double(3) {30, 99.47, -0.75, 3.67}
        Me.CalibrationPoint(10) = New Double(3) {20, 99.7, -0.1, 2.31}
        Me.CalibrationPoint(11) = New Double(3) {10, 99.91, 0, 1.08}
        Me.CalibrationPoint(12) = New Double(3) {5, 99.99, 0, 0.5}

        Return Me.CalibrationPoint

    End Function
    ''' <summary>
    ''' Same layout again. At every row the fourth value is lower than in the PT40 table, for
    ''' example 28.45 against 50.58 at 500. The last row's second value reaches exactly 100.
    ''' </summary>
    Private Function GetPT20Table() As Double()()

        ' Here the third column is already 0 from row 10 on, three trailing zero rows against two
        ' in PT50 and PT40, and its most negative value, −2.72, comes at row 1 rather than row 2.
        ReDim Me.CalibrationPoint(12)
        Me.CalibrationPoint(0) = New Double(3) {500, 94.71, 0, 28.45}
        Me.CalibrationPoint(1) = New Double(3) {400, 95.68, -2.72, 22.87}
        Me.CalibrationPoint(2) = New Double(3) {300, 96.3, -2.66, 17.38}
        Me.CalibrationPoint(3) = New Double(3) {200, 97.27, -1.78, 11.96}
        Me.CalibrationPoint(4) = New Double(3) {100, 98.09, -0.99, 6.12}
        Me.CalibrationPoint(5) = New Double(3) {75, 98.49, -0.5, 3.8}
        ' The second value jumps from 98.49 to 99.54 here, the largest step between adjacent rows
        ' of this table, while the fourth value falls only from 3.8 to 3.58.
        Me.CalibrationPoint(6) = New Double(3) {60, 99.54, -0.63, 3.58}
        Me.CalibrationPoint(7) = New Double(3) {50, 99.56, -0.54, 2.6}
        Me.CalibrationPoint(8) = New Double(3) {40, 99.57, -0.47, 2.09}
        Me.CalibrationPoint(9) = New Double(3) {30, 99.59, -0.35, 1.55}
        Me.CalibrationPoint(10) = New Double(3) {20, 99.78, 0, 0.98}
        Me.CalibrationPoint(11) = New Double(3) {10, 99.98, 0, 0.54}
        ' Reading the fourth column across the three tables gives 59.9, 50.58 and 28.45 at first
        ' value 500, and 0.6, 0.5 and 0.15 at first value 5, so the PT tables keep their order at
        ' both ends.
        Me.CalibrationPoint(12) = New Double(3) {5, 100, 0, 0.15}

        Return Me.CalibrationPoint

    End Function

#End Region

#End Region

End Class
