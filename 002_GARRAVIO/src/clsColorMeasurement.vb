' Saves and loads a colour measurement as a netCDF file through clsNetCDF, reading settings from
' the frmFarbe window and writing them back to it. Two jagged arrays indexed as (point)(channel)
' hold the transmission data. Each channel becomes its own one-dimensional variable over a
' point_number dimension, and the window's list selections and observer angle become scalar
' variables. Sample name, operator, detector, timestamp and hashes of both arrays become text
' attributes. SetMyParent and SetMyParentWindow must both be assigned before either method runs,
' and GetDouble and SetDouble convert between a channel column and the per-point rows.
Option Strict Off
Option Explicit On

Friend Class clsColorMeasurement
    Implements IDisposable

    Private MyParent As frmUVIS = Nothing
    Private disposed As Boolean = False
    Private MyParentForm As GARRAVIO.frmFarbe = Nothing
    Private CI As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

#Region "Init"

    Friend WriteOnly Property SetMyParentWindow() As frmFarbe
        Set(ByVal value As frmFarbe)
            MyParentForm = value
        End Set
    End Property


    Friend Property SetMyParent() As frmUVIS
        Get
            SetMyParent = MyParent
        End Get

        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property


    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            IsDisposed = disposed
        End Get
    End Property

    Private Sub CleanUp()
        Try


        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub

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

    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)

        Try

            Dim S As String = "Class clsColorMeasurement, " & Caller & vbNewLine & e.ToString

            MyParent.WriteErrorM(S, e)

        Catch

        End Try

    End Sub

    Friend Sub New()
        MyBase.New()


        Try

        Catch ex As Exception
            Clipboard.SetText(ex.ToString)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Returns True once the file is closed, or False after logging a failure. The point count
    ''' comes from the outer array length and the channel count from row 0, e.g. Trans with 401 rows
    ''' of 3 values gives point_number 401 and variables transmission_0 to transmission_2.
    ''' </summary>
    Friend Function SaveColorMeasurement(ByRef Trans()() As Double, ByRef fTrans()() As Double, ByVal Path As String) As Boolean


        Try


            Dim c As String() = MyParent.GetCreationDate(False, False)

            Dim type_var As Integer = Nothing

            Dim cell_size_var As Integer = Nothing

            Dim interval_var As Integer = Nothing

            Dim observer_var As Integer = Nothing

            Dim light_var As Integer = Nothing

            Dim klett_var As Integer = Nothing

            Dim cell_material_var As Integer = Nothing

            Dim Trans_Ch_var() As Integer = Nothing

            Dim fTrans_Ch_var() As Integer = Nothing

            Dim DimensID As Integer = Nothing

            Dim netCDFDllVersion As String = String.Empty

            Dim Hash As String = String.Empty

            Dim Value As Single = Nothing

            ' The ID arrays are sized from row 1 while the loops below use row 0, so each array
            ' needs at least two points with the same channel count in both rows.
            ReDim Trans_Ch_var(Trans(1).GetUpperBound(0))
            ReDim fTrans_Ch_var(fTrans(1).GetUpperBound(0))

            Trans_Ch_var.Initialize()
            fTrans_Ch_var.Initialize()

            Using netCDF As New clsNetCDF

                netCDF.SetMyParent = MyParent

                ' An existing file is kept as Path.old, replacing any earlier backup, and removed
                ' so CDF_Create starts from an empty file.
                If System.IO.File.Exists(Path) = True Then

                    System.IO.File.Copy(Path, Path & ".old", True)
                    System.IO.File.Delete(Path)
                End If

                netCDFDllVersion = netCDF.DLL_Version

                netCDF.CDF_Create(Path, 0)

                netCDF.CDF_DefDim("point_number", Trans.GetUpperBound(0) + 1)

                DimensID = netCDF.DIM_ID

                ' Text attributes are written with VAR_ID -1; OpenColorMeasurement passes the same
                ' -1 to CDF_GetAttText to read them back.
                netCDF.VAR_ID = -1

                netCDF.CDF_PutTextATT(netCDFDllVersion, "netcdf_revision")
                netCDF.CDF_PutTextATT(c(0), "dataset_date_time_stamp")
                netCDF.CDF_PutTextATT(MyParent._MN_User.User_Name, "operator_name")
                netCDF.CDF_PutTextATT(MyParent._Geraet.Seriennummer, "detector_name")
                netCDF.CDF_PutTextATT(MyParentForm.txtProbe.Text.Trim, "sample_name")

                netCDF.CDF_PutTextATT(MyParentForm.txtICUMSA.Text.Trim, "icumsa_data")


                ' Each array is hashed through the parent and stored as hash_code_1 and
                ' hash_code_2.
                Hash = MyParent.CreateHash(Trans)

                netCDF.CDF_PutTextATT(Hash, "hash_code_1")

                Hash = MyParent.CreateHash(fTrans)

                netCDF.CDF_PutTextATT(Hash, "hash_code_2")

                'Dimension ist 0
                netCDF.X_Type = 5
                netCDF.DIM_ID = 0
                ' Dimensions 0 defines the following seven variables as single values with no
                ' dimension.
                netCDF.Dimensions = 0


                netCDF.CDF_DefVar("measurement_type")
                type_var = netCDF.VAR_ID

                netCDF.CDF_DefVar("cell_size")
                cell_size_var = netCDF.VAR_ID

                netCDF.CDF_DefVar("interval")
                interval_var = netCDF.VAR_ID

                ' The name obersver is also used by OpenColorMeasurement; both must stay identical
                ' or existing files can no longer be read.
                netCDF.CDF_DefVar("obersver")
                observer_var = netCDF.VAR_ID

                netCDF.CDF_DefVar("light_source")
                light_var = netCDF.VAR_ID

                netCDF.CDF_DefVar("klett_index")
                klett_var = netCDF.VAR_ID

                netCDF.CDF_DefVar("cell_type_index")
                cell_material_var = netCDF.VAR_ID



                ' From here each variable spans point_number, one per channel, named by its
                ' channel index formatted with CI.
                netCDF.DIM_ID = DimensID
                netCDF.Dimensions = 1

                For i As Integer = 0 To Trans(0).GetUpperBound(0)


                    netCDF.CDF_DefVar("transmission_" & i.ToString(CI).Trim)
                    Trans_Ch_var(i) = netCDF.VAR_ID

                Next

                For i As Integer = 0 To fTrans(0).GetUpperBound(0)
                    netCDF.CDF_DefVar("f_transmission_" & i.ToString(CI).Trim)
                    fTrans_Ch_var(i) = netCDF.VAR_ID
                Next

                ' All definitions come before CDF_EndDef and all values after it, following
                ' netCDF's define and data modes.
                netCDF.CDF_EndDef()

                'Dimension ist 0
                netCDF.X_Type = 5
                netCDF.DIM_ID = 0
                netCDF.Dimensions = 0


                ' Settings are stored as Single list indices, except the observer, which stores
                ' the angle itself: 2 when rbt2Grad is checked, otherwise 10.
                Value = CSng(MyParentForm.lstFarbmessung.SelectedIndex)
                netCDF.VAR_ID = type_var
                netCDF.CDF_PutSingle(Value)

                Value = CSng(MyParentForm.Get_First_Cuvette)
                netCDF.VAR_ID = cell_size_var
                netCDF.CDF_PutSingle(Value)

                Value = CSng(MyParentForm.lstIntegration.SelectedIndex)
                netCDF.VAR_ID = interval_var
                netCDF.CDF_PutSingle(Value)


                If MyParentForm.rbt2Grad.Checked Then
                    Value = 2
                Else
                    Value = 10
                End If

                netCDF.VAR_ID = observer_var
                netCDF.CDF_PutSingle(Value)

                Value = CSng(MyParentForm.lstLicht.SelectedIndex)
                netCDF.VAR_ID = light_var
                netCDF.CDF_PutSingle(Value)

                Value = CSng(MyParentForm.lstKlettFilter.SelectedIndex)
                netCDF.VAR_ID = klett_var
                netCDF.CDF_PutSingle(Value)

                Value = CSng(MyParentForm.lstCellMaterial.SelectedIndex)
                netCDF.VAR_ID = cell_material_var
                netCDF.CDF_PutSingle(Value)



                netCDF.DIM_ID = DimensID
                netCDF.Dimensions = 1

                For i As Integer = 0 To Trans(0).GetUpperBound(0)

                    netCDF.VAR_ID = Trans_Ch_var(i)

                    ' GetDouble extracts channel i across all points, so each variable receives
                    ' one value per point.
                    netCDF.CDF_PutSingle2(GetDouble(Trans, i))
                Next

                For i As Integer = 0 To fTrans(0).GetUpperBound(0)
                    netCDF.VAR_ID = fTrans_Ch_var(i)
                    netCDF.CDF_PutSingle2(GetDouble(fTrans, i))
                Next

                netCDF.CDF_Close()

            End Using

            Return True
        Catch ex As Exception
            WriteError("Function SaveColorMeasurement, Path = " & Path, ex)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Fills Trans and fTrans in place and sets the window's fields from a file written by
    ''' SaveColorMeasurement. The caller must size both arrays first, because the point count read
    ''' and the channel names looked up come from the arrays, not the file. A missing file returns
    ''' True with nothing changed; a file without measurement_type shows an error and returns False.
    ''' </summary>
    Friend Function OpenColorMeasurement(ByRef Trans()() As Double, ByRef fTrans()() As Double, ByVal Path As String) As Boolean


        Try

            Dim type_var As Integer = Nothing

            Dim cell_size_var As Integer = Nothing

            Dim interval_var As Integer = Nothing

            Dim observer_var As Integer = Nothing

            Dim light_var As Integer = Nothing

            Dim klett_var As Integer = Nothing

            Dim cell_material_var As Integer = Nothing

            Dim Trans_Ch_var() As Integer = Nothing

            Dim fTrans_Ch_var() As Integer = Nothing

            Dim DimensID As Integer = Nothing

            If System.IO.File.Exists(Path) = True Then

                Using netCDF As New clsNetCDF

                    netCDF.SetMyParent = MyParent

                    netCDF.CDF_Open(Path, 0)

                    type_var = netCDF.CDF_GetVarID("measurement_type")


                    If type_var < 0 Then

                        Windows.Forms.MessageBox.Show(MyParent._lang.GetLangVal("frmUVIS", "MessageBox WrongFile"), MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If


                    netCDF.VAR_ID = -1

                    MyParentForm.txtProbe.Text = netCDF.CDF_GetAttText(-1, "sample_name").Trim

                    MyParentForm.txtICUMSA.Text = netCDF.CDF_GetAttText(-1, "icumsa_data").Trim
                    ' The value not_set in the file is shown as an empty ICUMSA field.
                    If MyParentForm.txtICUMSA.Text = "not_set" Then MyParentForm.txtICUMSA.Text = String.Empty

                    'Dimension ist 0
                    netCDF.X_Type = 5
                    netCDF.DIM_ID = 0
                    netCDF.Dimensions = 0

                    cell_size_var = netCDF.CDF_GetVarID("cell_size")
                    interval_var = netCDF.CDF_GetVarID("interval")
                    observer_var = netCDF.CDF_GetVarID("obersver")
                    light_var = netCDF.CDF_GetVarID("light_source")
                    klett_var = netCDF.CDF_GetVarID("klett_index")
                    cell_material_var = netCDF.CDF_GetVarID("cell_type_index")

                    netCDF.DIM_ID = DimensID
                    netCDF.Dimensions = 1

                    ReDim Trans_Ch_var(Trans(0).GetUpperBound(0))

                    Trans_Ch_var.Initialize()

                    For i As Integer = 0 To Trans(0).GetUpperBound(0)


                        Trans_Ch_var(i) = netCDF.CDF_GetVarID("transmission_" & i.ToString(CI).Trim)

                    Next

                    ReDim fTrans_Ch_var(fTrans(0).GetUpperBound(0))

                    fTrans_Ch_var.Initialize()

                    For i As Integer = 0 To fTrans(0).GetUpperBound(0)
                        fTrans_Ch_var(i) = netCDF.CDF_GetVarID("f_transmission_" & i.ToString(CI).Trim)

                    Next


                    'Dimension ist 0
                    netCDF.X_Type = 5
                    netCDF.DIM_ID = 0
                    netCDF.Dimensions = 0

                    DimensID = netCDF.CDF_GetDimID("point_number")

                    Dim Wert As Integer = 0

                    Dim W As Single = netCDF.CDF_GetFloat(cell_size_var)

                    ' Under Option Strict Off the Single is converted to Integer by rounding, e.g.
                    ' 3.0 becomes 3.
                    Wert = W

                    ' The stored index maps to a cuvette size string, e.g. 3 sets "40"; a value
                    ' outside 0 to 5 leaves the current setting unchanged.
                    Select Case Wert

                        Case 0

                            MyParentForm.Set_First_Cuvette = "10"

                        Case 1
                            MyParentForm.Set_First_Cuvette = "14"

                        Case 2
                            MyParentForm.Set_First_Cuvette = "20"

                        Case 3
                            MyParentForm.Set_First_Cuvette = "40"

                        Case 4
                            MyParentForm.Set_First_Cuvette = "50"

                        Case 5
                            MyParentForm.Set_First_Cuvette = "2"
                    End Select

                    W = netCDF.CDF_GetFloat(observer_var)
                    Wert = W

                    ' Only a stored 2 selects rbt2Grad; any other value, including 10, selects
                    ' rbt10Grad.
                    If Wert = 2 Then
                        MyParentForm.rbt2Grad.Checked = True
                    Else
                        MyParentForm.rbt10Grad.Checked = True
                    End If

                    W = netCDF.CDF_GetFloat(type_var)
                    Wert = W


                    ' A stored index outside a list's range raises an exception, which is logged;
                    ' the method then returns False, leaving later fields and the arrays
                    ' unchanged.
                    MyParentForm.lstFarbmessung.SelectedIndex = Wert

                    W = netCDF.CDF_GetFloat(interval_var)
                    Wert = W

                    MyParentForm.lstIntegration.SelectedIndex = Wert

                    W = netCDF.CDF_GetFloat(light_var)
                    Wert = W

                    MyParentForm.lstLicht.SelectedIndex = Wert

                    W = netCDF.CDF_GetFloat(klett_var)
                    Wert = W

                    MyParentForm.lstKlettFilter.SelectedIndex = Wert

                    W = netCDF.CDF_GetFloat(cell_material_var)
                    Wert = W

                    MyParentForm.lstCellMaterial.SelectedIndex = Wert


                    netCDF.DIM_ID = DimensID
                    netCDF.Dimensions = 1


                    Dim Values() As Double = Nothing

                    For i As Integer = 0 To Trans(0).GetUpperBound(0)

                        ' Reads Trans.GetUpperBound(0)+1 values of channel i and writes them into
                        ' column i of every row through SetDouble.
                        Values = netCDF.CDF_GetFloat2(Trans_Ch_var(i), Trans.GetUpperBound(0) + 1)
                        SetDouble(Trans, Values, i)
                    Next

                    Dim fValues() As Double = Nothing

                    For i As Integer = 0 To fTrans(0).GetUpperBound(0)
                        fValues = netCDF.CDF_GetFloat2(fTrans_Ch_var(i), fTrans.GetUpperBound(0) + 1)
                        SetDouble(fTrans, fValues, i)

                    Next

                End Using

            End If

            Return True
        Catch ex As Exception
            WriteError("Function SaveColorMeasurement, Path = " & Path, ex)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Returns column i of the jagged array as a flat array with one entry per row, e.g. T =
    ''' {{1,2},{3,4},{5,6}} and i = 1 gives {2,4,6}. If a row is too short, the error is logged and
    ''' the remaining entries stay 0.
    ''' </summary>
    Private Function GetDouble(ByRef T()() As Double, ByVal i As Integer) As Double()

        Dim ret(T.GetUpperBound(0)) As Double
        Try
            For x As Integer = 0 To T.GetUpperBound(0)

                ret(x) = T(x)(i)

            Next

        Catch ex As Exception
            WriteError("Function GetDouble", ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Inverse of GetDouble: writes S(x) into T(x)(i) for each row x, so S needs at least as many
    ''' elements as T has rows. Returns False after logging if that or a row length fails; rows
    ''' already written keep their new values.
    ''' </summary>
    Private Function SetDouble(ByRef T()() As Double, ByRef S() As Double, ByVal i As Integer) As Boolean
        Try
            For x As Integer = 0 To T.GetUpperBound(0)

                T(x)(i) = S(x)

            Next

            Return True

        Catch ex As Exception
            WriteError("Function GetDouble", ex)
        End Try

        Return False
    End Function

End Class
