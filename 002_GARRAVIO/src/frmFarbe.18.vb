' Sets up the color measurement form when it loads. It fills the lists for color scale,
' integration range, cell material, filter, light source and color difference, gives the controls
' fixed starting states and seeds the Plab table. Three files from the cielab folder then go
' through one pipeline: split at a marker, compare a hash, decrypt, write to a temporary XML file,
' read into a DataSet, delete the file. The row count of the Grad table sizes every per-row
' spectral array. After that the form builds the status line, loads or creates the reference data,
' reads the favorites and prepares the report buffers. ReadFavorites and InitializeFavorites share
' dtFavoriten: the first loads it from FavoritePath and falls back to the second, which gives the
' table its empty column layout.
Imports System.Math
Imports System.IO
Imports System.io.ports
Imports System.Data
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Text

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

#Region "Initialisierung"
    ''' <summary>
    ''' Runs once when the form loads. Every step sits in one Try, so an exception at any point is
    ''' logged through WriteError and all later steps are skipped, leaving controls and arrays only
    ''' as far as they had been set.
    ''' </summary>
    Private Sub frmFarbe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'laden der zeichencodierung
        Dim myReadEncodingFolge As Encoding = Encoding.GetEncoding("windows-1252")

        ' The form is given a fixed outer size of 1005 by 615 pixels, whatever size the designer
        ' gave it.
        Me.Width = 1005
        Me.Height = 615
        Dim myText As String
        Dim myString As String
        Dim myparams As String
        Dim myHash As String
        Dim myIndex As Integer

        Try

            'tool tip initialisieren
            ToolTip1.InitialDelay = 500
            ' Together with InitialDelay above, these delays are in milliseconds: half a second
            ' before a tip appears, 100 ms when moving between controls, and five seconds before
            ' the tip hides.
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            'stringfields mit entsprechenden sprachstrings füllen
            Set_Text()

            'Küvettenkennung checken - probe-identifikation in kuevette
            If MyParent._Messungen.FarbKuevettenKennung = True Then
                ' The checkbox mirrors the stored setting, and at the end of the load it decides
                ' whether cmdWeiter is shown.
                chkKuevettenkennung.Checked = True
            Else
                chkKuevettenkennung.Checked = False
            End If

            ' farbrechner sollte ein nachfolgefenster dieses fensters sein
            Farbrechner.Opener = Me

            ' Each Plab column holds three components, indexed 0 to 2, and the middle component is
            ' 100.0 in every column set here.
            Plab(0)(0) = 95.04
            Plab(1)(0) = 100.0
            Plab(2)(0) = 108.88

            Plab(0)(1) = 94.81
            Plab(1)(1) = 100.0
            Plab(2)(1) = 107.32

            Plab(0)(2) = 98.07
            Plab(1)(2) = 100.0
            Plab(2)(2) = 118.22

            Plab(0)(3) = 97.29
            Plab(1)(3) = 100.0
            Plab(2)(3) = 116.14

            Plab(0)(4) = 109.85
            Plab(1)(4) = 100.0
            Plab(2)(4) = 35.58

            Plab(0)(5) = 111.14
            Plab(1)(5) = 100.0
            Plab(2)(5) = 35.2

            Plab(0)(6) = 96.42
            Plab(1)(6) = 100.0
            Plab(2)(6) = 82.51

            Plab(0)(7) = 96.72
            Plab(1)(7) = 100.0
            Plab(2)(7) = 81.43

            Plab(0)(8) = 95.68
            Plab(1)(8) = 100.0
            Plab(2)(8) = 92.14

            Plab(0)(9) = 95.8
            Plab(1)(9) = 100.0
            Plab(2)(9) = 90.93

            ' This column is addressed through Trubgrenze instead of a literal index, so which
            ' column gets filled follows the value of Trubgrenze.
            Plab(0)(Trubgrenze) = 94.97
            Plab(1)(Trubgrenze) = 100.0
            Plab(2)(Trubgrenze) = 122.61

            Plab(0)(11) = 94.42
            Plab(1)(11) = 100.0
            Plab(2)(11) = 120.64

            Plab(0)(12) = 100.9
            Plab(1)(12) = 100.0
            Plab(2)(12) = 64.27

            Plab(0)(13) = 103.82
            Plab(1)(13) = 100.0
            Plab(2)(13) = 65.56

            'anzahl an Farbindizes laden
            AlleFarbzahlenZeigen = MyParent._Color_Settings.ShowAllColorIndexes

            'Farbmessmodi laden
            lstFarbmessung.Items.Clear()
            ' Twenty-one scales are added. Four entries take their text from the language file, so
            ' their wording changes with the language while their position stays fixed. The list
            ' is filled here but is selected only at the end of setup.
            lstFarbmessung.Items.Add("CIE L*a*b*")
            lstFarbmessung.Items.Add("CIE L*u*v*")
            lstFarbmessung.Items.Add("CIE XYZ")
            lstFarbmessung.Items.Add("CIE xyz")
            lstFarbmessung.Items.Add("Hunter Lab")
            lstFarbmessung.Items.Add("APHA / Hazen / PtCo ASTM D 5386-05")
            lstFarbmessung.Items.Add("Gardner EN ISO 4630-2")
            lstFarbmessung.Items.Add("Saybolt")
            lstFarbmessung.Items.Add(MyParent._lang.GetLangVal("frmFarbe", "IFZ"))
            lstFarbmessung.Items.Add("Klett")
            lstFarbmessung.Items.Add("ASTM D1500 / ISO 2049")
            lstFarbmessung.Items.Add("ADMI AWWA 2120 F")
            lstFarbmessung.Items.Add(MyParent._lang.GetLangVal("frmFarbe", "Bierfarbe") & " [EBC]")
            lstFarbmessung.Items.Add("ICUMSA 420")
            lstFarbmessung.Items.Add("Yellowness-Index ASTM E313-05")
            lstFarbmessung.Items.Add("Hess-Ives DGK F 0.50.2")
            lstFarbmessung.Items.Add("Ph. Eur. 2.02.02")
            lstFarbmessung.Items.Add("USP")
            lstFarbmessung.Items.Add("DIN99-Lab DIN 6176 ")
            lstFarbmessung.Items.Add((MyParent._lang.GetLangVal("frmFarbe", "KolorimetrischeDichte")))
            lstFarbmessung.Items.Add(MyParent._lang.GetLangVal("frmFarbe", "wahreFaerbung") & " EN ISO 7887:2011 B, C")

            ' Seventeen integration ranges, each given as a start and end wavelength with step d;
            ' index 0, the 360 to 830 nm range at 1 nm, is preselected.
            lstIntegration.Items.Add("CIE 360 - 830 nm, d = 1 nm")
            lstIntegration.Items.Add("380 - 780 nm, d = 1 nm")
            lstIntegration.Items.Add("380 - 780 nm, d = 2 nm")
            lstIntegration.Items.Add("380 - 780 nm, d = 5 nm")
            lstIntegration.Items.Add("380 - 780 nm, d = 10 nm")
            lstIntegration.Items.Add("360 - 720 nm, d = 1 nm")
            lstIntegration.Items.Add("360 - 720 nm, d = 2 nm")
            lstIntegration.Items.Add("360 - 720 nm, d = 5 nm")
            lstIntegration.Items.Add("360 - 720 nm, d = 10 nm")
            lstIntegration.Items.Add("360 - 780 nm, d = 1 nm")
            lstIntegration.Items.Add("360 - 780 nm, d = 2 nm")
            lstIntegration.Items.Add("360 - 780 nm, d = 5 nm")
            lstIntegration.Items.Add("360 - 780 nm, d = 10 nm")
            lstIntegration.Items.Add("380 - 720 nm, d = 1 nm")
            lstIntegration.Items.Add("380 - 720 nm, d = 2 nm")
            lstIntegration.Items.Add("380 - 720 nm, d = 5 nm")
            lstIntegration.Items.Add("380 - 720 nm, d = 10 nm")

            lstIntegration.SelectedIndex = 0

            'Küvettenmaterialen laden
            lstCellMaterial.Items.Add(MyParent._lang.GetLangVal("frmFarbe", "NoCorrection"))
            lstCellMaterial.Items.Add(MyParent._lang.GetLangVal("frmFarbe", "QuartzCell"))
            lstCellMaterial.Items.Add(MyParent._lang.GetLangVal("frmFarbe", "OpticalCell"))
            lstCellMaterial.Items.Add(MyParent._lang.GetLangVal("frmFarbe", "SimpleCell"))
            lstCellMaterial.Items.Add(MyParent._lang.GetLangVal("frmFarbe", "PlasticCell"))

            ' Five materials are listed with index 0 selected, but both the list and its label
            ' start hidden.
            lstCellMaterial.SelectedIndex = 0
            lblKüvettenmaterial.Visible = False
            lstCellMaterial.Visible = False


            'Klett filter laden
            lstKlettFilter.Items.Add("KS-40")
            lstKlettFilter.Items.Add("KS-42")
            lstKlettFilter.Items.Add("KS-44")
            lstKlettFilter.Items.Add("KS-47")
            lstKlettFilter.Items.Add("KS-50")
            lstKlettFilter.Items.Add("KS-52")
            lstKlettFilter.Items.Add("KS-54")
            lstKlettFilter.Items.Add("KS-55")
            lstKlettFilter.Items.Add("KS-56")
            lstKlettFilter.Items.Add("KS-59")
            lstKlettFilter.Items.Add("KS-60")
            lstKlettFilter.Items.Add("KS-62")
            lstKlettFilter.Items.Add("KS-64")
            lstKlettFilter.Items.Add("KS-66")
            lstKlettFilter.Items.Add("KS-69")
            lstKlettFilter.Items.Add("KS-6225")

            ' Index 1, KS-42, is preselected even though the filter list starts hidden.
            lstKlettFilter.SelectedIndex = 1
            lstKlettFilter.Visible = False

            'Lichtmaterial laden
            lstLicht.Items.Add("A")
            lstLicht.Items.Add("D65")
            lstLicht.Items.Add("C")
            lstLicht.Items.Add("D50")
            lstLicht.Items.Add("D55")
            lstLicht.Items.Add("D75")
            lstLicht.Items.Add("E")
            lstLicht.Items.Add("Custom")
            lstLicht.Items.Add("FL11")
            lstLicht.SelectedIndex = 1
            ' The handler does not run before IsActivated: D65 is set here as it would set it.
            AktuellesLicht = 2

            lstDE.Items.Add("CIE-76")
            lstDE.Items.Add("CIE-94")
            lstDE.Items.Add("CIE-2000")
            lstDE.Items.Add("DIN99")
            lstDE.Items.Add("CMC 1:1")
            lstDE.Items.Add("CMC 2:1")
            ' CIE-76 is the first of six difference formulas. The list is disabled further down,
            ' so this selection stays fixed for the rest of the load.
            lstDE.SelectedIndex = 0

            lstDDE.Items.Add("0.5 DE")
            lstDDE.Items.Add("1.0 DE")
            lstDDE.Items.Add("1.5 DE")
            lstDDE.Items.Add("2.0 DE")
            lstDDE.Items.Add("2.5 DE")
            lstDDE.Items.Add("3.0 DE")
            lstDDE.Items.Add("3.5 DE")
            lstDDE.Items.Add("4.0 DE")
            lstDDE.Items.Add("4.5 DE")
            lstDDE.Items.Add("5.0 DE")
            lstDDE.Items.Add("5.5 DE")
            lstDDE.Items.Add("6.0 DE")
            lstDDE.Items.Add("6.5 DE")
            lstDDE.Items.Add("7.0 DE")

            ' Fourteen tolerance steps from 0.5 to 7.0 DE in steps of 0.5; the list starts
            ' disabled with 1.0 DE selected.
            lstDDE.Enabled = False
            lstDDE.SelectedIndex = 1

            cmdShowColor.Visible = False
            chkLAB.Visible = False
            chkLAB.Checked = False
            'save eingebaut
            If MyParent.Runs_On_Vista = True Then
                ' One of two embedded images is chosen by the Runs_On_Vista flag.
                PictureBox1.Image = My.Resources.Resources.vistaimg
            Else
                PictureBox1.Image = My.Resources.Resources.xpimg
            End If

#Region " Datatable zum ausrechnen der cie lab werte laden "
            'bereits am anfang die kompletten weice und grad werte aus schreiben und deren differenzen zum probenspektrum errechnen

            Dim myxmlPath As String

            ' All three cielab files go through the same steps: read the text, split it at the
            ' marker, check the part before the marker against the hash after it, decrypt, and
            ' load the plain XML into a DataSet through a temporary file.
            myxmlPath = frmUVIS.Data_Path & "\cielab\cielab.xml"
            myText = MyParent._Writer.ReadText(myxmlPath, FileMode.Open, myReadEncodingFolge)
            ' The marker is three U+0001 characters. It is built once here and reused for the
            ' other two files.
            myString = ChrW(1) & ChrW(1) & ChrW(1)
            ' An ordinal search compares raw characters, so culture rules cannot change where the
            ' marker is found.
            myIndex = myText.IndexOf(myString, StringComparison.Ordinal)
            If myIndex < 0 Then
                System.Media.SystemSounds.Exclamation.Play()
                MyParent._Writer.Save_Message = "   --- \cielab\cielab.xml not found!"
            End If
            ' Everything after the three marker characters is the stored hash, and everything
            ' before the marker is the payload. For example, with "ABCD" + marker + "XY", myIndex
            ' is 4, myparams is "XY" and myText becomes "ABCD".
            myparams = myText.Substring(myIndex + 3)
            myText = myText.Remove(myIndex)

            ' The hash is computed over the still-encrypted payload, so the comparison happens
            ' before decryption.
            myHash = MyParent.CreateHash(myText)

            ' A mismatch only plays the exclamation sound and sets Save_Message; the payload is
            ' still decrypted and loaded.
            If myparams <> myHash Then
                System.Media.SystemSounds.Exclamation.Play()
                MyParent._Writer.Save_Message = "   --- \cielab\cielab.xml hash code incorrect!!"
            End If
            ' The encryptor works through shared state, so the steps must run in this order: set
            ' the data, call Decrypt, then read the result.
            MyParent._Encryptor.Set_Data = myText
            MyParent._Encryptor.Decrypt()
            myText = MyParent._Encryptor.Get_Data

            ' The decrypted text is written to a file because DS_Read_XML takes a path. Any
            ' tmp.xml left from before is removed first, and the file is deleted right after it
            ' has been read.
            myxmlPath = frmUVIS.Data_Path & "\cielab\tmp.xml"
            If File.Exists(myxmlPath) Then File.Delete(myxmlPath)
            MyParent._Writer.SaveText(myText, myxmlPath, FileMode.Create, myReadEncodingFolge)

            ' A DataSet from an earlier load is disposed before it is replaced.
            If Not ds Is Nothing Then ds.Dispose() : ds = Nothing
            ds = New DataSet
            ' Each DataSet here and dtFavoriten get CI as their locale, so they all use one
            ' culture for string comparisons and filters.
            ds.Locale = CI

            ' Reset_XML_Counter is called before each XML read in this form.
            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(myxmlPath, ds, myReadEncodingFolge)
            File.Delete(myxmlPath)

            ' Tables are looked up by name, so the decrypted XML must contain tables named Grad
            ' and SF2.
            dtGrad = ds.Tables("Grad")
            dtSF = ds.Tables("SF2")

            ' The second file goes through the same pipeline as the first; only the file name, the
            ' target DataSet and the table name FL11 differ.
            myxmlPath = frmUVIS.Data_Path & "\cielab\fl11_ext.xml"
            myText = MyParent._Writer.ReadText(myxmlPath, FileMode.Open, myReadEncodingFolge)
            myIndex = myText.IndexOf(myString, StringComparison.Ordinal)
            If myIndex < 0 Then
                System.Media.SystemSounds.Exclamation.Play()
                MyParent._Writer.Save_Message = "   --- \cielab\fl11_ext.xml not found!"
            End If
            myparams = myText.Substring(myIndex + 3)
            myText = myText.Remove(myIndex)

            myHash = MyParent.CreateHash(myText)

            If myparams <> myHash Then
                System.Media.SystemSounds.Exclamation.Play()
                MyParent._Writer.Save_Message = "   --- \cielab\fl11_ext.xml hash code incorrect!"
            End If
            MyParent._Encryptor.Set_Data = myText
            MyParent._Encryptor.Decrypt()
            myText = MyParent._Encryptor.Get_Data

            myxmlPath = frmUVIS.Data_Path & "\cielab\tmp.xml"
            If File.Exists(myxmlPath) Then File.Delete(myxmlPath)
            MyParent._Writer.SaveText(myText, myxmlPath, FileMode.Create, myReadEncodingFolge)

            If Not dsFL11 Is Nothing Then dsFL11.Dispose() : dsFL11 = Nothing
            dsFL11 = New DataSet
            dsFL11.Locale = CI

            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(myxmlPath, dsFL11, myReadEncodingFolge)
            File.Delete(myxmlPath)

            dtFL11 = dsFL11.Tables("FL11")

            ' The third file goes through the same pipeline again and fills dsDevObs, from which
            ' the devobs table is taken.
            myxmlPath = frmUVIS.Data_Path & "\cielab\devobs_ext.xml"
            myText = MyParent._Writer.ReadText(myxmlPath, FileMode.Open, myReadEncodingFolge)
            myIndex = myText.IndexOf(myString, StringComparison.Ordinal)
            If myIndex < 0 Then
                System.Media.SystemSounds.Exclamation.Play()
                MyParent._Writer.Save_Message = "   --- \cielab\devobs_ext.xml not found!"
            End If
            myparams = myText.Substring(myIndex + 3)
            myText = myText.Remove(myIndex)

            myHash = MyParent.CreateHash(myText)

            If myparams <> myHash Then
                System.Media.SystemSounds.Exclamation.Play()
                MyParent._Writer.Save_Message = "   --- \cielab\devobs_ext.xml hash code incorrect!"
            End If
            MyParent._Encryptor.Set_Data = myText
            MyParent._Encryptor.Decrypt()
            myText = MyParent._Encryptor.Get_Data

            myxmlPath = frmUVIS.Data_Path & "\cielab\tmp.xml"
            If File.Exists(myxmlPath) Then File.Delete(myxmlPath)
            MyParent._Writer.SaveText(myText, myxmlPath, FileMode.Create, myReadEncodingFolge)

            If Not dsDevObs Is Nothing Then dsDevObs.Dispose() : dsDevObs = Nothing
            dsDevObs = New DataSet
            dsDevObs.Locale = CI

            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(myxmlPath, dsDevObs, myReadEncodingFolge)
            File.Delete(myxmlPath)

            dtDevObs = dsDevObs.Tables("devobs")


            ' The row count of the Grad table sets the length of every per-row array below. With 5
            ' rows, MaxRowIndex is 4 and each outer array gets 5 elements; with no rows,
            ' MaxRowIndex is -1, the arrays are empty and the loop does not run.
            MaxRowIndex = dtGrad.Rows.Count - 1

            ReDim Trans2(MaxRowIndex)
            ReDim fTrans2(MaxRowIndex)
            ReDim DevObserver(MaxRowIndex)
            ReDim SpektralWerte(MaxRowIndex)

            ' Each row gets Trubgrenze entries in Trans2 and fTrans2 (indexes 0 to Trubgrenze - 1)
            ' and three entries in DevObserver and SpektralWerte.
            For i As Integer = 0 To MaxRowIndex
                ReDim Trans2(i)(Trubgrenze - 1)
                ReDim fTrans2(i)(Trubgrenze - 1)
                ReDim DevObserver(i)(2)
                ReDim SpektralWerte(i)(2)
            Next i

            Trans2.Initialize()
            fTrans2.Initialize()
            DevObserver.Initialize()
            SpektralWerte.Initialize()

            ReDim Strahlung(MaxRowIndex)
            ReDim Strahlung2(MaxRowIndex)
            ReDim StrahlungFL11(MaxRowIndex)
            ReDim StrahlungA(MaxRowIndex)
            ReDim SpektraleWerte(MaxRowIndex)
            ReDim WaveL(MaxRowIndex)
            ' Each Nullwerte field gets two elements, indexes 0 and 1.
            ReDim Nullwerte.MM2(1)
            ReDim Nullwerte.MM10(1)
            ReDim Nullwerte.MM14(1)
            ReDim Nullwerte.MM20(1)
            ReDim Nullwerte.MM40(1)
            ReDim Nullwerte.MM50(1)

            Strahlung.Initialize()
            Strahlung2.Initialize()
            StrahlungFL11.Initialize()
            StrahlungA.Initialize()
            SpektraleWerte.Initialize()
            WaveL.Initialize()
            Nullwerte.MM2.Initialize()
            Nullwerte.MM10.Initialize()
            Nullwerte.MM14.Initialize()
            Nullwerte.MM20.Initialize()
            Nullwerte.MM40.Initialize()
            Nullwerte.MM50.Initialize()
#End Region


            Label1.Text = String.Empty
            txtICUMSA.Visible = False
            lblICUMSA.Visible = False

            ' In the starting state rbt2Grad is selected, chkDelta is off, and chkDelta and
            ' chkNeu1 are both held fixed by being disabled.
            rbt2Grad.Checked = True
            chkDelta.Checked = False
            chkDelta.Enabled = False

            chkNeu1.Checked = True
            chkNeu1.Enabled = False

            ' The first scale is selected only now, after the tables and arrays exist, so any
            ' SelectedIndexChanged handler raised by this assignment finds them in place.
            lstFarbmessung.SelectedIndex = 0

            ' Output and save buttons start disabled, as do saving references through
            ' boolSaveRefEnabled, the reference list and the name field.
            cmdPrint.Enabled = False
            cmdLöschen.Enabled = False
            cmdCopy.Enabled = False
            cmdLIS.Enabled = False
            cmdSaveScan.Enabled = False

            boolSaveRefEnabled = False
            cmdDeleteRef.Enabled = False

            lstRef.Enabled = False
            txtRefName.Enabled = False
            txtRefName.Text = String.Empty

            chkPresentReport.Checked = True

            ' The nominal value and tolerance of StandardMeasurement both start at zero.
            StandardMeasurement.NominalValue = 0
            StandardMeasurement.Tolerance = 0

            ' A value other than 0, 1 or 2 adds no mode text, so the label keeps whatever text it
            ' held before the appends below.
            Select Case MyParent._Color_Settings.Farbmodus
                Case 0
                    lblSysInfo.Text = MyParent._lang.GetLangVal("Farbmodus", "Normal")
                Case 1
                    lblSysInfo.Text = MyParent._lang.GetLangVal("Farbmodus", "Hoch")
                Case 2
                    lblSysInfo.Text = MyParent._lang.GetLangVal("Farbmodus", "Experte")
            End Select
            lblSysInfo.Text &= " ,  " & MyParent._Color_Settings.RGBText()

            ' lstDE was set to index 0 above and has not changed since, so during the load this
            ' always appends CIE-76. The other cases give texts that match the list entries.
            Select Case lstDE.SelectedIndex
                Case Is = 0 : lblSysInfo.Text &= " ,  dE : CIE-76"
                Case Is = 1 : lblSysInfo.Text &= " ,  dE : CIE-94"
                Case Is = 2 : lblSysInfo.Text &= " ,  dE : CIE-2000"
                Case Is = 3 : lblSysInfo.Text &= " ,  dE : DIN99"
                Case Is = 4 : lblSysInfo.Text &= " ,  dE : CMC(1:1)"
                Case Is = 5 : lblSysInfo.Text &= " ,  dE : CMC(2:1)"
                Case Else : lblSysInfo.Text &= " ,  dE : CIE-76"
            End Select

            ' A thickness of 0 is shown as Auto; any other value is shown plus 10 in mm, so 40
            ' appears as 50 mm.
            If MyParent._Color_Settings.RGBThickness = 0 Then
                lblSysInfo.Text &= " ,  Auto"
            Else
                lblSysInfo.Text &= " ,  " & (MyParent._Color_Settings.RGBThickness + 10).ToString(CI) & " mm"
            End If


            ''Referenzen laden


            For i As Integer = 0 To 6
                ' Indexes 0 to 6 of the first row of LStern, aStern and bStern are set to -999
                ' before the references are loaded.
                LStern(0)(i) = -999
                aStern(0)(i) = -999
                bStern(0)(i) = -999
            Next

            ' The field names are set before either LoadCieLabRefs or CreateCieLabRefs is called.
            SetRefFieldNames()

            ' An existing reference file is loaded; if there is none, it is created.
            If File.Exists(CieLabRefPfad) = True Then
                LoadCieLabRefs()
            Else
                CreateCieLabRefs()
            End If


            ' Clone copies only the structure of the first reference table, so DETable starts with
            ' the same columns and no rows. dsRef must hold at least one table by this point.
            DETable = dsRef.Tables(0).Clone()
            myxmlPath = frmUVIS.Data_Path & "\cielab\us_color.xml"
            ' Only whether us_color.xml exists is checked here; if it is missing, chkRGB is
            ' disabled.
            If Not File.Exists(myxmlPath) Then
                chkRGB.Enabled = False
            End If

            ' All six calibration labels get the same regular 8-point Arial font and a gray of 150
            ' in each color channel.
            lblCal50.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
            lblCal20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
            lblCal40.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
            lblCal14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
            lblCal10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
            lblCal2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)

            lblCal50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
            lblCal20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
            lblCal40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
            lblCal14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
            lblCal10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
            lblCal2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))

            cmdDeleteFromList.Enabled = False

            ' The difference-formula list is disabled, which keeps the CIE-76 selection made
            ' above.
            lstDE.Enabled = False
            MyParent._Geraet.NoCuvetteDetection = False
            MyParent._Color_Settings.PhEurColor = -99

            'save eingebaut
            If MyParent._Software.IsSave = True Then
                ' Label2 is shown only when IsSave is True.
                Label2.Visible = True
            Else
                Label2.Visible = False
            End If

            ' cmdWeiter is shown only when cell detection is checked, which follows the setting
            ' read at the start of the load.
            If chkKuevettenkennung.Checked = True Then
                cmdWeiter.Visible = True
            Else
                cmdWeiter.Visible = False
            End If

            cmdStop.Enabled = False

            chkUseList.Checked = False
            ExportTable = MyParent._Quariria_DB_Manager.Get_Data_Table

            ' The first three flags of every HeaderIsWritten entry are cleared, so each inner
            ' array must have at least three elements.
            For iTab As Integer = 0 To HeaderIsWritten.GetUpperBound(0)
                For jHead As Integer = 0 To 2
                    HeaderIsWritten(iTab)(jHead) = False
                Next
            Next

            ' Both spreadsheet export buttons start disabled.
            cmdExcel.Enabled = False
            cmdOpenOffice.Enabled = False

            Call CreateExTable()

            ' ReadFavorites runs after cmdDeleteFromList was disabled above, so its enabling of
            ' that button when favorites exist is the state that remains.
            ReadFavorites()

            PrepareMetamericIndex()


            ' cmdLIS stays disabled when no LIMS export type is set.
            If MyParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.nothing Then
                cmdLIS.Enabled = False
            End If

            ProgressBar1.Visible = False

            cmdDisableFavorite.Enabled = False

            ' Three report buffers are created, each with an initial capacity of 2000 characters
            ' that grows as needed.
            Reports(0) = New StringBuilder(2000)
            Reports(1) = New StringBuilder(2000)
            Reports(2) = New StringBuilder(2000)

        Catch ex As Exception
            ' The method name is passed so the log shows where the load failed.
            WriteError("Sub frmFarbe_Load", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills RefFieldNames with one column name per slot, from REF_NAME in slot 0 to DELETED in
    ''' slot 58. One slot is addressed through Trubgrenze instead of a literal index.
    ''' </summary>
    Private Sub SetRefFieldNames()
        RefFieldNames(0) = "REF_NAME"
        RefFieldNames(1) = "REF_L"
        RefFieldNames(2) = "REF_A"
        RefFieldNames(3) = "REF_B"
        RefFieldNames(4) = "REF_C"
        RefFieldNames(5) = "REF_H"
        RefFieldNames(6) = "REF_X"
        RefFieldNames(7) = "REF_Y"
        RefFieldNames(8) = "REF_Z"
        RefFieldNames(9) = "REF_U"
        RefFieldNames(Trubgrenze) = "REF_V"
        RefFieldNames(11) = "REF_SUV"
        RefFieldNames(12) = "REF_CUV"
        RefFieldNames(13) = "REF_HUV"
        RefFieldNames(14) = "REF_HL"
        RefFieldNames(15) = "REF_HA"
        RefFieldNames(16) = "REF_HB"
        RefFieldNames(17) = "REF_HC"
        RefFieldNames(18) = "REF_HH"
        RefFieldNames(19) = "X_FL11"
        RefFieldNames(20) = "Y_FL11"
        RefFieldNames(21) = "Z_FL11"
        RefFieldNames(22) = "REF_L99"
        RefFieldNames(23) = "REF_A99"
        RefFieldNames(24) = "REF_B99"
        RefFieldNames(25) = "REF_XA"
        RefFieldNames(26) = "REF_YA"
        RefFieldNames(27) = "REF_ZA"
        RefFieldNames(28) = "REF_XDEV"
        RefFieldNames(29) = "REF_YDEV"
        RefFieldNames(30) = "REF_ZDEV"
        RefFieldNames(31) = "REF_fL"
        RefFieldNames(32) = "REF_fA"
        RefFieldNames(33) = "REF_fB"
        RefFieldNames(34) = "REF_fC"
        RefFieldNames(35) = "REF_fH"
        RefFieldNames(36) = "REF_fX"
        RefFieldNames(37) = "REF_fY"
        RefFieldNames(38) = "REF_fZ"
        RefFieldNames(39) = "REF_fHL"
        RefFieldNames(40) = "REF_fHA"
        RefFieldNames(41) = "REF_fHB"
        RefFieldNames(42) = "REF_fU"
        RefFieldNames(43) = "REF_fV"
        RefFieldNames(44) = "REF_fSUV"
        RefFieldNames(45) = "REF_fCUV"
        RefFieldNames(46) = "REF_fHUV"
        RefFieldNames(47) = "POSITION"
        RefFieldNames(48) = "INTEGRATION"
        RefFieldNames(49) = "OBSERVER"
        RefFieldNames(50) = "SOURCE"
        RefFieldNames(51) = "CUVETTE"
        RefFieldNames(52) = "MEASUREMENT"
        RefFieldNames(53) = "DE_Type_Index"
        RefFieldNames(54) = "CREATED"
        RefFieldNames(55) = "CREATED_BY"
        RefFieldNames(56) = "DELETED_BY"
        RefFieldNames(57) = "DELETED_ON"
        RefFieldNames(58) = "DELETED"

    End Sub

#End Region

    ''' <summary>
    ''' Loads the favorites from FavoritePath into dtFavoriten and shows the entries not marked
    ''' deleted. A missing file, an empty filtered result or a read error each fall back to
    ''' InitializeFavorites.
    ''' </summary>
    Private Sub ReadFavorites()

        Try
            ' There are two Try blocks. The inner one covers reading and filtering and falls back
            ' to an empty layout on failure; the outer one logs anything else, including a failure
            ' inside the inner Catch.
            If File.Exists(FavoritePath) = True Then
                Try
                    dtFavoriten = New DataTable()
                    dtFavoriten.Locale = CI
                    MyParent._Writer.Reset_XML_Counter()
                    ' The file is read with the windows-1252 encoding, the same as the cielab
                    ' files.
                    MyParent._Writer.DT_Read_XML(FavoritePath, dtFavoriten, Encoding.GetEncoding("windows-1252"))

                    dvFavoriten = New DataView(dtFavoriten)
                    ' Rows whose deleted column is True are hidden from the view but stay in
                    ' dtFavoriten. The filter needs a Boolean column named deleted, which
                    ' InitializeFavorites also creates.
                    dvFavoriten.RowFilter = "[deleted] = False"

                    ' CheckFavoriteList runs before FillFavoriteList, and the delete button is
                    ' enabled only when at least one favorite is still visible.
                    If dvFavoriten.Count > 0 Then
                        CheckFavoriteList()
                        FillFavoriteList()
                        cmdDeleteFromList.Enabled = True
                    Else
                        ' When every row is marked deleted, the loaded table is kept but its
                        ' columns are replaced by the empty layout.
                        Call InitializeFavorites()
                    End If

                Catch ex As Exception
                    WriteError("Sub ReadFavorites(1)", ex)
                    InitializeFavorites()
                End Try

            Else
                Call InitializeFavorites()
            End If
        Catch ex As Exception
            WriteError("Sub ReadFavorites(2)", ex)
        End Try


    End Sub

    ''' <summary>
    ''' Gives dtFavoriten the column layout used for favorites. A table named Favorites is created
    ''' only when none exists; an existing table is reused and its columns are replaced.
    ''' </summary>
    Private Sub InitializeFavorites()

        Try
            If dtFavoriten Is Nothing Then
                dtFavoriten = New DataTable("Favorites")
                dtFavoriten.Locale = CI
            End If
            ' Clearing first means a repeated call leaves exactly one set of these 17 columns
            ' instead of failing on duplicate names.
            If dtFavoriten.Columns.Count > 0 Then dtFavoriten.Columns.Clear()
            ' System.Type.GetType with these full names resolves the core types String, Int32 and
            ' Boolean. The created and deleted_on columns hold text, not dates.
            dtFavoriten.Columns.Add("favorite_name", System.Type.GetType("System.String"))
            dtFavoriten.Columns.Add("lst_color", System.Type.GetType("System.Int32"))
            dtFavoriten.Columns.Add("lst_light", System.Type.GetType("System.Int32"))
            dtFavoriten.Columns.Add("lst_integration", System.Type.GetType("System.Int32"))
            dtFavoriten.Columns.Add("lst_klett", System.Type.GetType("System.Int32"))
            dtFavoriten.Columns.Add("cell_size", System.Type.GetType("System.String"))
            dtFavoriten.Columns.Add("cell_determination", System.Type.GetType("System.Boolean"))
            dtFavoriten.Columns.Add("only_present_protocol", System.Type.GetType("System.Boolean"))
            dtFavoriten.Columns.Add("use_sample_list", System.Type.GetType("System.Boolean"))
            dtFavoriten.Columns.Add("rgb", System.Type.GetType("System.Boolean"))
            dtFavoriten.Columns.Add("lab", System.Type.GetType("System.Boolean"))
            dtFavoriten.Columns.Add("is_two_grad", System.Type.GetType("System.Boolean"))
            dtFavoriten.Columns.Add("created", System.Type.GetType("System.String"))
            dtFavoriten.Columns.Add("created_by", System.Type.GetType("System.String"))
            dtFavoriten.Columns.Add("deleted_by", System.Type.GetType("System.String"))
            dtFavoriten.Columns.Add("deleted_on", System.Type.GetType("System.String"))
            ' This is the Boolean column that ReadFavorites filters on.
            dtFavoriten.Columns.Add("deleted", System.Type.GetType("System.Boolean"))
        Catch ex As Exception
            WriteError("Sub InitializeFavorites", ex)
        End Try
    End Sub


End Class
