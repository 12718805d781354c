Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " ### TYPES OF THE MAIN WINDOW ### "

    ''' <summary>
    ''' Original types handed to SaveOriginal; clsOriginal takes the file prefix from the value
    ''' (6 = "kinetic_").
    ''' </summary>
    Friend Enum devices As Integer
        MN_UVVIS = 6
    End Enum

#Region "Scan"

    ''' <summary>
    ''' One scan of the scan window: the points, their display settings, labels, peaks, valleys
    ''' and integrals, and the data written to and read from the netCDF file. A class: the
    ''' windows work on the scan in _Scans through local variables (e.g. IsSaved after saving).
    ''' Labels and Integrals start empty; the label and integral code grows them.
    ''' </summary>
    Friend Class Scan
        Friend XPoint() As Double
        Friend EPoint() As Double
        Friend TPoint() As Double
        Friend GPoint() As Double
        Friend TGPoint() As Double
        Friend ZPoint() As Double
        Friend Count As Integer
        Friend Labels() As ScanLabel = New ScanLabel() {}
        Friend Peaks() As Berg
        Friend Valleys() As Tal
        Friend Integrals() As ScanIntegral = New ScanIntegral() {}
        Friend ZeroLinePoints As ScanZeroLine
        Friend PeakCount As Integer
        Friend ValleyCount As Integer
        Friend IntegralCount As Integer
        Friend ExperimentTitle As String
        Friend GeneralExperimentTitle As String
        Friend SampleName As String
        Friend SampleAmount As String
        Friend SampleComments As String
        Friend SampleID As String
        Friend DetectorName As String
        Friend Company As String
        Friend Owner As String
        Friend LOperator As String
        Friend OriginalFileName As String
        Friend PresentFileName As String
        Friend ParentScan As String
        Friend Software_Version As String
        Friend Modified As String
        Friend GUID As String
        Friend HashCode As String
        Friend Report As String
        Friend extern_abzisse_unit As String
        Friend extern_ordinate_unit As String
        Friend IsSaved As Boolean
        Friend IsDeleted As Boolean
        Friend IsLampLine As Boolean
        Friend IsEnhanced As Boolean
        Friend Null_Is_Calculated As Boolean
        Friend Use_Factor As Boolean
        Friend Peak_Descriptions As Boolean
        Friend HasSavedPeaks As Boolean
        Friend Y_Shift As Double
        Friend X_Shift As Double
        Friend Y_Multiplicator As Double
        Friend ScalingFactor As Double
        Friend FactorX As Double
        Friend FactorY As Double
        Friend Smooth_Factor As Double
        Friend peak_min_height As Double
        Friend peak_de As Double
        Friend peak_edge As Double
        Friend Minimum_X_Value As Double
        Friend Maximum_X_Value As Double
        Friend Minimum_Y_Value As Double
        Friend Maximum_Y_Value As Double
        Friend TimeStamp As Double
        Friend DateStamp As Date
        Friend Smooth As Integer
        Friend Grid_X As Integer
        Friend Grid_Y As Integer
        Friend Peak_marks As Integer
        Friend Valley_marks As Integer
        Friend Derivation As Integer
        Friend X_Resolution As Integer
        Friend DrawColor As Color
    End Class

    ''' <summary>
    ''' Text label of a scan; PeakIndex below 0 marks a label set by the user, not by a peak.
    ''' </summary>
    Friend Structure ScanLabel
        Dim posX As Double
        Dim posY As Double
        Dim FixedXPosition As Double
        Dim FixedYPosition As Double
        Dim Width As Double
        Dim Height As Double
        Dim Text As String
        Dim Font As Font
        Dim Color As Color
        Dim Vertical As Boolean
        Dim PeakIndex As Integer
        Dim MeasuredAsAbsorption As Boolean
        Dim Index As Integer
        Dim Deletead As Boolean
    End Structure

    ''' <summary>
    ''' Integral of a scan between two X indices, with the label that shows its value.
    ''' </summary>
    Friend Structure ScanIntegral
        Dim Left_Index_X As Integer
        Dim Right_Index_X As Integer
        Dim Label_Index As Integer
    End Structure

    ''' <summary>
    ''' Points of the zero (base) line set by the user in the scan window.
    ''' </summary>
    Friend Structure ScanZeroLine
        Dim X() As Double
        Dim Y() As Double
    End Structure

    ''' <summary>
    ''' Peak of a scan (maximum with its flanks, half width and Gauss values).
    ''' </summary>
    Friend Structure Berg
        Dim No As Integer
        Dim MaximumXValue As Double
        Dim MaximumYValue As Double
        Dim MaximumValueIndex As Integer
        Dim LeftXValue As Double
        Dim LeftYValue As Double
        Dim LeftValueIndex As Integer
        Dim RightXValue As Double
        Dim RightYValue As Double
        Dim RightValueIndex As Integer
        Dim Width As Double
        Dim HalfHeight As Double
        Dim HWIndexL As Integer
        Dim HWIndexR As Integer
        Dim Asymetry As Double
        Dim Efficiency As Double
        Dim Integral As Double
        Dim GaussIntegral As Double
        Dim GaussF1 As Double
        Dim GaussF2 As Double
        Dim GaussS1 As Double
        Dim GaussS2 As Double
        Dim Deleted As Boolean
        Dim MeasuredAsAbsorption As Boolean
    End Structure

    ''' <summary>
    ''' Valley of a scan (minimum with its flanks).
    ''' </summary>
    Friend Structure Tal
        Dim No As Integer
        Dim MinimumXValue As Double
        Dim MinimumYValue As Double
        Dim MinimumValueIndex As Integer
        Dim LeftXValue As Double
        Dim LeftYValue As Double
        Dim LeftValueIndex As Integer
        Dim RightXValue As Double
        Dim RightYValue As Double
        Dim RightValueIndex As Integer
        Dim Deleted As Boolean
        Dim MeasuredAsAbsorption As Boolean
    End Structure

    ''' <summary>
    ''' Points of a scan after clsScanNormalizer.Normalize.
    ''' </summary>
    Friend Structure NewScanValues
        Dim X() As Double
        Dim Y() As Double
    End Structure

    ''' <summary>
    ''' General data for scanning and the scan graphic (axes, zoom, export).
    ''' </summary>
    Friend Structure ScanEinstellungen
        Dim Present_Scan_Color As Color
        Dim Automatic_Scale_X As Boolean
        Dim Automatic_Scale_Y As Boolean
        Dim Start_Value_X As Double
        Dim End_Value_X As Double
        Dim Interval_X As Double
        Dim Start_Value_Y As Double
        Dim End_Value_Y As Double
        Dim Interval_Y As Double
        Dim Start_Zoom_Value_X As Double
        Dim End_Zoom_Value_X As Double
        Dim Start_Zoom_Value_Y As Double
        Dim End_Zoom_Value_Y As Double
        Dim Zoom_Level As Integer
        Dim Is_Zoom_Image As Boolean
        Dim Is_New_Scan As Boolean
        Dim Min_Width As Double
        Dim Overwrite_Scans As Boolean
        Dim Small_Symbols As Boolean
        Dim Show_Report As Boolean
        Dim Export_All_Scans As Boolean
        Dim Faktor_X As Double
        Dim Faktor_Y As Double
        Dim b_X As Double
        Dim b_Y As Double
    End Structure

    ''' <summary>
    ''' Indices of the present scan, peak and valley and the scan counters.
    ''' </summary>
    Friend Structure ScanIndices
        Dim PresentScan As Integer
        Dim ScanPageCount As Integer
        Dim AnzahlScans As Integer
        Dim GeloeschteScans As Integer
        Dim PresentPeak As Integer
        Dim PresentValley As Integer
    End Structure

    ''' <summary>
    ''' Colours, line widths and switches of the scan graphic; Image is the picture box that
    ''' clsDrawScan draws the scans into.
    ''' </summary>
    Friend Structure GraphSettings
        Dim ShowExtinction As Boolean
        Dim Draw_Thick_Line As Boolean
        Dim UseCross As Boolean
        Dim UseCursorInfo As Boolean
        Dim Draw_Zero_Line As Boolean
        Dim Draw_Gauss As Boolean
        Dim Draw_Numbers As Boolean
        Dim Draw_Lines As Boolean
        Dim Draw_Text As Boolean
        Dim Draw_Points As Boolean
        Dim Force_Zero As Boolean
        Dim Is_Zero As Boolean
        Dim Grid_Color As Color
        Dim Graph_Color As Color
        Dim Point_Color As Color
        Dim Grid_Line_Width As Integer
        Dim Graph_Line_Width As Integer
        Dim Point_Line_Width As Integer
        Dim Image As PictureBox
        Dim Unit As String
    End Structure

