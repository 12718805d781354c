' Loads a saved NetCDF scan file back into frmUVIS, creating one _Scans entry for each stored scan
' index. OpenScan first reads file-wide settings and attributes. Then, for each index that has a
' point_number_N dimension, it reads the points and the peak and display parameters, clamps them,
' and passes the points to CreateScan before writing the metadata onto the entry at
' _Scan_Values.PresentScan. A second pass over the still open file fills zero lines through
' ScanReadZeroLine, reads labels and integrals, and sets GUIDs. After the file is closed, zero
' values are recalculated, the scans are drawn and, when saved peaks were found, the analysis
' runs. Ids and values are passed between the passes in local arrays indexed by the scan number in
' the file.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Math
Imports System.Data.OracleClient

Partial Friend Class frmUVIS
	Inherits System.Windows.Forms.Form

    '''''''''''''''''''''''''''''''''''''''''''''
    'LÄDT EIN gespeichertes UVIS-FILE IN EIN SCAN- FENSTER
    ' DAS ÖFFNEN GESCHIEHT in NetCDF-Format
    '''''''''''''''''''''''''''''''''''''''''''''
	Private Sub OpenScan(ByVal LoadPath As String)
        ''''''''''''''''''''''''''''''''
        'OPEN NetCDF
        ''''''''''''''''''''''''''''''''

        Dim HasSavedPeaks As Boolean = False
        ' Filled only when the file exists; its FullName becomes PresentFileName on every scan
        ' loaded from this file.
        Dim F_File_Info As IO.FileInfo = Nothing
        ' Variable id of scan_scaling_factor_N for each scan index.
        Dim scalingidx() As Integer = Nothing

#Region "ScanValues"

        ' True at index N only when the file has a point_number_N dimension; all three per-scan
        ' loops skip indices where this is False.
        Dim validdim() As Boolean

        ' Scaling factor for each scan index, copied to ScalingFactor of the created scan.
        Dim fScale_Factor() As Double = Nothing

        ' Sixteen peak and display parameters per scan index, in the same slot order as absidx;
        ' filled from the file or from defaults, then clamped.
        Dim absvalues()() As Double = Nothing

        Dim scale As Double

        ' Two ids per scan index: slot 0 is the _Scans index of the created scan, slot 1 is the
        ' zero_point_number_N dimension id or -1. ScanReadZeroLine, the GUID loop and the
        ' CalculateZeroValues loop all rely on these.
        Dim dimID()() As Integer = Nothing

        ' NetCDF variable ids for the sixteen per-scan parameters; an id above zero means the
        ' stored value is read, anything else means a default is used.
        Dim absidx()() As Integer = Nothing
        ' Either 10 or 25 per scan index, depending on whether x_resolution_N exists; 25 routes
        ' the points through clsScanNormalizer.
        Dim xresolution() As Integer = Nothing
        ' label_number_N dimension id per scan index, or -1; the whole array is handed to
        ' ReadScanLabels.
        Dim lbldimID() As Integer = Nothing
        ' integral_number_N dimension id per scan index, or -1; the whole array is handed to
        ' ReadScanIntegrals.
        Dim intdimID() As Integer = Nothing

        ' Variable id of x_resolution_N; only whether it is above zero is tested, its stored value
        ' is never read.
        Dim xresidx() As Integer = Nothing

        ' Abscissa and ordinate points of the scan currently being read, replaced for each index.
        Dim Scan_Temp_X() As Double = Nothing
        Dim Scan_Temp_Y() As Double = Nothing

