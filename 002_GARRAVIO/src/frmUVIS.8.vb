' Sets the startup defaults of this form's shared settings: reference test values, drawing, scan
' axes, LIMS export, measurement data, office detection, color and email. It then shows or hides
' menus and toolbar items from the software feature flags, connection state and user rights,
' creates any missing data folders, and appends file names to the path fields. It also fills a
' palette of scan colors and loads or writes the exclusion list. Initialize_Scan_Settings reads
' _Geraet.minimaleWellenLaenge and Initialize_LIMS reads FNames, so both must be set first.
' CheckPathes appends to path fields, so a second call would append the file names again.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Math
Imports System.Net.Mail
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Threading.Timer
Imports System.Xml
Imports System.Data.OracleClient
Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form
#Region "old code"
    ''' <summary>
    ''' Fills _Ref_Test_Values with fixed reference numbers. Each nano array gets nine slots,
    ''' indices 0 to 8. Slots 0 to 6 get a wavelength string and slots 7 and 8 stay empty. Every
    ''' slot gets extinctions of 0 and tolerances of 0.03.
    ''' </summary>
    Private Sub Initialize_Ref_Test_Values()
        Try
            _Ref_Test_Values.D2Peak1Lit = 486
            _Ref_Test_Values.D2Peak2Lit = 581.8
            _Ref_Test_Values.D2Peak3Lit = 656.1
            _Ref_Test_Values.WL_Correctness = 1.4
            _Ref_Test_Values.D2Lampe1 = 20000
            _Ref_Test_Values.D2Lampe2 = 50000
            _Ref_Test_Values.HalLamp1 = 42000
            _Ref_Test_Values.HalLamp2 = 300000
            _Ref_Test_Values.HalLamp350 = 100000
            _Ref_Test_Values.HalLamp354 = 120000
            _Ref_Test_Values.HalLamp360 = 150000
            _Ref_Test_Values.ToluoleRatio = 1.1

            ' ReDim with an upper bound of 8 makes nine elements, which is why the loop below runs
            ' 0 To 8. Changing the size here means changing that loop bound as well.
            ReDim _Ref_Test_Values.NanoWL(8)
            ReDim _Ref_Test_Values.NanoExt1(8)
            ReDim _Ref_Test_Values.NanoExt2(8)
            ReDim _Ref_Test_Values.NanoTolerance1(8)
            ReDim _Ref_Test_Values.NanoTolerance2(8)
            _Ref_Test_Values.NanoWL(0) = "365"
            _Ref_Test_Values.NanoWL(1) = "436"
            _Ref_Test_Values.NanoWL(2) = "470"
            _Ref_Test_Values.NanoWL(3) = "520"
            _Ref_Test_Values.NanoWL(4) = "540"
            _Ref_Test_Values.NanoWL(5) = "585"
            _Ref_Test_Values.NanoWL(6) = "620"
            _Ref_Test_Values.NanoWL(7) = String.Empty
            _Ref_Test_Values.NanoWL(8) = String.Empty
            For i As Integer = 0 To 8
                _Ref_Test_Values.NanoExt1(i) = 0
                _Ref_Test_Values.NanoExt2(i) = 0
                _Ref_Test_Values.NanoTolerance1(i) = 0.03
                _Ref_Test_Values.NanoTolerance2(i) = 0.03
            Next


            _Ref_Test_Values.NanoExp = String.Empty
            _Ref_Test_Values.NanoLOT = String.Empty
            _Ref_Test_Values.NanoRemark = String.Empty
            _Ref_Test_Values.Holmium360 = 360.9
            _Ref_Test_Values.Holmium453 = 453.5
            _Ref_Test_Values.Holmium536 = 536.3
            _Ref_Test_Values.Holmium637 = 637.4

            ' The VIS copy gets -99 for the four Holmium entries instead of the peak positions
            ' given to _Ref_Test_Values just above.
            _Vis_Ref_Test_Values.Holmium360 = -99
            _Vis_Ref_Test_Values.Holmium453 = -99
            _Vis_Ref_Test_Values.Holmium536 = -99
            _Vis_Ref_Test_Values.Holmium637 = -99


        Catch ex As Exception
            ' On an exception, fields assigned before the failing line keep their new values and
            ' the later ones keep whatever they held before.
            WriteError("Sub Initialize_Ref_Test_Values", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the default graph look: lines, numbers, text and a zero line are drawn, points and
    ''' Gauss curves are not, the graph is red with width 1, and no image is attached.
    ''' </summary>
    Private Sub Initialize_Draw_Settings()
        Try

            _Draw_Settings.Draw_Lines = True
            _Draw_Settings.Draw_Numbers = True
            _Draw_Settings.Draw_Points = False
            _Draw_Settings.Draw_Text = True
            _Draw_Settings.Draw_Zero_Line = True
            _Draw_Settings.Force_Zero = False
            _Draw_Settings.Graph_Color = Color.Red
            _Draw_Settings.Graph_Line_Width = 1
            _Draw_Settings.Grid_Color = Color.Black
            _Draw_Settings.Grid_Line_Width = 2
            _Draw_Settings.Image = Nothing
            _Draw_Settings.Is_Zero = False
            _Draw_Settings.Point_Color = Color.Green
            _Draw_Settings.Point_Line_Width = 2
            _Draw_Settings.Draw_Gauss = False
            _Draw_Settings.Draw_Thick_Line = True
        Catch ex As Exception
            WriteError("Sub Initialize_Draw_Settings", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Default axes run on X from the device's minimum wavelength to 1100 with a grid step of 50,
    ''' and on Y from -0.1 to 3.5 with a step of 0.25. The zoom range starts equal to the full
    ''' range, with Zoom_Level 0.
    ''' </summary>
    Private Sub Initialize_Scan_Settings()
        Try
            _Scan_Settings.Automatic_Scale_X = True
            _Scan_Settings.Automatic_Scale_Y = True
            _Scan_Settings.Show_Report = False
            _Scan_Settings.End_Value_X = 1100
            _Scan_Settings.End_Value_Y = 3.5
            _Scan_Settings.End_Zoom_Value_X = 1100
            _Scan_Settings.End_Zoom_Value_Y = 3.5
            _Scan_Settings.Interval_X = 50
            _Scan_Settings.Interval_Y = 0.25
            _Scan_Settings.Is_New_Scan = True
            _Scan_Settings.Is_Zoom_Image = False
            _Scan_Settings.Min_Width = 3
            _Scan_Settings.Overwrite_Scans = False
            _Scan_Settings.Small_Symbols = True
            ' _Geraet must be available here, because both the X start and the X zoom start are
            ' copied from its minimum wavelength.
            _Scan_Settings.Start_Value_X = _Geraet.minimaleWellenLaenge
            _Scan_Settings.Start_Value_Y = -0.1
            _Scan_Settings.Start_Zoom_Value_X = _Geraet.minimaleWellenLaenge
            _Scan_Settings.Start_Zoom_Value_Y = -0.1
            _Scan_Settings.Zoom_Level = 0
            _Scan_Settings.Present_Scan_Color = Color.Red
        Catch ex As Exception
            WriteError("Sub Initialize_Scan_Settings", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sizes the standard field arrays from FNames, so standard field i always refers to FNames(i).
    ''' The additional field arrays keep one placeholder element while AdditionalFieldsCount is 0.
    ''' The transport settings (file, server, COM, TCP) start empty or zero.
    ''' </summary>
    Private Sub Initialize_LIMS()
        Try
            'LIMS
            _LIMS.FieldCount = FNames.GetUpperBound(0)
            ReDim _LIMS.StandardFieldsSendTo(_LIMS.FieldCount)
            ReDim _LIMS.StandardFieldSize(_LIMS.FieldCount)
            ReDim _LIMS.StandardFieldPosition(_LIMS.FieldCount)
            ReDim _LIMS.StandardFieldName(_LIMS.FieldCount)
            ReDim _LIMS.AdditionalFieldName(0)
            ReDim _LIMS.AdditionalFieldSize(0)
            ReDim _LIMS.AdditionalFieldPosition(0)
            ReDim _LIMS.AdditionalFieldValue(0)
            _LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.nothing
            _LIMS.StartChar = 2
            _LIMS.SepChar = 3
            _LIMS.EndChar = 4
            _LIMS.LineEnd = 21
            _LIMS.CheckSum = False
            _LIMS.CheckSumPos = 1
            _LIMS.Server = String.Empty
            _LIMS.FilePath = String.Empty
            _LIMS.FileName = String.Empty
            _LIMS.COMPort = 0
            _LIMS.Baud = 5
            _LIMS.DBits = 1
            _LIMS.SBits = 0
            _LIMS.Parity = 0
            _LIMS.HandShake = 0
            _LIMS.EnableDTR = False
            _LIMS.EnableRTS = False

            ' Positions are 1-based: field 0 gets position 1 and field 1 gets position 2. The
            ' default send order therefore follows FNames, and every field starts selected for
            ' sending with size 0.
            For i As Integer = 0 To _LIMS.StandardFieldsSendTo.GetUpperBound(0)
                _LIMS.StandardFieldsSendTo(i) = True
                _LIMS.StandardFieldSize(i) = 0
                _LIMS.StandardFieldPosition(i) = i + 1
                _LIMS.StandardFieldName(i) = FNames(i)
            Next

            ' The count stays 0 while the arrays still hold one element. That slot 0 carries "-"
            ' as its value and 1 as its position.
            _LIMS.AdditionalFieldsCount = 0
            _LIMS.AdditionalFieldName(0) = String.Empty
            _LIMS.AdditionalFieldSize(0) = 0
            _LIMS.AdditionalFieldPosition(0) = 1
            _LIMS.AdditionalFieldValue(0) = "-"
            _LIMS.TCP_Port = 80
            _LIMS.AddCounter = False
            _LIMS.AllowZeroFields = True
            _LIMS.UseAlternativeNames = False
            _LIMS.IncludeColumnName = False
            _LIMS.SendSingleDataRows = True
            _LIMS.Dezimaltrennzeichen = "."
            _LIMS.UseEstimetedMinValue = False
            _LIMS.UseEstimetedMaxValue = False
            _LIMS.UseAcronValriablePlace = True
            _LIMS.UseAcronValriableType = False
            _LIMS.DatumIstEinFeld = False
        Catch ex As Exception
            WriteError("Sub Initialize_LIMS", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the measurement record to empty strings, zeros, False and Nothing for dt.
    ''' </summary>
    Private Sub Initialize_tData()
        Try
            _tData.ScanGrid_X = False 'raster x
            _tData.ScanGrid_Y = False 'raster y
            _tData.ExperimentTitle = String.Empty 'spektrenname
            _tData.GeneralExperimentTitle = String.Empty 'basis experiment titel bei mehrfach-messung
            _tData.SampleID = String.Empty 'lims id
            _tData.SampleName = String.Empty 'probenname
            _tData.SampleComments = String.Empty 'kommentare
            _tData.SampleAmount = String.Empty 'probenmenge
            _tData.TimeStamp = String.Empty 'uhrzeit
            _tData.DateStamp = String.Empty 'datum
            _tData.dt = Nothing
            _tData.Version = String.Empty ' eindeutige version zur identifizierung von eichungen
            _tData.HashValue = String.Empty 'marker dafür ob messung bei druck noch vorliegt
            _tData.CuvetteString = String.Empty 'kuevetten typ (als string)
            _tData.ScanVerduennungsfaktor = 0 'verdünnungsfaktor
            _tData.ParametersAreSet = False
            _tData.Luft = False
            _tData.Kontrolle = False
            _tData.Kontrollminuten = 0
            _tData.CuvetteIndex = 0 'kuevetten typ als index
            _tData.W1 = 0 'wellenlänge 1 bei messen
            _tData.W2 = 0 'wellenlänge 2 bei messen 
            _tData.Interval = 0 'schrittweite bei messen
            _tData.Time = 0 'messzeit
            ' CuvetteType starts at -99 while CuvetteIndex starts at 0, so the two can be told
            ' apart.
            _tData.CuvetteType = -99 'überschrieben CuvetteIndex bei combimessen um einheitlich aufgezeichnete proben zu vergleichen
            _tData.UseList = False 'sie messprobe wird in einer liste verwendet, um mehrerer proben zu speichern
            _tData.ParentScanName = String.Empty
            _tData.Ableitung = 0
        Catch ex As Exception
            WriteError("Sub Initialize_tData", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Starts with no office suite marked as present and "---" as every version string.
    ''' Start_CheckRegistry overwrites the presence flags, UseOpenOffice and the found versions when
    ''' it runs after this.
    ''' </summary>
    Private Sub Initialize_Office_Applications()
        Try
            _Office_Applications.HasOpenOffice = False
            _Office_Applications.HasLibreOffice = False
            _Office_Applications.HasExcelOffice = False
            _Office_Applications.LibreOfficeVersion = "---"
            _Office_Applications.OpenOfficeVersion = "---"
            _Office_Applications.ExcelOfficeVersion = "---"
            _Office_Applications.ExcelOfficeVersionName = String.Empty
            ' UseOpenOffice starts True even though no suite is marked present.
            ' Start_CheckRegistry resets it from what the registry reports.
            _Office_Applications.UseOpenOffice = True
            _Office_Applications.StartExcelApplication = True
            _Office_Applications.StartOOApplication = True
            _Office_Applications.SaveOriginalExcelFormat = True
            _Office_Applications.SaveOriginalOOFormat = True
        Catch ex As Exception
            WriteError("Sub Initialize_Office_Applications", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets default color calculation values: the three Saybolt constants, color index modes,
    ''' Bradford adaptation on, and the RGB space name shown as text.
    ''' </summary>
    Private Sub Initialize_Color_Settings()
        Try
            _Color_Settings.SayboltAlpha = 45.4
            _Color_Settings.SayboltBeta = 32.8077
            _Color_Settings.SayboltTheta = 2.2356
            _Color_Settings.RGBThickness = 0
            _Color_Settings.RGBType = 0
            _Color_Settings.PhEurColor = 1
            _Color_Settings.BrixColor = 0
            _Color_Settings.Farbmodus = 2
            _Color_Settings.ShowAllColorIndexes = False
            _Color_Settings.IsBradford = True
            _Color_Settings.RGBText = "Adobe RGB (1998)"
            _Color_Settings.ShowMetamericIndex = True
            _Color_Settings.FlowCellMode = False
        Catch ex As Exception
            WriteError("Sub Initialize_Color_Settings", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the four email fields to empty strings. Errors are logged under the name given in the
    ''' Catch.
    ''' </summary>
    Private Sub Initialize_Email()
        Try
            Email.MailAdress = String.Empty
            Email.ErrorMessage = String.Empty
            Email.Name = String.Empty
            Email.Telefon = String.Empty
        Catch ex As Exception
            WriteError("Sub Initialize_Brief", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the software feature flags to menus and buttons. In each group, the items are
    ''' enabled and shown together or disabled and hidden together. SetScanMenu runs first, so the
    ''' scan menu entries are also brought in line with the current flags and number of scans.
    ''' </summary>
    Friend Sub SetMenu()
        'Bio
        SetScanMenu()
        If _Software.ShowBioAnwendungen Then
            mnBio.Enabled = True
            mnBio.Visible = True
            mnKinetik2.Visible = True
            mnKinetik2.Enabled = True
        Else
            mnBio.Enabled = False
            mnBio.Visible = False
            mnKinetik2.Visible = False
            mnKinetik2.Enabled = False
        End If

        'GUIDs
        If _Software.ShowGUIDAnwendungen Then
            mnHash.Enabled = True
            mnHash.Visible = True
            mnGUID.Enabled = True
            mnGUID.Visible = True
            ToolStripSeparator12.Visible = True

        Else
            mnHash.Enabled = False
            mnHash.Visible = False
            mnGUID.Enabled = False
            mnGUID.Visible = False
            ToolStripSeparator12.Visible = False

        End If

        'IQK 
        If _Software.ShowIQKAnwendungen Then
            mnIQK.Enabled = True
            mnIQK.Visible = True
            ToolStripSeparator18.Visible = True
        Else
            mnIQK.Enabled = False
            mnIQK.Visible = False
            ToolStripSeparator18.Visible = False
        End If


        If _Software.ShowSpezialAnwendungen Then
            mnEnzyme.Visible = True
            mnEnzyme.Enabled = True

            ' JalviRo needs both the special applications and its own HasJalviRo flag.
            If _Software.HasJalviRo Then
                mnJalviRo.Enabled = True
                mnJalviRo.Visible = True
            Else
                mnJalviRo.Enabled = False
                mnJalviRo.Visible = False
            End If

            mnFarbe.Visible = True
            mnFarbe.Enabled = True
            mnRGB2.Visible = True
            mnRGB2.Enabled = True
            mnMulti.Visible = True
            mnMulti.Enabled = True
            mnBier.Visible = True
            mnBier.Enabled = True

            mnProbenwechsler.Enabled = True
            mnProbenwechsler.Visible = True
            ToolStripSeparator17.Visible = True

            mnAnisidinzahl.Enabled = True
            mnAnisidinzahl.Visible = True

            ' mnWeinScan is disabled and hidden even when special applications are on. SetScanMenu
            ' does the same in every branch.
            mnWeinScan.Enabled = False
            mnWeinScan.Visible = False

            ' Toolbar buttons only have Visible switched here. Their Enabled state is left as it
            ' was.
            btnCieLab.Visible = True
            btnMultiWL.Visible = True
            btnReadFromStick.Visible = True

            btnSampleList.Visible = True
            btnAutosampler.Visible = True


        Else '_software.ShowSpezialAnwendungen
            mnEnzyme.Visible = False
            mnEnzyme.Enabled = False
            mnFarbe.Visible = False
            mnFarbe.Enabled = False
            mnJalviRo.Enabled = False
            mnJalviRo.Visible = False
            mnRGB2.Visible = False
            mnRGB2.Enabled = False
            mnMulti.Visible = False
            mnMulti.Enabled = False
            mnBier.Visible = False
            mnBier.Enabled = False

            mnProbenwechsler.Enabled = False
            mnProbenwechsler.Visible = False
            ToolStripSeparator17.Visible = False

            mnAnisidinzahl.Enabled = False
            mnAnisidinzahl.Visible = False

            mnWeinScan.Enabled = False
            mnWeinScan.Visible = False

            btnCieLab.Visible = False
            btnMultiWL.Visible = False
            btnReadFromStick.Visible = False
            btnSampleList.Visible = False
            btnAutosampler.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' mnBioScan is shown only when bio applications are on and Get_Scans_Length is above 0. For
    ''' example, with zero scans loaded it stays hidden even with the flag set. mnWeinScan ends up
    ''' hidden and disabled in all three branches.
    ''' </summary>
    Private Sub SetScanMenu()
        If _Software.ShowBioAnwendungen Then
            If Get_Scans_Length > 0 Then
                mnBioScan.Enabled = True
                mnBioScan.Visible = True
            Else
                mnBioScan.Enabled = False
                mnBioScan.Visible = False
            End If
        Else
            mnBioScan.Enabled = False
            mnBioScan.Visible = False
        End If

        If _Software.ShowSpezialAnwendungen Then
            If Get_Scans_Length > 0 Then
                mnWeinScan.Enabled = False
                mnWeinScan.Visible = False
            Else
                mnWeinScan.Enabled = False
                mnWeinScan.Visible = False
            End If
        Else
            mnWeinScan.Enabled = False
            mnWeinScan.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fills the three scan export step lists with the same seven entries, from 0.10 to 10 nm. Each
    ''' entry is the step text plus the localized word for steps, for example "0.10 nm " followed by
    ''' that word. Items are added without clearing first, so a second call would list each step
    ''' twice.
    ''' </summary>
    Private Sub SetMenuLists()
        Try
            Dim Schritte As String = _lang.GetLangVal("ScanExport", "Schritte")

            tstlstScanExport1.Items.Add("0.10 nm " & Schritte)
            tstlstScanExport1.Items.Add("0.20 nm " & Schritte)
            tstlstScanExport1.Items.Add("0.50 nm " & Schritte)
            tstlstScanExport1.Items.Add("1 nm " & Schritte)
            tstlstScanExport1.Items.Add("2 nm " & Schritte)
            tstlstScanExport1.Items.Add("5 nm " & Schritte)
            tstlstScanExport1.Items.Add("10 nm " & Schritte)
            ' Index 0 preselects the finest step. DropDownList then limits the box to these
            ' entries and blocks typed text.
            tstlstScanExport1.SelectedIndex = 0
            tstlstScanExport1.DropDownStyle = ComboBoxStyle.DropDownList

            tstlstScanExport2.Items.Add("0.10 nm " & Schritte)
            tstlstScanExport2.Items.Add("0.20 nm " & Schritte)
            tstlstScanExport2.Items.Add("0.50 nm " & Schritte)
            tstlstScanExport2.Items.Add("1 nm " & Schritte)
            tstlstScanExport2.Items.Add("2 nm " & Schritte)
            tstlstScanExport2.Items.Add("5 nm " & Schritte)
            tstlstScanExport2.Items.Add("10 nm " & Schritte)
            tstlstScanExport2.SelectedIndex = 0
            tstlstScanExport2.DropDownStyle = ComboBoxStyle.DropDownList

            tstlstScanExport3.Items.Add("0.10 nm " & Schritte)
            tstlstScanExport3.Items.Add("0.20 nm " & Schritte)
            tstlstScanExport3.Items.Add("0.50 nm " & Schritte)
            tstlstScanExport3.Items.Add("1 nm " & Schritte)
            tstlstScanExport3.Items.Add("2 nm " & Schritte)
            tstlstScanExport3.Items.Add("5 nm " & Schritte)
            tstlstScanExport3.Items.Add("10 nm " & Schritte)
            tstlstScanExport3.SelectedIndex = 0
            tstlstScanExport3.DropDownStyle = ComboBoxStyle.DropDownList
        Catch ex As Exception
            WriteError("Sub SetMenuLists", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Asks clsReg for installed office suites and copies presence, version and the UseOpenOffice
    ''' choice into _Office_Applications. The Using block disposes the clsReg instance even if a
    ''' call throws.
    ''' </summary>
    Private Sub Start_CheckRegistry()
        Try
            Using _clsReg As New clsReg
                _clsReg.SetMyParent = Me
                ' ------------------- Suche OpenOffice -------------------
                If _clsReg.Has_Open_Office Then
                    _Office_Applications.HasOpenOffice = True ' OpenOffice vorhanden
                    _Office_Applications.UseOpenOffice = True
                    _Office_Applications.OpenOfficeVersion = _clsReg.Open_Office_Version
                Else
                    _Office_Applications.HasOpenOffice = False ' kein OpenOffice vorhanden
                    _Office_Applications.UseOpenOffice = False
                End If

                ' This check runs after the OpenOffice one. If both suites are found,
                ' UseOpenOffice therefore ends False and LibreOffice is preferred.
                If _clsReg.Has_Libre_Office Then
                    _Office_Applications.HasLibreOffice = True ' LibreOffice vorhanden
                    _Office_Applications.UseOpenOffice = False
                    _Office_Applications.LibreOfficeVersion = _clsReg.Libre_Office_Version
                Else
                    _Office_Applications.HasLibreOffice = False ' kein LibreOffice vorhanden
                End If
            End Using

        Catch ex As Exception
            WriteError("Sub Start_CheckRegistry", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Makes the navigation toolstrip, status strip and main menu visible, and sets the starting
    ''' enabled states of menu entries. The connect and disconnect controls are set twice: first to
    ''' defaults, then from ConnectionType. The update entries depend on network availability. The
    ''' LIMS menu is shown to administrators only. Two status labels report authentication ("A" or
    ''' "-") and role ("Admin" or "User").
    ''' </summary>
    Private Sub Start_SetMenue()
        Try
            ' Navigationsmenü sichtbarmachen
            ToolStripStatusLabel10.BorderStyle = ToolStripStatusLabel11.BorderStyle
            ToolStripStatusLabel10.BackColor = ToolStripStatusLabel11.BackColor
            ToolStripStatusLabel10.ForeColor = Color.Green
            ToolStripStatusLabel11.Visible = True
            ToolStrip1.Visible = True
            ToolStrip1.Enabled = True
            ToolStripSeparator11.Visible = False

            ' StatusStrip sichtbarmachen
            StatusStrip1.Visible = True
            StatusStrip1.Enabled = True
            ' These defaults are overwritten by the ConnectionType check below, which decides the
            ' final state.
            btnConnect.Enabled = True
            btnTrennen.Enabled = False

            ' MenuStrip sichtbarmachen
            MenuStrip1.Visible = True
            MenuStrip1.Enabled = True
            ' 1. Gerät
            mnVerbinden.Enabled = True
            mnTrennen.Enabled = False
            ' 2. Spektren 
            mnDeleteAllLabels.Enabled = False
            ' 3. Grafik 
            mnCopyGraphic.Enabled = False
            mnSaveGraphic.Enabled = False
            mnFensterAnordnen.Enabled = False
            ' 4. Zeitmessung
            mnBioScan.Enabled = True
            mnBioScan.Visible = True
            mnSetMessen.Enabled = False
            mnSetMessen.Visible = False
            'Verbinden enabled/trennen disabled, wenn noch kein Gerät verbunden
            If _Geraet.ConnectionType <> CONNECTION_TYPE.NONE Then
                btnConnect.Enabled = False
                btnTrennen.Enabled = True
            Else
                btnConnect.Enabled = True
                btnTrennen.Enabled = False
            End If

            ToolStripSeparator17.Visible = True
            mnProbenwechsler.Visible = True

            'Check Updates

            If My.Computer.Network.IsAvailable = True Then
                ToolStripStatusLabel17.Visible = True
                mnInfoUpdate.Visible = True

            Else
                ToolStripStatusLabel17.Visible = False
                mnInfoUpdate.Visible = False
            End If
            If Not _MN_User.Is_Administrator Then
                mnLIMS2.Enabled = False
                mnLIMS2.Visible = False
            Else
                mnLIMS2.Enabled = True
                mnLIMS2.Visible = True
            End If

            If _MN_User.Is_Authenticated Then
                ToolStripStatusLabel14.Text = "A"
            Else
                ToolStripStatusLabel14.Text = "-"
            End If

            If _MN_User.Is_Administrator Then
                ToolStripStatusLabel15.Text = "Admin"
            Else
                ToolStripStatusLabel15.Text = "User"
            End If


        Catch ex As Exception
            WriteError("Sub Start_SetMenue", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a list of the program's data folders (23 for staff, including KundenPfad, otherwise
    ''' 22) and creates each one that is missing. Each failure is logged on its own and the loop
    ''' moves on. After that, file names are appended to several path fields, so those fields then
    ''' name files rather than folders. A missing GUID file is created at the end.
    ''' </summary>
    Private Sub CheckPathes()
        Dim Pathe() As String
        If _MN_User.Is_Staff Then
            ' ReDim(22) gives 23 elements, indices 0 to 22. Slot 22 exists only for staff and
            ' holds KundenPfad.
            ReDim Pathe(22)
        Else
            ReDim Pathe(21)
        End If

        Try
            Try
                Pathe(0) = IniPfad
                Pathe(1) = LanguagePfad
                Pathe(2) = OriginalOpenPfad
                Pathe(3) = InternetPfad
                Pathe(4) = NanocheckPfad
                Pathe(5) = Methoden_Pfad
                Pathe(6) = ScanSavePfad
                Pathe(7) = ExportDataPath
                Pathe(8) = GUIDPfad
                Pathe(9) = EnzymesPfad
                Pathe(10) = Bierpfad
                Pathe(11) = GraphicSavePfad
                Pathe(12) = KinetikSavePfad
                Pathe(13) = BioSavePfad
                Pathe(14) = LogoPfad
                Pathe(15) = DatenbankPfad
                Pathe(16) = SampleListPath
                Pathe(17) = PhosphatPfad
                Pathe(18) = BerichtSavePfad
                Pathe(19) = UploadPath
                Pathe(20) = DatenbankBackupPfad
                Pathe(21) = QuarantaenePfad
                If _MN_User.Is_Staff Then Pathe(22) = KundenPfad

                For I As Integer = 0 To Pathe.GetUpperBound(0)
                    ' Each folder has its own Try, so one folder that cannot be created (for
                    ' example, because access is denied) does not stop the others from being
                    ' checked.
                    Try
                        If Not IO.Directory.Exists(Pathe(I)) Then
                            IO.Directory.CreateDirectory(Pathe(I))
                            _Writer.Save_Message = " --- new folder " & Pathe(I) & " cteated"
                        End If
                    Catch ex As Exception
                        WriteError("Sub Start_CheckPathes(I): Software can not create folder " & Pathe(I) & "!", ex)
                    End Try
                Next

                ' The appends must come after the folder loop, because the loop needs the plain
                ' folder paths. From here on, these fields point to files inside those folders.
                LanguagePfad += "\mn_uvvis_language.xml"
                IniPfad += "\ini.xml"
                ' ScanMethodPfad is not in the folder list above, so no folder is created for it
                ' here before its file name is added.
                ScanMethodPfad += "\scans.xml"
                InternetPfad += "\internet.ini"
                GUIDPfad += "\guids.xml"
                DatenbankPfad += "\quariria_db.xml"
                PhosphatPfad += "po4.xml"

                ' The backup path gets the same file name as DatenbankPfad, but inside its own
                ' backup folder.
                DatenbankBackupPfad += "\quariria_db.xml"

                ' GUIDPfad now includes the file name, so this tests for the file itself.
                ' MakeGUIDFile runs only when that file does not exist.
                If Not System.IO.File.Exists(GUIDPfad) Then
                    _Writer.Save_Message = " --- no guid database file found, create new one"
                    MakeGUIDFile()
                End If

            Catch ex As Exception
                WriteError("Sub Start_CheckPathes(II)", ex)
            End Try
        Finally
            ' Finally runs even when the outer Catch has handled an error, so the local array is
            ' released in every case.
            Erase Pathe
            Pathe = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Assigns a fixed palette of 21 colors to Scancolor indices 0 to 20, which requires Scancolor
    ''' to have an upper bound of at least 20. It also repairs two scan settings and shows the
    ''' current scan color in status label 9.
    ''' </summary>
    Private Sub Start_SetScanColor()
        Try
            Scancolor(0) = Color.Green
            Scancolor(1) = Color.DarkOliveGreen
            Scancolor(2) = Color.SteelBlue
            Scancolor(3) = Color.ForestGreen
            Scancolor(4) = Color.Crimson
            Scancolor(5) = Color.Teal
            Scancolor(6) = Color.Lavender
            Scancolor(7) = Color.Sienna
            Scancolor(8) = Color.Purple
            Scancolor(9) = Color.YellowGreen
            Scancolor(10) = Color.Chocolate
            Scancolor(11) = Color.DarkGreen
            Scancolor(12) = Color.DarkOrange
            Scancolor(13) = Color.Fuchsia
            Scancolor(14) = Color.Brown
            Scancolor(15) = Color.Blue
            Scancolor(16) = Color.BlueViolet
            Scancolor(17) = Color.SeaGreen
            Scancolor(18) = Color.Maroon
            Scancolor(19) = Color.Peru
            Scancolor(20) = Color.RoyalBlue
            ' Comparing a Color to Nothing compares it with an empty default Color. A color that
            ' was never set is therefore replaced with red.
            If _Scan_Settings.Present_Scan_Color = Nothing Then _Scan_Settings.Present_Scan_Color = Color.Red
            ' A Min_Width below 1, for example 0, is raised to 2. This differs from the default of
            ' 3 set in Initialize_Scan_Settings.
            If _Scan_Settings.Min_Width < 1 Then _Scan_Settings.Min_Width = 2

            ToolStripStatusLabel9.ForeColor = _Scan_Settings.Present_Scan_Color
        Catch ex As Exception
            WriteError("Sub Start_SetScanColor", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the file as windows-1252, splits it on CR, then removes LF from each piece. For
    ''' example, "UMTS" CR LF "GPS" CR LF yields "UMTS", "GPS" and a final empty entry, because the
    ''' trailing newline still causes a split. If reading fails, Exclusions keeps its previous
    ''' contents.
    ''' </summary>
    Private Sub LoadExclusionPath(ByVal Pfad As String)
        Try
            Dim Daten As String = _Writer.ReadText(Pfad, IO.FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))
            Exclusions = Daten.Split(Chr(13))
            For i As Integer = 0 To Exclusions.GetUpperBound(0)
                Exclusions(i) = Exclusions(i).Replace(Chr(10), String.Empty)
            Next
        Catch ex As Exception
            WriteError("Sub LoadExclusionPath", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the seven default entries to Pfad, separated by CR LF with no trailing newline. It
    ''' then sets Exclusions to the same seven strings directly, so no read-back is needed. Loading
    ''' this file later with LoadExclusionPath would give those seven entries and no empty one.
    ''' </summary>
    Private Sub CreateExclusionPath(ByVal Pfad As String)
        Try
            Dim _Daten As String = "Mobile Broadband Module" & Chr(13) & Chr(10) & "UMTS" & Chr(13) & Chr(10) & "ISDN" & Chr(13) & Chr(10) & "Tooth" & Chr(13) & Chr(10) & "IR" & Chr(13) & Chr(10) & "Blue" & Chr(13) & Chr(10) & "GPS"
            _Writer.SaveText(_Daten, Pfad, IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
            ' ReDim(6) makes seven elements, indices 0 to 6, matching the seven lines written to
            ' the file above.
            ReDim Exclusions(6)
            Exclusions(0) = "Mobile Broadband Module"
            Exclusions(1) = "UMTS"
            Exclusions(2) = "ISDN"
            Exclusions(3) = "Tooth"
            Exclusions(4) = "IR"
            Exclusions(5) = "Blue"
            Exclusions(6) = "GPS"
        Catch ex As Exception
            WriteError("Sub CreateExclusionPath", ex)
        End Try
    End Sub
#End Region
End Class