#End Region

#Region "Methods and measurements"

    ''' <summary>
    ''' Parameters of a method as stored in the method file and sent to the photometer; the
    ''' values are kept as text.
    ''' </summary>
    Friend Structure MethodParameter
        Dim MethodNumber As String
        Dim MethodName As String
        Dim MethodType As String
        Dim CalculationType As String
        Dim Unit As String
        Dim Form As String
        Dim Decimals As String
        Dim Cuvette As String
        Dim Correction As String
        Dim Direction As String
        Dim Wavelength1 As String
        Dim Wavelength2 As String
        Dim Wavelength3 As String
        Dim Wavelength4 As String
        Dim F0 As String
        Dim F1 As String
        Dim F2 As String
        Dim F3 As String
        Dim F4 As String
        Dim Range1 As String
        Dim Range2 As String
        Dim Time1 As String
        Dim Time2 As String
        Dim IsScanKinetic As String
        Dim ScanKineticNumber As String
        Dim ScanKineticTime As String
        Dim MeasureTurbidity As String
        Dim BAR_Code_Number As Integer
    End Structure

    ''' <summary>
    ''' Nominal value and tolerance of a standard measured with a sample.
    ''' </summary>
    Friend Structure StandardMeasurement
        Dim NominalValue As Double
        Dim Tolerance As Double
    End Structure

    ''' <summary>
    ''' One colour measurement (tristimulus and CIELab values, observer, light and scale).
    ''' </summary>
    Friend Structure ColorMeasurement
        Dim Index As Integer
        Dim Name As String
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim xx As Double
        Dim yy As Double
        Dim L As Double
        Dim a As Double
        Dim b As Double
        Dim Observer As Integer
        Dim Source As Integer
        Dim KüvettenIndex As Integer
        Dim Scale As Integer
    End Structure

    ''' <summary>
    ''' Data of the present measurement (titles, sample, cuvette, wavelengths, kinetics).
    ''' </summary>
    Friend Structure tmpData
        Dim ExperimentTitle As String
        Dim GeneralExperimentTitle As String
        Dim SampleID As String
        Dim SampleName As String
        Dim SampleComments As String
        Dim SampleAmount As String
        Dim TimeStamp As String
        Dim DateStamp As String
        Dim Version As String
        Dim HashValue As String
        Dim CuvetteString As String
        Dim ParentScanName As String
        Dim ScanVerduennungsfaktor As Integer
        Dim CuvetteIndex As Integer
        Dim CuvetteType As Integer
        Dim W1 As Integer
        Dim W2 As Integer
        Dim Interval As Integer
        Dim Time As Integer
        Dim Kontrollminuten As Integer
        Dim Ableitung As Integer
        Dim ScanGrid_X As Boolean
        Dim ScanGrid_Y As Boolean
        Dim ParametersAreSet As Boolean
        Dim Luft As Boolean
        Dim Kontrolle As Boolean
        Dim UseList As Boolean
        Dim dt As DataTable
        Dim StdM As StandardMeasurement
    End Structure

    ''' <summary>
    ''' Switches and counters of the enzymatic, brewery and colour measurements.
    ''' </summary>
    Friend Structure Measurements
        Dim FehlerStellen As Integer
        Dim LetzterLampentest As Integer
        Dim EnzymTestFaktor As Integer
        Dim EnzymeDoppel As Boolean
        Dim EnzymeKontrolle As Boolean
        Dim EnzymeEinzelnMessen As Boolean
        Dim EnzymeNewOrder As Boolean
        Dim EnzymeKuevettenKennung As Boolean
        Dim BierKuevettenKennung As Boolean
        Dim FarbKuevettenKennung As Boolean
    End Structure

    ''' <summary>
    ''' Reference values of the device test.
    ''' </summary>
    Friend Structure RefTest
        Dim D2Peak1Lit As Double
        Dim D2Peak2Lit As Double
        Dim D2Peak3Lit As Double
        Dim WL_Correctness As Double
        Dim D2Lampe1 As Integer
        Dim D2Lampe2 As Integer
        Dim HalLamp1 As Integer
        Dim HalLamp2 As Integer
        Dim HalLamp350 As Integer
        Dim HalLamp354 As Integer
        Dim HalLamp360 As Integer
        Dim ToluoleRatio As Double
        Dim Holmium360 As Double
        Dim Holmium453 As Double
        Dim Holmium536 As Double
        Dim Holmium637 As Double
        Dim NanoWL() As String
        Dim NanoExt1() As Double
        Dim NanoExt2() As Double
        Dim NanoTolerance1() As Double
        Dim NanoTolerance2() As Double
        Dim NanoExp As String
        Dim NanoLOT As String
        Dim NanoRemark As String
    End Structure

    ''' <summary>
    ''' Holmium wavelengths read from a VIS photometer (-99 = not read).
    ''' </summary>
    Friend Structure VisRefTest
        Dim Holmium360 As Double
        Dim Holmium453 As Double
        Dim Holmium536 As Double
        Dim Holmium637 As Double
    End Structure

