' Supplies fixed calibration tables, a 3x3 matrix transform for XYZ triples, a piecewise cube-root
' helper, a range test and a loader for a hashed, encrypted XML dataset, all as members of
' clsColor. The table getters and the conversion entry points work through class fields rather
' than locals: each table getter rebuilds CalibrationPoint, and each From_..._To_... function
' first runs its matching setup routine and then Calc, which writes the transformed triple into
' XYZ before it is returned. The dataset loader checks a hash trailer, decrypts the payload,
' round-trips it through a temporary XML file and can rewrite the source file in the same hashed,
' encrypted layout.
Imports System.Globalization
Imports System.Math
Imports System.Text
Imports GARRAVIO.Nano_Color_VB60_Class
Imports GARRAVIO.General
Imports GARRAVIO.General.Global_Variablen

Partial Friend Class clsColor
    Implements IDisposable

#Region "Variables"


#End Region

#Region "PT Data"

    ''' <summary>
    ''' Builds a 13-row table in which every row holds four numbers, the first column descending
    ''' from 500 to 5. The array is stored in the CalibrationPoint field as well as returned, so the
    ''' field afterwards points at this table whichever table was built before.
    ''' </summary>
    Private Function GetPT14Table() As Double()()

        ' ReDim allocates a fresh outer array, so a table returned by an earlier getter call keeps
        ' its rows; only the field is repointed. Indices 0 to 12 give 13 slots, each filled below.
        ReDim CalibrationPoint(12)
        CalibrationPoint(0) = New Double() {500, 96.01, 0, 20.68}
        CalibrationPoint(1) = New Double() {400, 96.92, -3.36, 15.99}
        CalibrationPoint(2) = New Double() {300, 97.11, -2.74, 13.23}
        CalibrationPoint(3) = New Double() {200, 97.85, -2.11, 9.04}
        CalibrationPoint(4) = New Double() {100, 98.43, -1.37, 4.74}
        CalibrationPoint(5) = New Double() {75, 98.51, -0.99, 3.45}
        CalibrationPoint(6) = New Double() {60, 98.56, -0.87, 2.77}
        CalibrationPoint(7) = New Double() {50, 99.52, -0.7, 2.19}
        CalibrationPoint(8) = New Double() {40, 99.57, -0.6, 1.76}
        CalibrationPoint(9) = New Double() {30, 99.6, -0.45, 1.31}
        CalibrationPoint(10) = New Double() {20, 99.8, 0, 0.82}
        CalibrationPoint(11) = New Double() {10, 99.96, 0, 0.33}
        CalibrationPoint(12) = New Double() {5, 100, 0, 0.1}
        Return (CalibrationPoint)

    End Function

    ''' <summary>
    ''' Same layout and row count as GetPT14Table, with the same first-column keys from 500 down to
    ''' 5 but different values in the other three columns.
    ''' </summary>
    Private Function GetPT10Table() As Double()()

        ReDim CalibrationPoint(12)
        CalibrationPoint(0) = New Double() {500, 96.16, 0, 15.24}
        CalibrationPoint(1) = New Double() {400, 96.55, -1.44, 12.41}
        CalibrationPoint(2) = New Double() {300, 96.95, -1.37, 9.46}
        CalibrationPoint(3) = New Double() {200, 97.8, -1.05, 6.61}
        CalibrationPoint(4) = New Double() {100, 98.24, -0.53, 3.65}
        CalibrationPoint(5) = New Double() {75, 98.31, -0.39, 2.66}
        CalibrationPoint(6) = New Double() {60, 98.65, -0.34, 2.14}
        CalibrationPoint(7) = New Double() {50, 99.59, -0.47, 1.87}
        CalibrationPoint(8) = New Double() {40, 99.7, -0.3, 1.51}
        CalibrationPoint(9) = New Double() {30, 99.9, -0.2, 1.12}
        CalibrationPoint(10) = New Double() {20, 99.96, -0.1, 0.82}
        CalibrationPoint(11) = New Double() {10, 100, 0, 0.22}
        CalibrationPoint(12) = New Double() {5, 100, 0, 0.05}
        Return (CalibrationPoint)

    End Function

#End Region

#Region "IOD Data"

    ''' <summary>
    ''' Builds a 17-row table of four numbers per row, first column descending from 100 to 1; the
    ''' other IOD getters use the same 17 keys, so a row index picks the same key in every IOD
    ''' table.
    ''' </summary>
    Private Function GetIod50Table() As Double()()

        ' ReDim to 16 yields indices 0 to 16, matching the 17 assignments below; adding a row
        ' means raising this bound too.
        ReDim CalibrationPoint(16)
        CalibrationPoint(0) = New Double() {100, 33.2, 59.4, 57}
        CalibrationPoint(1) = New Double() {90, 35.7, 59.2, 61.3}
        CalibrationPoint(2) = New Double() {80, 38.6, 58.3, 66.2}
        CalibrationPoint(3) = New Double() {70, 42.3, 56.4, 72.3}
        CalibrationPoint(4) = New Double() {60, 46.4, 53.7, 79}
        CalibrationPoint(5) = New Double() {50, 51.2, 49.4, 86.6}
        CalibrationPoint(6) = New Double() {40, 56.7, 43.3, 92.3}
        CalibrationPoint(7) = New Double() {30, 63.31, 34.8, 101.3}
        CalibrationPoint(8) = New Double() {20, 72.4, 21.1, 104.7}
        CalibrationPoint(9) = New Double() {15, 77.5, 12.2, 103.2}
        CalibrationPoint(10) = New Double() {10, 83.7, 1.9, 98.5}
        CalibrationPoint(11) = New Double() {7, 87.9, -5.3, 90.4}
        CalibrationPoint(12) = New Double() {5, 91.1, -10, 80.6}
        CalibrationPoint(13) = New Double() {4, 92.6, -12.1, 73.2}
        CalibrationPoint(14) = New Double() {3, 94.1, -13.4, 63.8}
        CalibrationPoint(15) = New Double() {2, 95.9, -13.4, 49.7}
        CalibrationPoint(16) = New Double() {1, 97.3, -11.7, 36.4}
        Return (CalibrationPoint)

    End Function

    ''' <summary>
    ''' Same 17 first-column keys as GetIod50Table with its own values in the remaining three
    ''' columns.
    ''' </summary>
    Private Function GetIod40Table() As Double()()

        ReDim CalibrationPoint(16)
        CalibrationPoint(0) = New Double() {100, 40.4, 54.2, 68.4}
        CalibrationPoint(1) = New Double() {90, 43, 53, 72.5}
        CalibrationPoint(2) = New Double() {80, 45.8, 51.3, 76.8}
        CalibrationPoint(3) = New Double() {70, 49.6, 48.3, 82.1}
        CalibrationPoint(4) = New Double() {60, 53.6, 44.8, 87.1}
        CalibrationPoint(5) = New Double() {50, 58, 39.9, 92.4}
        CalibrationPoint(6) = New Double() {40, 63, 33.6, 96}
        CalibrationPoint(7) = New Double() {30, 68.8, 25.4, 101}
        CalibrationPoint(8) = New Double() {20, 76.8, 13.1, 100.9}
        CalibrationPoint(9) = New Double() {15, 81.2, 5.6, 97.5}
        CalibrationPoint(10) = New Double() {10, 86.4, -2.8, 90.3}
        CalibrationPoint(11) = New Double() {7, 89.9, -8.1, 81}
        CalibrationPoint(12) = New Double() {5, 92.6, -11.2, 70.5}
        CalibrationPoint(13) = New Double() {4, 93.8, -12.3, 63.4}
        CalibrationPoint(14) = New Double() {3, 95.1, -12.8, 54.5}
        CalibrationPoint(15) = New Double() {2, 96.5, -12, 41.7}
        CalibrationPoint(16) = New Double() {1, 97.7, -5.6, 30.1}
        Return (CalibrationPoint)

    End Function

    ''' <summary>
    ''' Same key column and shape as the other IOD tables; only the last three values per row
    ''' differ.
    ''' </summary>
    Private Function GetIod20Table() As Double()()

        ReDim CalibrationPoint(16)
        CalibrationPoint(0) = New Double() {100, 54.7, 43.9, 91.3}
        CalibrationPoint(1) = New Double() {90, 57.6, 40.7, 94.9}
        CalibrationPoint(2) = New Double() {80, 60.2, 36.8, 97.9}
        CalibrationPoint(3) = New Double() {70, 64.1, 32, 101.6}
        CalibrationPoint(4) = New Double() {60, 67.6, 26.9, 103.3}
        CalibrationPoint(5) = New Double() {50, 71.6, 20.8, 103.9}
        CalibrationPoint(6) = New Double() {40, 75.5, 14.3, 103.4}
        CalibrationPoint(7) = New Double() {30, 79.7, 6.6, 100.4}
        CalibrationPoint(8) = New Double() {20, 85.5, -2.9, 93.3}
        CalibrationPoint(9) = New Double() {15, 88.6, -7.7, 86.1}
        CalibrationPoint(10) = New Double() {10, 91.8, -12.1, 73.8}
        CalibrationPoint(11) = New Double() {7, 94, -13.7, 62.2}
        CalibrationPoint(12) = New Double() {5, 95.7, -13.6, 50.4}
        CalibrationPoint(13) = New Double() {4, 96.2, -12.8, 43.7}
        CalibrationPoint(14) = New Double() {3, 97.1, -11.5, 35.8}
        CalibrationPoint(15) = New Double() {2, 97.8, -9.2, 25.8}
        CalibrationPoint(16) = New Double() {1, 98.5, -6.7, 17.6}
        Return (CalibrationPoint)

    End Function

    ''' <summary>
    ''' Same key column and shape as the other IOD tables, again replacing CalibrationPoint.
    ''' </summary>
    Private Function GetIod14Table() As Double()()

        ReDim CalibrationPoint(16)
        CalibrationPoint(0) = New Double() {100, 64.8, 32.1, 102.2}
        CalibrationPoint(1) = New Double() {90, 67.1, 28.8, 103.6}
        CalibrationPoint(2) = New Double() {80, 70.2, 24.4, 104.3}
        CalibrationPoint(3) = New Double() {70, 73.1, 19.7, 106.6}
        CalibrationPoint(4) = New Double() {60, 75.7, 15, 103.7}
        CalibrationPoint(5) = New Double() {50, 78.8, 9.7, 102.4}
        CalibrationPoint(6) = New Double() {40, 82.5, 3.9, 100.1}
        CalibrationPoint(7) = New Double() {30, 86, -2.1, 95.2}
        CalibrationPoint(8) = New Double() {20, 90, -8.7, 84.7}
        CalibrationPoint(9) = New Double() {15, 92.5, -11.8, 75.3}
        CalibrationPoint(10) = New Double() {10, 94.5, -13.4, 61.7}
        CalibrationPoint(11) = New Double() {7, 96.1, -13.2, 49.9}
        CalibrationPoint(12) = New Double() {5, 97.2, -11.8, 39.8}
        CalibrationPoint(13) = New Double() {4, 97.5, -10.5, 33.4}
        CalibrationPoint(14) = New Double() {3, 98.5, -9, 27.2}
        CalibrationPoint(15) = New Double() {2, 98.8, -6.7, 19.8}
        CalibrationPoint(16) = New Double() {1, 99.4, -4.7, 13.7}
        Return (CalibrationPoint)

    End Function

    ''' <summary>
    ''' Last of the IOD tables; like the others it overwrites the CalibrationPoint field before
    ''' returning it.
    ''' </summary>
    Private Function GetIod10Table() As Double()()

        ReDim CalibrationPoint(16)

        CalibrationPoint(0) = New Double() {100, 71.3, 21.7, 104.3}
        CalibrationPoint(1) = New Double() {90, 72.6, 18.5, 103.5}
        CalibrationPoint(2) = New Double() {80, 74.9, 14.8, 103.3}
        CalibrationPoint(3) = New Double() {70, 77.7, 10.5, 102.5}
        CalibrationPoint(4) = New Double() {60, 80.3, 6.2, 100.7}
        CalibrationPoint(5) = New Double() {50, 82.9, 1.4, 97.5}
        CalibrationPoint(6) = New Double() {40, 85.7, -3, 93.8}
        CalibrationPoint(7) = New Double() {30, 88, -7.6, 86.6}
        CalibrationPoint(8) = New Double() {20, 91.8, -12.2, 73.9}
        CalibrationPoint(9) = New Double() {15, 93.5, -13.6, 64}
        CalibrationPoint(10) = New Double() {10, 95.1, -13.4, 50.8}
        CalibrationPoint(11) = New Double() {7, 96.4, -12.4, 39.6}
        CalibrationPoint(12) = New Double() {5, 97, -10.5, 30.4}
        CalibrationPoint(13) = New Double() {4, 97.8, -9.3, 25.8}
        CalibrationPoint(14) = New Double() {3, 98.4, -7.8, 20.2}
        CalibrationPoint(15) = New Double() {2, 99, -5.8, 14.2}
        CalibrationPoint(16) = New Double() {1, 99.2, -4, 9.7}

        Return CalibrationPoint

    End Function

#End Region

#Region "Matrix Routines"

    ''' <summary>
    ''' Multiplies the MBrad 3x3 jagged matrix by the column vector (x, y, z), row by row. A new
    ''' three-element array is returned each call, so earlier results are not altered.
    ''' </summary>
    Private Function CalcBradford(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Double()

        Dim XYZ(2) As Double
        XYZ(0) = MBrad(0)(0) * x + MBrad(0)(1) * y + MBrad(0)(2) * z
        XYZ(1) = MBrad(1)(0) * x + MBrad(1)(1) * y + MBrad(1)(2) * z
        XYZ(2) = MBrad(2)(0) * x + MBrad(2)(1) * y + MBrad(2)(2) * z
        Return (XYZ)

    End Function

    ''' <summary>
    ''' Identical arithmetic to CalcBradford but with the MKries matrix; the two differ only in
    ''' which field supplies the coefficients.
    ''' </summary>
    Private Function CalcVonKries(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Double()

        Dim XYZ(2) As Double
        XYZ(0) = MKries(0)(0) * x + MKries(0)(1) * y + MKries(0)(2) * z
        XYZ(1) = MKries(1)(0) * x + MKries(1)(1) * y + MKries(1)(2) * z
        XYZ(2) = MKries(2)(0) * x + MKries(2)(1) * y + MKries(2)(2) * z
        Return (XYZ)

    End Function

    ''' <summary>
    ''' Chooses the matrix from the IsBradford setting on the parent at every call, so changing that
    ''' setting affects the next conversion without any reset. The result goes to the XYZ field,
    ''' which the From_..._To_... functions then return.
    ''' </summary>
    Private Sub Calc(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)

        If MyParent._Color_Settings.IsBradford = True Then
            XYZ = CalcBradford(X, Y, Z)
        Else
            XYZ = CalcVonKries(X, Y, Z)
        End If

    End Sub