#End Region

        'Dimensionen und Variablen für die Messdaten
        Try

            ' Loads every valid scan of the netCDF file into _Scans, then reads zero lines, labels
            ' and integrals, draws the scans and runs the analysis if HasSavedPeaks is set. A
            ' missing file does nothing.
            If File.Exists(LoadPath) Then

                ' Taken before reading so every scan can record the full path of the file it came
                ' from.
                F_File_Info = New FileInfo(LoadPath)

                ' Using disposes the reader even when an Exit Sub below leaves early, and the
                ' outer Finally still runs in that case.
                Using mycdf As New clsNetCDF

                    With mycdf
                        ' The reader is given this form as parent before the file is opened.
                        .SetMyParent = Me
                        .CDF_Open(LoadPath, Nothing)
                        Dim numberofscans As Integer

                        ' number_of_scans is required; a negative variable id is treated as a
                        ' wrong file and aborts with a localized error box.
                        numberofscans = .CDF_GetVarID("number_of_scans")

                        If numberofscans < 0 Then

                            Windows.Forms.MessageBox.Show(_lang.GetLangVal("frmUVIS", "MessageBox WrongFile"), _lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If

                        ' The stored count minus one becomes the highest scan index: a count of 3
                        ' gives scale 2, so indices 0, 1 and 2 are probed. A count below 1 makes
                        ' scale negative and aborts.
                        scale = .CDF_GetFloat(numberofscans)
                        scale = scale - 1
                        If scale < 0 Then

                            Windows.Forms.MessageBox.Show(_lang.GetLangVal("frmUVIS", "MessageBox WrongFile"), _lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub

                        End If

                        'Falls mehrere Scans in einem File abgespeichert sind
                        .VAR_ID = -1
                        ' Hold the dimension name and id for each probe in the loop below.
                        Dim z As Integer = -99
                        Dim c As String = String.Empty
                        Dim gotguid As Boolean = False
                        Dim fileguid As String = String.Empty

                        ' guid_0 is read first and guid_0_0, if present, overwrites it, so
                        ' guid_0_0 wins; both values are trimmed.
                        If .CDF_HasAtt("guid_0", -1) Then

                            fileguid = .CDF_GetAttText(-1, "guid_0").Trim

                        End If

                        If .CDF_HasAtt("guid_0_0", -1) Then

                            fileguid = .CDF_GetAttText(-1, "guid_0_0").Trim

                        End If

                        ' A missing or blank GUID leaves gotguid False, and every loaded scan then
                        ' gets "---" as GUID in the second pass.
                        If Not (fileguid = String.Empty) Then

                            gotguid = True

                        End If

                        ' One flag for each index from 0 to scale.
                        ReDim validdim(CInt(scale))

                        Dim scanexists As Integer = 0

                        ' Indices need not be contiguous: with number_of_scans 3 but only
                        ' point_number_0 and point_number_2 present, index 1 is marked invalid and
                        ' skipped everywhere below.
                        For scanexists = 0 To CInt(scale)

                            c = "point_number_" & scanexists.ToString(CI).Trim
                            z = .CDF_GetDimID(c)

                            If z < 0 Then

                                validdim(scanexists) = False

                            Else

                                validdim(scanexists) = True

                            End If

                        Next
#Region "Attributes"

                        ' File-wide attributes are read once and copied onto every scan loaded
                        ' from this file.
                        Dim data_owner As String = .CDF_GetAttText(-1, "dataset_owner").Trim
                        Dim operator_name As String = .CDF_GetAttText(-1, "operator_name").Trim
                        Dim company_name As String = .CDF_GetAttText(-1, "company_name").Trim
                        Dim data_orig_name As String = .CDF_GetAttText(-1, "file_name").Trim
                        Dim data_detectorname As String = .CDF_GetAttText(-1, "detector_name").Trim
                        Dim data_modified As String = .CDF_GetAttText(-1, "last_modified").Trim


                        ' Overwritten for each scan in the read loop; an empty value later becomes
                        ' ParentScan "-1" or Derivation 0.
                        Dim parentscan As String = String.Empty
                        Dim derivation As String = String.Empty

#End Region

#Region "Variables"

                        'Variables

                        'Interval X und Y Werte abfragen und speichern
                        numberofscans = .CDF_GetVarID("interval_x")
                        ' Axis start, end and interval values go straight into _Scan_Settings,
                        ' replacing what it held before.
                        _Scan_Settings.Interval_X = .CDF_GetFloat(numberofscans)

                        numberofscans = .CDF_GetVarID("interval_y")
                        _Scan_Settings.Interval_Y = .CDF_GetFloat(numberofscans)

                        'Start_Value_X und Y Werte abfragen und speichern
                        numberofscans = .CDF_GetVarID("start_value_x")
                        _Scan_Settings.Start_Value_X = .CDF_GetFloat(numberofscans)

                        numberofscans = .CDF_GetVarID("start_value_y")
                        _Scan_Settings.Start_Value_Y = .CDF_GetFloat(numberofscans)

                        'End_Value_X und Y Werte abfragen und speichern
                        numberofscans = .CDF_GetVarID("end_value_x")
                        _Scan_Settings.End_Value_X = .CDF_GetFloat(numberofscans)

                        numberofscans = .CDF_GetVarID("end_value_y")
                        _Scan_Settings.End_Value_Y = .CDF_GetFloat(numberofscans)

                        numberofscans = .CDF_GetVarID("auto_scale_x")
                        Dim temp As Double = 99
                        temp = .CDF_GetFloat(numberofscans)
                        ' A negative stored value switches automatic scaling on for that axis, and
                        ' zero or a positive value switches it off; y follows the same rule below.
                        If temp < 0 Then

                            _Scan_Settings.Automatic_Scale_X = True

                        Else

                            _Scan_Settings.Automatic_Scale_X = False

                        End If


                        numberofscans = .CDF_GetVarID("auto_scale_y")
                        temp = .CDF_GetFloat(numberofscans)
                        If temp < 0 Then

                            _Scan_Settings.Automatic_Scale_Y = True

                        Else

                            _Scan_Settings.Automatic_Scale_Y = False

                        End If


                        numberofscans = .CDF_GetVarID("show_as_transmission")

                        ' Same value as scale, used as the Integer upper bound for the per-scan
                        ' arrays and loops.
                        Dim howmanyscans As Integer = CInt(scale)
                        Dim exptitle As String = String.Empty
                        Dim comment As String = String.Empty
                        Dim sampleID As String = String.Empty
                        Dim sample_name As String = String.Empty
                        Dim samp_amount As String = String.Empty

                        Dim hash_id As String = String.Empty

                        Dim softwareversion As String = String.Empty

                        ' Arrays are sized to the highest index, so invalid indices keep default
                        ' entries that are never used.
                        ReDim scalingidx(howmanyscans), fScale_Factor(howmanyscans)

                        ' Reused for each scan in turn; -1 means not read yet.
                        Dim abscissaidx As Integer = -1
                        Dim ordinateidx As Integer = -1
                        Dim runtimeidx As Integer = -1
                        Dim hashcodeidx As Integer = -1
                        Dim acqtime As Double = -1
                        Dim scantimestamp As Double = -1
                        Dim timestampidx As Integer = -1

                        ' Each scan index gets its own sixteen-slot id row, sixteen-slot value row
                        ' and two-slot dimID row, created in the loop below.
                        ReDim absidx(howmanyscans), absvalues(howmanyscans), dimID(howmanyscans)

                        For arrayidx As Integer = 0 To howmanyscans
                            absidx(arrayidx) = New Integer(15) {}
                            absvalues(arrayidx) = New Double(15) {}
                            dimID(arrayidx) = New Integer(1) {}
                        Next

                        absidx.Initialize()
                        absvalues.Initialize()
                        dimID.Initialize()

                        ' Sized like the other per-scan arrays so that any valid index can be
                        ' stored.
                        ReDim lbldimID(howmanyscans), intdimID(howmanyscans), xresidx(howmanyscans), xresolution(howmanyscans)

                        lbldimID.Initialize()
                        intdimID.Initialize()
                        xresidx.Initialize()
                        xresolution.Initialize()

                        ' One general title for the whole file, copied to GeneralExperimentTitle
                        ' of every scan.
                        Dim scantitle As String = String.Empty
                        scantitle = .CDF_GetAttText(-1, "general_experiment_title").Trim

                        ' First pass: for each valid index, read attributes, points and
                        ' parameters, then create and fill the scan.
                        For scanexists = 0 To howmanyscans

                            If validdim(scanexists) Then

                                'kurze experiment_scan - Bezeichnung
                                'Attribute
                                exptitle = .CDF_GetAttText(-1, "experiment_title_" & scanexists.ToString(CI))
                                ' Per-scan text attributes are named with the scan index as suffix
                                ' and are trimmed when written to the scan.
                                comment = .CDF_GetAttText(-1, "sample_id_comments_" & scanexists.ToString(CI))
                                sampleID = .CDF_GetAttText(-1, "sample_id_" & scanexists.ToString(CI))
                                sample_name = .CDF_GetAttText(-1, "sample_name_" & scanexists.ToString(CI))
                                samp_amount = .CDF_GetAttText(-1, "sample_amount_" & scanexists.ToString(CI))
                                softwareversion = .CDF_GetAttText(-1, "software_version_" & scanexists.ToString(CI))

                                'Variable 
                                scalingidx(scanexists) = .CDF_GetVarID("scan_scaling_factor_" & scanexists.ToString(CI))

                                'Attribute
                                parentscan = .CDF_GetAttText(-1, "parent_scan_" & scanexists.ToString(CI)).Trim
                                derivation = .CDF_GetAttText(-1, "derivation_" & scanexists.ToString(CI)).Trim


                                'Variable 
                                fScale_Factor(scanexists) = CInt(.CDF_GetFloat(scalingidx(scanexists)))

                                'scan timestamp
                                timestampidx = .CDF_GetVarID("time_stamp_" & scanexists.ToString(CI))

                                'Variable 
                                scantimestamp = .CDF_GetFloat(timestampidx)

                                'actual runtime
                                runtimeidx = .CDF_GetVarID("actual_run_time_length_" & scanexists.ToString(CI))

                                'Variable 
                                acqtime = .CDF_GetFloat(runtimeidx)

                                'Variable absvalues-Array
                                abscissaidx = .CDF_GetVarID("abs_values_" & scanexists.ToString(CI))

                                'Variable hash_code_index
                                hashcodeidx = .CDF_GetVarID("data_hash_code_" & scanexists.ToString(CI))

                                ' The hash_string attribute of data_hash_code_N is read only when
                                ' that variable id is above zero; otherwise the scan is created
                                ' with an empty hash.
                                If hashcodeidx > 0 Then
                                    hash_id = .CDF_GetAttText(hashcodeidx, "hash_string").Trim
                                Else
                                    hash_id = String.Empty
                                End If

                                ' acqtime, read from actual_run_time_length_N, serves as the point
                                ' count for both arrays; the arrays created here are replaced by
                                ' what CDF_GetFloat2 returns.
                                ReDim Scan_Temp_X(CInt(acqtime)), Scan_Temp_Y(CInt(acqtime))

                                Scan_Temp_X = .CDF_GetFloat2(abscissaidx, CInt(acqtime))

                                ' x comes from abs_values_N and y from ordinate_values_N, both
                                ' read with the same count so they pair point by point.
                                ordinateidx = .CDF_GetVarID("ordinate_values_" & scanexists.ToString(CI))

                                Scan_Temp_Y = .CDF_GetFloat2(ordinateidx, CInt(acqtime))

                                'Variable
                                absidx(scanexists)(0) = .CDF_GetVarID("peak_min_height_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(1) = .CDF_GetVarID("peak_de_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(2) = .CDF_GetVarID("peak_edge_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(3) = .CDF_GetVarID("x_shift_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(4) = .CDF_GetVarID("y_shift_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(5) = .CDF_GetVarID("y_multiplicator_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(6) = .CDF_GetVarID("peak_marks_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(7) = .CDF_GetVarID("valley_marks_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(8) = .CDF_GetVarID("smooth_" & scanexists.ToString(CI))

                                ' Slots: 0 peak_min_height, 1 peak_de, 2 peak_edge, 3 x_shift, 4
                                ' y_shift, 5 y_multiplicator, 6 peak_marks, 7 valley_marks, 8
                                ' smooth, 9 smooth_factor, 10 grid_x, 11 grid_y, 12
                                ' peak_descriptions, 13 to 15 red, green and blue.
                                absidx(scanexists)(9) = .CDF_GetVarID("smooth_factor_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(10) = .CDF_GetVarID("grid_x_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(11) = .CDF_GetVarID("grid_y_" & scanexists.ToString(CI))
                                'Variable
                                xresidx(scanexists) = .CDF_GetVarID("x_resolution_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(12) = .CDF_GetVarID("peak_descriptions_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(13) = .CDF_GetVarID("draw_color_red_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(14) = .CDF_GetVarID("draw_color_green_" & scanexists.ToString(CI))
                                'Variable
                                absidx(scanexists)(15) = .CDF_GetVarID("draw_color_blue_" & scanexists.ToString(CI))

                                ' Each slot is read only when its variable id is above zero;
                                ' otherwise the fixed default in the Else branch is used, for
                                ' example 0.1 for peak_min_height and 1.0 for y_multiplicator.
                                If absidx(scanexists)(0) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(0) = .CDF_GetFloat(absidx(scanexists)(0))
                                Else
                                    absvalues(scanexists)(0) = 0.1
                                End If

                                If absidx(scanexists)(1) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(1) = .CDF_GetFloat(absidx(scanexists)(1))
                                Else
                                    absvalues(scanexists)(1) = 0.02
                                End If

                                If absidx(scanexists)(2) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(2) = .CDF_GetFloat(absidx(scanexists)(2))
                                Else
                                    absvalues(scanexists)(2) = 0.001
                                End If

                                If absidx(scanexists)(3) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(3) = .CDF_GetFloat(absidx(scanexists)(3))
                                Else
                                    absvalues(scanexists)(3) = 0.0
                                End If

                                If absidx(scanexists)(4) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(4) = .CDF_GetFloat(absidx(scanexists)(4))
                                Else
                                    absvalues(scanexists)(4) = 0.0
                                End If

                                If absidx(scanexists)(5) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(5) = .CDF_GetFloat(absidx(scanexists)(5))
                                Else
                                    absvalues(scanexists)(5) = 1.0
                                End If

                                If absidx(scanexists)(6) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(6) = .CDF_GetFloat(absidx(scanexists)(6))
                                Else
                                    ' -99 marks marks, grids and colours as not stored; the grid
                                    ' checks below treat it as off, and the colour check turns it
                                    ' into black.
                                    absvalues(scanexists)(6) = -99
                                End If

                                If absidx(scanexists)(7) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(7) = .CDF_GetFloat(absidx(scanexists)(7))
                                Else
                                    absvalues(scanexists)(7) = -99
                                End If

                                If absidx(scanexists)(8) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(8) = .CDF_GetFloat(absidx(scanexists)(8))
                                Else
                                    absvalues(scanexists)(8) = 100.0
                                End If

                                If absidx(scanexists)(9) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(9) = .CDF_GetFloat(absidx(scanexists)(9))
                                Else
                                    absvalues(scanexists)(9) = 1.2
                                End If

                                If absidx(scanexists)(10) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(10) = .CDF_GetFloat(absidx(scanexists)(10))
                                Else
                                    absvalues(scanexists)(10) = -99
                                End If

                                If absidx(scanexists)(11) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(11) = .CDF_GetFloat(absidx(scanexists)(11))
                                Else
                                    absvalues(scanexists)(11) = -99
                                End If

                                If absidx(scanexists)(12) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(12) = .CDF_GetFloat(absidx(scanexists)(12))
                                Else
                                    ' A missing peak_descriptions_N defaults to 100, which
                                    ' switches Peak_Descriptions on further down.
                                    absvalues(scanexists)(12) = 100
                                End If

                                If absidx(scanexists)(13) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(13) = .CDF_GetFloat(absidx(scanexists)(13))
                                Else
                                    absvalues(scanexists)(13) = -99
                                End If

                                If absidx(scanexists)(14) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(14) = .CDF_GetFloat(absidx(scanexists)(14))
                                Else
                                    absvalues(scanexists)(14) = -99
                                End If

                                If absidx(scanexists)(15) > 0 Then
                                    'vormals Variable
                                    absvalues(scanexists)(15) = .CDF_GetFloat(absidx(scanexists)(15))
                                Else
                                    absvalues(scanexists)(15) = -99
                                End If


                                ' Only whether x_resolution_N exists matters: present gives 10 and
                                ' the points are used as stored, absent gives 25 and the points
                                ' are normalized first.
                                If xresidx(scanexists) > 0 Then
                                    xresolution(scanexists) = 10
                                Else
                                    xresolution(scanexists) = 25
                                End If


                                ' A colour channel above 255 is replaced by 30 so FromArgb gets a
                                ' value in range; the -99 defaults are left as they are.
                                If absvalues(scanexists)(13) > 255 Then
                                    absvalues(scanexists)(13) = 30
                                End If
                                If absvalues(scanexists)(14) > 255 Then
                                    absvalues(scanexists)(14) = 30
                                End If
                                If absvalues(scanexists)(15) > 255 Then
                                    absvalues(scanexists)(15) = 30
                                End If

#Region "neue01"

                                ' Peak parameters are clamped: peak_min_height to 0.001–0.9,
                                ' peak_de to 0.002–1.0, peak_edge to 0–0.012. A stored
                                ' peak_min_height of 1.5 becomes 0.9, and 0.0005 becomes 0.001.
                                If absvalues(scanexists)(0) > 0.9 Then
                                    absvalues(scanexists)(0) = 0.9
                                End If
                                If absvalues(scanexists)(1) > 1.0 Then
                                    absvalues(scanexists)(1) = 1.0
                                End If
                                If absvalues(scanexists)(2) > 0.012 Then
                                    absvalues(scanexists)(2) = 0.012
                                End If
                                If absvalues(scanexists)(0) < 0.001 Then
                                    absvalues(scanexists)(0) = 0.001
                                End If
                                If absvalues(scanexists)(1) < 0.002 Then
                                    absvalues(scanexists)(1) = 0.002
                                End If
                                If absvalues(scanexists)(2) < 0.0 Then
                                    absvalues(scanexists)(2) = 0.0
                                End If

#End Region

                                ' Set True before each CreateScan; the only reset to False in this
                                ' method follows the analysis call near the end.
                                _Software.IsSystem = True

                                Dim mycolor As System.Drawing.Color = Nothing
                                Dim hascolor As Boolean = False

                                ' The blue slot decides: any stored blue value of 0 to 255 gives
                                ' an explicit colour with hascolor True, and the -99 default gives
                                ' black with hascolor False.
                                If absvalues(scanexists)(15) > -1 Then

                                    hascolor = True
                                    mycolor = System.Drawing.Color.FromArgb(CInt(absvalues(scanexists)(13)), CInt(absvalues(scanexists)(14)), CInt(absvalues(scanexists)(15)))

                                Else

                                    mycolor = System.Drawing.Color.Black

                                End If

                                ' With resolution 25 the stored points pass through
                                ' clsScanNormalizer with target 25 before CreateScan; otherwise
                                ' the raw arrays are passed unchanged.
                                If xresolution(scanexists) = 25 Then

                                    Dim mynew As NewScanValues = Nothing

                                    Using x As New clsScanNormalizer(False, False)

                                        With x

                                            .SetMyParent = Me
                                            mynew = .Normalize(Scan_Temp_X, Scan_Temp_Y, 25)

                                        End With

                                    End Using

                                    ' Points, source tag "FILE", path, hash, detector name and
                                    ' colour information all reach CreateScan together.
                                    CreateScan(mynew.X, mynew.Y, "FILE", LoadPath, hash_id, -99, data_detectorname, hascolor, mycolor)

                                Else

                                    CreateScan(Scan_Temp_X, Scan_Temp_Y, "FILE", LoadPath, hash_id, -99, data_detectorname, hascolor, mycolor)

                                End If

                                ' Everything below is written to the entry at
                                ' _Scan_Values.PresentScan, so these lines depend on that index
                                ' pointing at the scan CreateScan just made.
                                _Scans(_Scan_Values.PresentScan).GeneralExperimentTitle = scantitle

                                _Scans(_Scan_Values.PresentScan).peak_min_height = absvalues(scanexists)(0)
                                _Scans(_Scan_Values.PresentScan).peak_de = absvalues(scanexists)(1)
                                _Scans(_Scan_Values.PresentScan).peak_edge = absvalues(scanexists)(2)
                                _Scans(_Scan_Values.PresentScan).X_Shift = absvalues(scanexists)(3)
                                _Scans(_Scan_Values.PresentScan).Y_Shift = absvalues(scanexists)(4)
                                _Scans(_Scan_Values.PresentScan).Y_Multiplicator = absvalues(scanexists)(5)
                                ' Marks, smooth and grid values are stored as Integers; CInt
                                ' rounds half to even, so -99 stays -99 and 2.5 becomes 2.
                                _Scans(_Scan_Values.PresentScan).Peak_marks = CInt(absvalues(scanexists)(6))
                                _Scans(_Scan_Values.PresentScan).Valley_marks = CInt(absvalues(scanexists)(7))
                                _Scans(_Scan_Values.PresentScan).Smooth = CInt(absvalues(scanexists)(8))
                                _Scans(_Scan_Values.PresentScan).Smooth_Factor = absvalues(scanexists)(9)

                                _Scans(_Scan_Values.PresentScan).Grid_X = CInt(absvalues(scanexists)(10))
                                _Scans(_Scan_Values.PresentScan).Grid_Y = CInt(absvalues(scanexists)(11))

                                _Scans(_Scan_Values.PresentScan).ExperimentTitle = exptitle.Trim
                                _Scans(_Scan_Values.PresentScan).SampleAmount = samp_amount.Trim
                                _Scans(_Scan_Values.PresentScan).SampleComments = comment.Trim
                                _Scans(_Scan_Values.PresentScan).SampleName = sample_name.Trim
                                _Scans(_Scan_Values.PresentScan).SampleID = sampleID.Trim

                                _Scans(_Scan_Values.PresentScan).ScalingFactor = fScale_Factor(scanexists)

                                _Scans(_Scan_Values.PresentScan).TimeStamp = scantimestamp

                                _Scans(_Scan_Values.PresentScan).Owner = data_owner.Trim

                                _Scans(_Scan_Values.PresentScan).LOperator = operator_name.Trim

                                _Scans(_Scan_Values.PresentScan).Company = company_name.Trim

                                _Scans(_Scan_Values.PresentScan).OriginalFileName = data_orig_name.Trim

                                ' PresentFileName is the path actually opened, while
                                ' OriginalFileName comes from the file_name attribute and can
                                ' differ from it.
                                _Scans(_Scan_Values.PresentScan).PresentFileName = F_File_Info.FullName

                                _Scans(_Scan_Values.PresentScan).DetectorName = data_detectorname.Trim

                                _Scans(_Scan_Values.PresentScan).Modified = data_modified.Trim

                                _Scans(_Scan_Values.PresentScan).X_Resolution = xresolution(scanexists)

                                ' An empty parent_scan_N attribute is stored as "-1".
                                If parentscan = String.Empty Then
                                    _Scans(_Scan_Values.PresentScan).ParentScan = "-1"
                                Else
                                    _Scans(_Scan_Values.PresentScan).ParentScan = parentscan
                                End If

                                ' Val reads the leading number of the text, so "2" gives 2 and
                                ' text that does not start with a number gives 0.
                                If derivation = String.Empty Then

                                    _Scans(_Scan_Values.PresentScan).Derivation = 0

                                Else

                                    _Scans(_Scan_Values.PresentScan).Derivation = CInt(Val(derivation))

                                End If

                                ' _tData.ScanGrid_X and ScanGrid_Y are overwritten for each scan,
                                ' so with several scans the last valid one decides both flags.
                                If _Scans(_Scan_Values.PresentScan).Grid_X > 0 Then

                                    _tData.ScanGrid_X = True

                                Else
                                    _tData.ScanGrid_X = False

                                End If

                                If _Scans(_Scan_Values.PresentScan).Grid_Y > 0 Then

                                    _tData.ScanGrid_Y = True

                                Else
                                    _tData.ScanGrid_Y = False

                                End If

                                ' A blank software_version_N falls back to the version of the
                                ' running application.
                                _Scans(_Scan_Values.PresentScan).Software_Version = softwareversion

                                If _Scans(_Scan_Values.PresentScan).Software_Version.Trim = String.Empty Then

                                    _Scans(_Scan_Values.PresentScan).Software_Version = Application.ProductVersion

                                End If

                                ' Any positive value switches Peak_Descriptions on; zero, negative
                                ' values and -99 switch it off.
                                If absvalues(scanexists)(12) > 0 Then

                                    _Scans(_Scan_Values.PresentScan).Peak_Descriptions = True

                                Else

                                    _Scans(_Scan_Values.PresentScan).Peak_Descriptions = False

                                End If


                                ' Recording the _Scans index here lets the second pass and
                                ' ScanReadZeroLine reach this scan through its index in the file.
                                dimID(scanexists)(0) = _Scan_Values.PresentScan
#Region "dimensions zero lines"

                                'dimensions zero lines
                                If .CDF_HasDim("zero_point_number_" & scanexists.ToString(CI)) Then
                                    'Variable / dimension prüfen (vorhanden??)

                                    dimID(scanexists)(1) = .CDF_GetDimID("zero_point_number_" & scanexists.ToString(CI))

                                Else

                                    ' -1 marks a scan without a zero line; ScanReadZeroLine and
                                    ' the CalculateZeroValues loop skip it.
                                    dimID(scanexists)(1) = -1

                                End If

#End Region

#Region "dimensions scan labels"
                                'dimensions scan labels
                                If .CDF_HasDim("label_number_" & scanexists.ToString(CI)) Then
                                    'Variable / dimension prüfen (vorhanden??)
                                    lbldimID(scanexists) = .CDF_GetDimID("label_number_" & scanexists.ToString(CI))
                                Else

                                    ' -1 marks a scan without stored labels.
                                    lbldimID(scanexists) = -1

                                End If

#End Region

#Region "dimensions scan integrals"

                                'dimensions scan integrals
                                If .CDF_HasDim("integral_number_" & scanexists.ToString(CI)) Then
                                    'Variable / dimension prüfen (vorhanden??)

                                    intdimID(scanexists) = .CDF_GetDimID("integral_number_" & scanexists.ToString(CI))

                                Else

                                    ' -1 marks a scan without stored integrals.
                                    intdimID(scanexists) = -1

                                End If

#End Region

                            End If

                        Next

                        ' Second pass, run after all scans exist and before CDF_Close, because
                        ' each step still reads from the open file.
                        For scanexists = 0 To howmanyscans

                            If validdim(scanexists) Then

                                'Zero Line
                                ScanReadZeroLine(mycdf, dimID, scanexists)

                                'Beschriftungen einlesen
                                ReadScanLabels(mycdf, lbldimID, HasSavedPeaks, scanexists)

                                'Integralinformation einlesen
                                ReadScanIntegrals(mycdf, intdimID, scanexists)

                            ' Every loaded scan gets the same file-level GUID, and guid_0_0 wins here too
                            ' because it is read last.
                            If gotguid Then

                                If .CDF_HasAtt("guid_0", -1) Then

                                    _Scans(dimID(scanexists)(0)).GUID = .CDF_GetAttText(-1, "guid_0")

                                End If

                                If .CDF_HasAtt("guid_0_0", -1) Then

                                    _Scans(dimID(scanexists)(0)).GUID = .CDF_GetAttText(-1, "guid_0_0")

                                End If

                            Else

                                _Scans(dimID(scanexists)(0)).GUID = "---"

                            End If

                            End If

                        Next
#End Region

                        ' Closed only after both passes have finished reading; nothing after this
                        ' point reads from the file.
                        .CDF_Close()

                        ' Split LoadPath at its last backslash (or slash, as the file dialog gives
                        ' it under Mono) into file name and folder.
                        Dim lastslash As Integer = LoadPath.LastIndexOfAny(New Char() {"\"c, "/"c})

                        ' LetzteDatei gets the part after the separator and LetzterPfad the part
                        ' before it; for C:\data\run.cdf these are run.cdf and C:\data.
                        LetzteDatei = LoadPath.Substring(lastslash + 1)

                        LetzterPfad = LoadPath.Substring(0, lastslash)

                        ' Status label text is taken from the language table.
                        ToolStripStatusLabel11.Text = _lang.GetLangVal("frmScan", "Radiobutton1")

                        ' CalculateZeroValues takes no argument; it is called once for each valid
                        ' scan whose zero_point dimension id is above zero.
                        For scanexists = 0 To howmanyscans

                            If validdim(scanexists) Then

                                If dimID(scanexists)(1) > 0 Then

                                    CalculateZeroValues()

                                End If

                            End If

                        Next

                    End With 'mywdf

                End Using 'usig

                ' Drawing happens once, after every scan of the file has been created and filled.
                DrawScan(1, -99)

                ' The scan window title shows the loaded path after the localized base title.
                _Scan_Fenster.Text = _lang.GetLangVal("frmScan", "Me.Text") & " - " & LoadPath

                ' Refreshes the scan window labels after all scans have been loaded.
                _Scan_Fenster.WriteLabelExtern()

                ' HasSavedPeaks starts False and is only handed to ReadScanLabels. The analysis
                ' below runs only when it is True at this point.
                If HasSavedPeaks Then

                    ' A placeholder sender and empty EventArgs let the analysis button handler run
                    ' as if clicked, with IsSystem True around the call.
                    Dim myscan As Object = New Object
                    Dim arg As EventArgs = New EventArgs

                    _Software.IsSystem = True

                    _Scan_Fenster.cmdAnalyse_Click(myscan, arg)

                    _Software.IsSystem = False
                End If

            End If

        Catch ex As Exception

            ' Any exception while loading is logged together with the path and is not rethrown to
            ' the caller.
            Me.WriteError("Sub OpenScan, LoadPath = " & LoadPath, ex)

        Finally

            ' All local references are cleared whether loading succeeded, aborted early or failed.
            F_File_Info = Nothing

            validdim = Nothing

            scalingidx = Nothing

            fScale_Factor = Nothing

            absvalues = Nothing

            dimID = Nothing

            lbldimID = Nothing

            intdimID = Nothing

            absidx = Nothing

            Scan_Temp_X = Nothing
            Scan_Temp_Y = Nothing

            validdim = Nothing

            scalingidx = Nothing

            fScale_Factor = Nothing

            absvalues = Nothing

            dimID = Nothing

            lbldimID = Nothing

            intdimID = Nothing

            absidx = Nothing

            Scan_Temp_X = Nothing
            Scan_Temp_Y = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Copies the zero line points of file scan index Z into the _Scans entry stored in dimID(Z)(0)
    ''' and sets Null_Is_Calculated. Needs the reader still open and dimID filled by OpenScan's
    ''' first pass.
    ''' </summary>
    Private Sub ScanReadZeroLine(ByRef cdf As clsNetCDF, ByRef dimID()() As Integer, ByVal Z As Integer)

        Dim zeros As Integer = 0
        Dim zerox As Integer = 0
        Dim zeroarrayx() As Double = Nothing
        Dim zeroarrayy() As Double = Nothing

        Try

            ' Only positive dimension ids are read; the -1 set by OpenScan, and also an id of 0,
            ' leave the scan unchanged.
            If dimID(Z)(1) > 0 Then

                ' The dimension length is the point count; a length of 4 gives arrays with indices
                ' 0 to 3.
                zeros = CInt(cdf.CDF_GetDimLen(dimID(Z)(1)))

                With _Scans(dimID(Z)(0))

                    ' ReDim without Preserve replaces any zero line the scan already held.
                    ReDim .ZeroLinePoints.X(zeros - 1), .ZeroLinePoints.Y(zeros - 1)

                    ' x and y come from zero_point_x_Z and zero_point_y_Z, both read with the same
                    ' count.
                    zerox = cdf.CDF_GetVarID("zero_point_x_" & Z.ToString(CI))

                    zeroarrayx = cdf.CDF_GetFloat2(zerox, zeros)

                    zerox = cdf.CDF_GetVarID("zero_point_y_" & Z.ToString(CI))

                    zeroarrayy = cdf.CDF_GetFloat2(zerox, zeros)


                    ' Copied element by element into the scan's own arrays sized above.
                    For x As Integer = 0 To zeros - 1

                        .ZeroLinePoints.X(x) = zeroarrayx(x)
                        .ZeroLinePoints.Y(x) = zeroarrayy(x)

                    Next

                    ' Also set when the dimension length is 0, in which case the zero line stays
                    ' empty.
                    .Null_Is_Calculated = True

                End With

            End If

        Catch ex As Exception

            ' The error is logged with the scan index and not rethrown, so OpenScan continues with
            ' labels and integrals for the same scan.
            Me.WriteError("Sub ReadScanIntegrals, Z = " & Z.ToString(CI), ex)

        Finally

            ' Locals are cleared whether or not reading succeeded.
            zeros = 0
            zerox = 0

            zeroarrayx = Nothing
            zeroarrayy = Nothing

        End Try


    End Sub

End Class