#End Region

#Region "Settings"

    ''' <summary>
    ''' States and settings of the program.
    ''' </summary>
    Friend Structure SoftwareSettings
        Dim Abbrechen As Boolean
        Dim IsBusy As Boolean
        Dim IsSystem As Boolean
        Dim IsSave As Boolean
        Dim IsLoaded As Boolean
        Dim IsActivated As Boolean
        Dim IsInEditMode As Boolean
        Dim IsNTFS As Boolean
        Dim FormIstGeschlossen As Boolean
        Dim FormDisposing As Boolean
        Dim Sprache As String
        Dim Protokollsprache As String
        Dim DateFormat As String
        Dim TimeFormat As String
        Dim MNCultureString As String
        Dim MutexName As String
        Dim TestVersion As String
        Dim ErrorNumber As Integer
        Dim MessageNumber As Integer
        Dim PauseType As Integer
        Dim OpenGUIDCounter As Integer
        Dim UnhandledExceptions As Integer
        Dim ValueColumns() As Integer
        Dim ShowBioAnwendungen As Boolean
        Dim ShowGUIDAnwendungen As Boolean
        Dim ShowSpezialAnwendungen As Boolean
        Dim ShowIQKAnwendungen As Boolean
        Dim ShowLISMessage As Boolean
        Dim ShowStartMessage As Boolean
        Dim ShowProgressbar As Boolean
        Dim StopASStandard As Boolean
        Dim MailIsAllowed As Boolean
        Dim UseAuthentication As Boolean
        Dim UseFontChecker As Boolean
        Dim NanocheckIsRunning As Boolean
        Dim NanocheckIsSet As Boolean
        Dim ScanSampleListIsRunning As Boolean
        Dim HasCocaCola As Boolean
        Dim HasJalviRo As Boolean
        Dim HasXFarbe As Boolean
        Dim HatDrucker As Boolean
        Dim CanDelete As Boolean
        Dim EnergieSparModus As Boolean
        Dim PortIsActive As Boolean
        Dim MausIstDa As Boolean
        Dim GrantedOwnership As Boolean
        Dim RALLAVIK_Estimated_Values As Boolean
        Dim RALLAVIK_Overwrite_Values As Boolean
        Dim Is64BitSystem As Boolean
        Dim Is32BitProcess As Boolean
    End Structure

    ''' <summary>
    ''' The connected photometer. ConnectionType: -99 none, 0 UV/VIS, 1 VIS.
    ''' </summary>
    Friend Structure Device
        Friend Enum Devices As Integer
            GarraVio = 0
            QuaririaVIS = 1
        End Enum
        Dim ConnectionType As Integer
        Dim Seriennummer As String
        Dim LetzteSeriennummer As String
        Dim PhotometerVersion As String
        Dim InitialerCOMName As String
        Dim BenutzterPortName As String
        Dim UsedAutosamplerPort As String
        Dim LetzteWL As String
        Dim Einheit As String
        Dim NeuNullCuvette As String
        Dim intSeriennummer As Integer
        Dim minimaleWellenLaenge As Integer
        Dim UVBorder As Integer
        Dim GetNTUBorder As Integer
        Dim StreyCal() As Integer
        Dim OutOfRange As Boolean
        Dim IsIncompatible As Boolean
        Dim IstLampentest As Boolean
        Dim Hat40MM As Boolean
        Dim HatStreulichtKalibrierung As Boolean
        Dim AllowEnzymaticTests As Boolean
        Dim AllowSelfCalibration As Boolean
        Dim AllowTurbidity As Boolean
        Dim VisCanSetHolmWLs As Boolean
        Dim NoCuvetteDetection As Boolean
        Dim ZeroValuesAreOK As Boolean
        Dim LostConnection As Boolean
    End Structure

    ''' <summary>
    ''' Printing: present page and line, protocol text, footer and the fonts of the printouts.
    ''' </summary>
    Friend Structure DruckerSettings
        Dim PrintProtocol As String
        Dim PrintProtocolName As String
        Dim FileGuid As String
        Dim Seite As Integer
        Dim AktuelleZeile As Integer
        Dim LetzterGedruckterScan As Integer
        Dim PrintFooter As Integer
        Dim Anzahl As Integer
        Dim AnzahlSeiten As Integer
        Dim PrintHash As Boolean
        Dim UseGUID As Boolean
        Dim UseLogo As Boolean
        Dim Font16Bold As Font
        Dim Font12BoldIT As Font
        Dim Font10Normal As Font
        Dim Font10Bold As Font
        Dim Font9Normal As Font
        Dim Font9Bold As Font
        Dim Font8Normal As Font
    End Structure

    ''' <summary>
    ''' The user of the program and the machine.
    ''' </summary>
    Friend Structure Anwender
        Dim User_Name As String
        Dim Domain_Name As String
        Dim Computer_Name As String
        Dim Company_Name As String
        Dim Os As String
        Dim Role As String
        Dim Photometer_User As String
        Dim HashCode As String
        Dim Current_Directory As String
        Dim System_Directory As String
        Dim Processor_Count As Integer
        Dim Working_Set As Long
        Dim User_Interactive As Boolean
        Dim Is_Staff As Boolean
        Dim Is_Administrator As Boolean
        Dim Is_Authenticated As Boolean
    End Structure

    ''' <summary>
    ''' Colour measurement settings.
    ''' </summary>
    Friend Structure FarbEinstellungen
        Dim SayboltAlpha As Double
        Dim SayboltBeta As Double
        Dim SayboltTheta As Double
        Dim RGBThickness As Integer
        Dim RGBType As Integer
        Dim PhEurColor As Integer
        Dim BrixColor As Integer
        Dim Farbmodus As Integer
        Property RGBText As String
        Dim ShowAllColorIndexes As Boolean
        Dim IsBradford As Boolean
        Dim ShowMetamericIndex As Boolean
        Dim FlowCellMode As Boolean
    End Structure

    ''' <summary>
    ''' LIMS export settings (file _LIMS.xml, see SaveLIMSSettings).
    ''' </summary>
    Friend Structure LIMS_Set
        Dim Type As Integer
        Dim StartChar As Integer
        Dim SepChar As Integer
        Dim EndChar As Integer
        Dim LineEnd As Integer
        Dim CheckSumPos As Integer
        Dim COMPort As Integer
        Dim Baud As Integer
        Dim DBits As Integer
        Dim SBits As Integer
        Dim Parity As Integer
        Dim HandShake As Integer
        Dim TCP_Port As Integer
        Dim FieldCount As Integer
        Dim AdditionalFieldsCount As Integer
        Dim TimerInterval As Integer
        Dim MaximumWaitTime As Integer
        Dim Encoding As Integer
        Dim Server As String
        Dim FilePath As String
        Dim FileName As String
        Dim AcronFilePath As String
        Dim Dezimaltrennzeichen As String
        Dim CheckSum As Boolean
        Dim EnableDTR As Boolean
        Dim EnableRTS As Boolean
        Dim AddCounter As Boolean
        Dim AllowZeroFields As Boolean
        Dim UseAlternativeNames As Boolean
        Dim IncludeColumnName As Boolean
        Dim SendSingleDataRows As Boolean
        Dim UseEstimetedMinValue As Boolean
        Dim UseEstimetedMaxValue As Boolean
        Dim UseAcronValriablePlace As Boolean
        Dim UseAcronValriableType As Boolean
        Dim DatumIstEinFeld As Boolean
        Dim ProbenahmeDatum As Boolean
        Dim ProbenahmeZeit As Boolean
        Dim Probenehmer As Boolean
        Dim Probetyp As Boolean
        Dim IsRemovableDisk As Boolean
        Dim ChangeSamplePlace As Boolean
        Dim StandardFieldsSendTo() As Boolean
        Dim StandardFieldSize() As Integer
        Dim StandardFieldPosition() As Integer
        Dim StandardFieldName() As String
        Dim AdditionalFieldName() As String
        Dim AdditionalFieldSize() As Integer
        Dim AdditionalFieldPosition() As Integer
        Dim AdditionalFieldValue() As String
    End Structure

    ''' <summary>
    ''' The customer (letter head of the printouts).
    ''' </summary>
    Friend Structure Kunde
        Dim Index As Integer
        Dim Z1L As String
        Dim Z1R As String
        Dim Z2 As String
        Dim Z3 As String
        Dim Position As Integer
        Dim Image As Image
        Dim Image_Name As String
        Dim ImageSize As Integer
        Dim ImagePosition As Integer
    End Structure

    ''' <summary>
    ''' Installed office programs and how tables are saved and opened.
    ''' </summary>
    Friend Structure AllOfficeAppliactions
        Dim HasOpenOffice As Boolean
        Dim HasLibreOffice As Boolean
        Dim HasExcelOffice As Boolean
        Dim UseOpenOffice As Boolean
        Dim StartExcelApplication As Boolean
        Dim StartOOApplication As Boolean
        Dim SaveOriginalExcelFormat As Boolean
        Dim SaveOriginalOOFormat As Boolean
        Dim LibreOfficeVersion As String
        Dim OpenOfficeVersion As String
        Dim ExcelOfficeVersion As String
        Dim ExcelOfficeVersionName As String
    End Structure

    ''' <summary>
    ''' Control characters of the serial protocols.
    ''' </summary>
    Friend Structure Characters
        Dim NUL As Char
        Dim SOH As Char
        Dim STX As Char
        Dim ETX As Char
        Dim EOT As Char
        Dim ENQ As Char
        Dim ACK As Char
        Dim BEL As Char
        Dim BS As Char
        Dim TAB As Char
        Dim LF As Char
        Dim VT As Char
        Dim FF As Char
        Dim CR As Char
        Dim SO As Char
        Dim SI As Char
        Dim DLE As Char
        Dim DC1 As Char
        Dim DC2 As Char
        Dim DC3 As Char
        Dim SEP As Char
    End Structure

    ''' <summary>
    ''' Size and state (0 normal, 1 minimized, 2 maximized) of the main window.
    ''' </summary>
    Friend Structure AnwendungsFenster
        Dim Width As Integer
        Dim Height As Integer
        Dim WindowsState As Integer
    End Structure

    ''' <summary>
    ''' Database of the measurements. ConnectionType is kept as the number stored in the settings.
    ''' </summary>
    Friend Structure DataBaseServerSettings
        Dim ConnectionType As Integer
        Dim ConnectionString As String
        Dim TableName As String
        Dim DatabaseName As String
        Dim ServerName As String
        Dim UserName As String
        Dim PWD As String
    End Structure

    ''' <summary>
    ''' Internet addresses of the update, the nanocheck data and the version files.
    ''' </summary>
    Friend Structure HTTPData
        Dim HttpPfadUpdate As String
        Dim HttpPfadNanoCheck As String
        Dim HttpPfadUVVersion As String
        Dim HttpPfadImportantInformation As String
        Dim InternetStatus As String
    End Structure

#End Region

#Region "Dialog results"

    ''' <summary>
    ''' Path chosen in a file or folder dialog and the dialog's result.
    ''' </summary>
    Friend Structure OpenPathResult
        Dim Path As String
        Dim Result As DialogResult
    End Structure

    ''' <summary>
    ''' Content of an error e-mail.
    ''' </summary>
    Friend Structure EmailContent
        Dim MailAdress As String
        Dim ErrorMessage As String
        Dim Name As String
        Dim Telefon As String
    End Structure

    ''' <summary>
    ''' Write right of the user on a file (see clsMessageWriter.CanWriteToFile).
    ''' </summary>
    Friend Structure MN_Schreibrechte
        Dim Index As Integer
        Dim Result As String
        Dim Right As String
        Dim RightValue As Integer
    End Structure

#End Region

#End Region

End Class