#End Region

#Region "FormelLab"

    ''' <summary>
    ''' Piecewise function of a single value: cube root above the threshold, straight line below it.
    ''' For A = 0.125 the result is 0.5; for A = 0.008 it is 7.787037037 * 0.008 + 0.1379310345,
    ''' about 0.2002.
    ''' </summary>
    Private Function FormelLAB(ByVal A As Double) As Double

        ' -9999 is returned only when the Try block throws, after the error is logged, so callers
        ' can tell that sentinel apart from any normal result.
        Dim Wert As Double = -9999
        Try
            ' At A = 0 the linear branch gives 0.1379310345, so the output stays positive for zero
            ' and small inputs, and negative inputs also take the linear branch and avoid the
            ' fractional power.
            If A > 0.0088564516 Then
                Wert = A ^ (1 / 3)
            Else
                Wert = 7.787037037 * A + 0.1379310345
            End If
        Catch Ex As Exception
            WriteError("Function FormelLAB, A = " & A.ToString(CI), Ex)
        End Try
        Return Wert

    End Function

#End Region

#Region "Between Routine"

    ''' <summary>
    ''' True for values from 0.4 to 0.6 with both ends included: 0.4 and 0.6 return True, 0.39 and
    ''' 0.61 return False.
    ''' </summary>
    Private Shared Function IsBetween(ByVal Wert As Double) As Boolean

        If Wert < 0.4 Or Wert > 0.6 Then
            Return False
        Else
            Return True
        End If

    End Function

#End Region

#Region "Dataset"

    ''' <summary>
    ''' Loads a file laid out as payload, three U+0001 characters, then a hash of the payload. When
    ''' the hash matches, the payload is decrypted, parsed as XML into a DataSet and, if SaveNew is
    ''' True, written back to Path in the same layout.
    ''' </summary>
    Private Function GetDataset2(ByVal Path As String, ByVal SaveNew As Boolean) As DataSet

        Dim Encoder As Encoding
        Dim Decoder As String
        Dim CheckString As String
        Dim OldText As String
        Dim TransformText As String
        Dim NewPath As String
        Dim StartPosition As Integer

        Try

            ' Reading, the temporary XML file and writing back all use this one code page, so the
            ' hashed text and the decrypted XML are handled identically on each pass.
            Encoder = Encoding.GetEncoding("windows-1252")
            OldText = MyParent._Writer.ReadText(Path, IO.FileMode.Open, Encoder)

            CheckString = ChrW(1) & ChrW(1) & ChrW(1)
            ' The first occurrence of the marker splits the text. For "PAYLOAD" followed by the
            ' marker and "HASH", StartPosition is 7, the trailer is Substring(10) = "HASH" and
            ' Remove(7) leaves "PAYLOAD".
            StartPosition = OldText.IndexOf(CheckString, StringComparison.CurrentCulture)
            ' A file without the marker is rejected with a beep and Nothing, before any decryption
            ' is tried.
            If StartPosition < 0 Then
                System.Media.SystemSounds.Hand.Play() : Return Nothing
            End If
            TransformText = OldText.Substring(StartPosition + 3)
            OldText = OldText.Remove(StartPosition)

            ' The hash is taken over the still-encrypted payload; the write-back branch below
            ' hashes the encrypted text too, so both sides agree.
            Decoder = MyParent.CreateHash(OldText)

            If TransformText <> Decoder Then
                System.Media.SystemSounds.Hand.Play() : Return Nothing
            Else
                ' The encryptor works through properties: set the input, call Decrypt, then read
                ' the output, in that order.
                MyParent._Encryptor.Set_Data = OldText
                MyParent._Encryptor.Decrypt()
                OldText = MyParent._Encryptor.Get_Data
            End If

            ' The decrypted text passes through a fixed temporary file under Data_Path because the
            ' XML reader is given a path, not a string.
            NewPath = frmUVIS.Data_Path & "\cielab\tmp.xml"

            MyParent._Writer.SaveText(OldText, NewPath, IO.FileMode.Create, Encoder)

            Using MyDataset As New DataSet
                MyDataset.Locale = CI
                MyParent._Writer.Reset_XML_Counter()
                MyParent._Writer.DS_Read_XML(NewPath, MyDataset, Encoder)
                ' The temporary file is removed as soon as it has been parsed, so the decrypted
                ' text stays on disk only briefly.
                IO.File.Delete(NewPath)

                ' Re-serialises the parsed DataSet, then repeats the read path in reverse:
                ' encrypt, hash the encrypted text, append marker and hash, and overwrite the
                ' original file.
                If SaveNew = True Then

                    ' The same temporary path is reused for the save and deleted right after its
                    ' text is read back.
                    MyParent._Writer.DS_Save_XML(NewPath, MyDataset, Encoder)
                    OldText = MyParent._Writer.ReadText(NewPath, IO.FileMode.Open, Encoder)
                    IO.File.Delete(NewPath)
                    MyParent._Encryptor.Set_Data = OldText
                    MyParent._Encryptor.Encrypt()
                    OldText = MyParent._Encryptor.Get_Data
                    Decoder = MyParent.CreateHash(OldText)
                    OldText &= CheckString
                    OldText &= Decoder

                    ' FileMode.Create replaces the whole source file, so a failure past this point
                    ' leaves whatever the writer produced.
                    MyParent._Writer.SaveText(OldText, Path, IO.FileMode.Create, Encoder)

                End If

                Return (MyDataset)

            End Using

        Catch Ex As Exception
            ' Any exception, including a missing file or a failed parse, is logged with the path
            ' and turns into Nothing, the same value the hash and marker checks give.
            WriteError("Function GetDataset, Path = " & Path, Ex) : Return Nothing
        End Try

    End Function

#End Region

#Region "Methods"

    ''' <summary>
    ''' Runs A_To_C before Calc, so Calc works with whatever that setup prepares; the returned array
    ''' is the XYZ field just assigned by Calc.
    ''' </summary>
    Friend Function From_A_To_C(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        A_To_C()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    ''' <summary>
    ''' Each From_..._To_... function follows the same setup-then-Calc order; calling Calc on its
    ''' own would reuse whatever setup ran last.
    ''' </summary>
    Friend Function From_A_To_D65(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        A_To_D65()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_A_To_D50(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        A_To_D50()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_A_To_D55(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        A_To_D55()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_A_To_D75(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        A_To_D75()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    ''' <summary>
    ''' Same pattern with A_To_E; the result is replaced in XYZ by the next conversion, though this
    ''' returned array is left unchanged.
    ''' </summary>
    Friend Function From_A_To_E(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        A_To_E()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    ''' <summary>
    ''' Reverse direction from C; the pattern is unchanged, and only the setup routine differs.
    ''' </summary>
    Friend Function From_C_To_A(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        C_To_A()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_C_To_D65(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        C_To_D65()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_C_To_D50(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        C_To_D50()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_C_To_D55(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        C_To_D55()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_C_To_D75(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        C_To_D75()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_C_To_E(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        C_To_E()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    ''' <summary>
    ''' Conversions out of D65 follow the same order: D65_To_A first, then Calc on the inputs.
    ''' </summary>
    Friend Function From_D65_To_A(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        D65_To_A()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_D65_To_C(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        D65_To_C()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    Friend Function From_D65_To_D50(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        D65_To_D50()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

    ''' <summary>
    ''' Last of the D65 conversions; like every function in this region it returns the XYZ field
    ''' rather than a local copy.
    ''' </summary>
    Friend Function From_D65_To_D55(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Double()

        D65_To_D55()
        Calc(X, Y, Z)
        Return (XYZ)

    End Function

#End Region

End Class
