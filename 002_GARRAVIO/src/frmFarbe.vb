' Builds the text report for a colour measurement on this form and disposes the form's resources.
' GetReport assembles the report for the sample at VarPos. It adds the header through
' GetReportHeader once per colour mode, then the data and CIELab sections, then sections picked by
' the RGB check box, the selected colour scale and the show-all flag. Both methods switch the
' parent form to the protocol language while texts are looked up and back to the form language
' before returning. GetReportHeader records in HeaderIsWritten(0)(ColorMode) that the header is
' done, which keeps GetReport from writing it again.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmFarbe
	Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Cleanup saves the references and favourites and gives mnBier back.
            If disposing AndAlso components IsNot Nothing Then
                ' Cleanup runs only when the form is disposed explicitly and the designer
                ' container exists; if components is Nothing, neither Cleanup nor the container
                ' dispose runs.
                Cleanup()
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if Cleanup or the container
            ' dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' GetReport adds the turbidity note to this label's existing text, so the label shows the
    ''' result together with that note.
    ''' </summary>
    Public WithEvents lblErgebnis2 As System.Windows.Forms.Label

    Friend Farbrechner As clsColor
    Private MyParent As frmUVIS
    Private Opener As frmProbenwechsler
    Private SpektrumFenster As frmFarbspektrum
    Private Farbtafel As frmNormfarbtafel
    Private StandardFenster As frmFarbstandard
    Private SpielFenster As frmFarbrechner
    ''' <summary>
    ''' Turbidity threshold for GetReport: a Truebung of 10 adds no note, while 11 adds the turbid
    ''' note to lblErgebnis2.
    ''' </summary>
    Private Const Trubgrenze As Integer = 10
    Private kk As Double()
    Private CustomS As Double()
    Private ds As System.Data.DataSet
    Private dtSF As System.Data.DataTable
    Private dtGrad As System.Data.DataTable
    Private row As System.Data.DataRow
    Private dsFL11 As System.Data.DataSet
    Private dtFL11 As System.Data.DataTable
    Private dsDevObs As System.Data.DataSet
    Private dtDevObs As System.Data.DataTable
    Private dvRef As System.Data.DataView
    Private dsRef As System.Data.DataSet
    Private dtRef As System.Data.DataTable
    Private rowRef As System.Data.DataRow
    Private DETable As System.Data.DataTable
    Private ListDS As System.Data.DataSet
    Private ListTable As System.Data.DataTable
    Private ExportRow As System.Data.DataRow
    Private ExportTable As System.Data.DataTable
    Private dtFavoriten As System.Data.DataTable
    Private dvFavoriten As System.Data.DataView
    Private GardnerTrans As Double()
    Private Wellenlaenge As Integer()
    Private Nullwerte As ZeroValues
    Private MessWerte As Integer()
    Private Transmission As Double()
    Private Transmission2 As Double()
    Private fTrans2 As Double()()
    Private WaveL As Integer()
    Private Strahlung As Double()
    Private Strahlung2 As Double()
    Private StrahlungFL11 As Double()
    Private StrahlungA As Double()
    Private SpektraleWerte As Double()
    Private RefNames As String()
    Private Z1 As String()
    Private Z2 As String()
    Private X1 As String()
    Private X2 As String()
    Private Const PI3 As Double = 2.5066282746
    Friend NullIsMeasured As NullIstGemessen
    Private OnlineFenster As frmOnline
    Private ExTable As System.Data.DataTable
    Private ExRow As System.Data.DataRow
    Private Font16 As System.Drawing.Font
    Private Font16IT As System.Drawing.Font
    Private Font12IT As System.Drawing.Font
    Private Font12Normal As System.Drawing.Font
    Private Font12Bold As System.Drawing.Font
    Private Font10Bold As System.Drawing.Font
    Private Font10 As System.Drawing.Font
    Private Font9BoldItalic As System.Drawing.Font
    Private Font9Bold As System.Drawing.Font
    Private Font9Normal As System.Drawing.Font
    Private Font8 As System.Drawing.Font
    Private Messung As frmUVIS.ColorMeasurement()

    ''' <summary>
    ''' Returns the report text and does not write it anywhere itself. On an exception the error is
    ''' logged and whatever text was built so far is returned, so callers can get a partial report.
    ''' </summary>
    Private Function GetReport(ByVal ColorMode As Integer, ByVal WriteResult As Boolean) As String

        Dim FilterReport As New System.Text.StringBuilder(5000)
        Try
            ' Set before any section is built, so it is True even if building the report fails
            ' later.
            TestIsMeasured = True

            ' The header is added only for the first report of each colour mode. GetReportHeader
            ' sets the flag, so later calls with the same ColorMode start directly with the data
            ' section.
            If HeaderIsWritten(0)(ColorMode) = False Then
                FilterReport.Append(Me.GetReportHeader(VarPos, ColorMode))
            End If
            ' The data and CIELab sections are always included, whatever scale is selected.
            FilterReport.Append(Me.GetData_Report(VarPos))
            FilterReport.Append(Me.GetCIELab_Report(VarPos, ColorMode, WriteResult))

            If chkRGB.Checked = True Then
                FilterReport.Append(Me.GetRGB_Report(VarPos, ColorMode))
            End If

            ' Each selected scale index adds at most one extra section: 1 and 4 to 20 map to their
            ' own report methods. Indices 0, 2 and 3 add nothing beyond CIELab and optional RGB.
            If lstFarbmessung.SelectedIndex = 1 Then FilterReport.Append(Me.GetCIELuv_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 4 Then FilterReport.Append(Me.GetHunter_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 5 Then FilterReport.Append(Me.GetPtCo_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 6 Then FilterReport.Append(Me.GetGardner_Report(VarPos))

            If lstFarbmessung.SelectedIndex = 7 Then FilterReport.Append(Me.GetSaybolt_Report(VarPos))

            If lstFarbmessung.SelectedIndex = 8 Then FilterReport.Append(Me.GetIod_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 9 Then FilterReport.Append(Me.GetKlett_Report(VarPos))

            If lstFarbmessung.SelectedIndex = 10 Then FilterReport.Append(Me.GetASTM_Report(VarPos))

            If lstFarbmessung.SelectedIndex = 11 Then FilterReport.Append(Me.GetADMI_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 12 Then FilterReport.Append(Me.GetBier_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 13 Then FilterReport.Append(Me.GetICUMSA_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 14 Then FilterReport.Append(Me.GetYI_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 15 Then FilterReport.Append(Me.GetHI_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 16 Then FilterReport.Append(Me.GetPhEur_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 17 Then FilterReport.Append(Me.GetUSP_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 18 Then FilterReport.Append(Me.GetDIN99_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 19 Then FilterReport.Append(Me.GetDensity_Report(VarPos, ColorMode))

            If lstFarbmessung.SelectedIndex = 20 Then FilterReport.Append(Me.GetColouration_Report(VarPos))

            ' The combined report of all colour numbers is added on top of the selected scale's
            ' section, not instead of it.
            If AlleFarbzahlenZeigen = True Then FilterReport.Append(Me.GetAllReport(VarPos))

            ' Switched to the protocol language so that the turbidity note below uses the report
            ' language and not the on-screen language.
            Me.MyParent.SetProtocolLanguage()

            If Truebung > Trubgrenze Then
                Me.lblErgebnis2.Text &= " " & Me.MyParent._lang.GetLangVal("General", "IsTurbidlbl")
            End If

        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetReport", ex)
        End Try

        ' Kept outside the Try so the form language is restored even when an exception was caught
        ' above.
        Me.MyParent.SetFormLanguage()

        Return FilterReport.ToString()

    End Function

    ''' <summary>
    ''' Builds the header: the instrument title, an optional flow-cell line, the geometry, light
    ''' source and observer, the user, computer and serial number. Dif is used only in the error
    ''' message.
    ''' </summary>
    Private Function GetReportHeader(ByVal Dif As Integer, ByVal ColorMode As Integer) As String

        Dim Text As New System.Text.StringBuilder(5000)

        Try
            Me.MyParent.SetProtocolLanguage()
            ' Uses one title when the connection type is UV_VIS or NONE and the VIS title for any
            ' other connection type.
            If Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Or Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then Text.Append("BRIBEREN QUARIRIA® UV/VIS" & vbCrLf & vbCrLf) Else Text.Append("BRIBEREN QUARIRIA® VIS" & vbCrLf & vbCrLf)
            If MyParent._Color_Settings.FlowCellMode Then
                Text.Append(vbCrLf)
                Text.Append(MyParent._lang.GetLangVal("frmRGB", "chkFlowCellMode") & ",  ")
            End If
            Text.Append(Me.MyParent._lang.GetLangVal("frmFarbe", "BoxFarbe") & vbCrLf)
            Text.Append(vbCrLf)

            Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Geometry") & ",  ")
            ' The geometry text key is the list index plus one, so index 0 gives "CIE Method1" and
            ' index 16 gives "CIE Method17". With no selection (-1) nothing is appended, including
            ' the line break, so the light source continues on the same line.
            If lstIntegration.SelectedIndex = 0 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method1") & vbCrLf)
            If lstIntegration.SelectedIndex = 1 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method2") & vbCrLf)
            If lstIntegration.SelectedIndex = 2 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method3") & vbCrLf)
            If lstIntegration.SelectedIndex = 3 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method4") & vbCrLf)
            If lstIntegration.SelectedIndex = 4 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method5") & vbCrLf)
            If lstIntegration.SelectedIndex = 5 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method6") & vbCrLf)
            If lstIntegration.SelectedIndex = 6 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method7") & vbCrLf)
            If lstIntegration.SelectedIndex = 7 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method8") & vbCrLf)
            If lstIntegration.SelectedIndex = 8 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method9") & vbCrLf)
            If lstIntegration.SelectedIndex = 9 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method10") & vbCrLf)
            If lstIntegration.SelectedIndex = 10 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method11") & vbCrLf)
            If lstIntegration.SelectedIndex = 11 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method12") & vbCrLf)
            If lstIntegration.SelectedIndex = 12 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method13") & vbCrLf)
            If lstIntegration.SelectedIndex = 13 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method14") & vbCrLf)
            If lstIntegration.SelectedIndex = 14 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method15") & vbCrLf)
            If lstIntegration.SelectedIndex = 15 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method16") & vbCrLf)
            If lstIntegration.SelectedIndex = 16 Then Text.Append(MyParent._lang.GetLangVal("frmFarbe", "CIE Method17") & vbCrLf)

            Text.Append(MyParent._lang.GetLangVal("frmFarbe", "LightSource") & " :")
            ' Scales 11 and 12 always report light source C, whatever is selected in lstLicht.
            If lstFarbmessung.SelectedIndex = 12 Or lstFarbmessung.SelectedIndex = 11 Then
                Text.Append(" C")
            Else
                ' The list order is A, D65, C, D50, D55, D75, E, custom, FL11 for indices 0 to 8,
                ' so index 1 gives D65 and index 0 gives A.
                If lstLicht.SelectedIndex = 1 Then Text.Append(" D65")
                If lstLicht.SelectedIndex = 0 Then Text.Append(" A")
                If lstLicht.SelectedIndex = 2 Then Text.Append(" C")
                If lstLicht.SelectedIndex = 3 Then Text.Append(" D50")
                If lstLicht.SelectedIndex = 4 Then Text.Append(" D55")
                If lstLicht.SelectedIndex = 5 Then Text.Append(" D75")
                If lstLicht.SelectedIndex = 6 Then Text.Append(" E")
                If lstLicht.SelectedIndex = 7 Then Text.Append(CustomName & " (custom from file)")
                If lstLicht.SelectedIndex = 8 Then Text.Append(" FL11")
            End If

            Text.Append(" ,  ")

            Text.Append(MyParent._lang.GetLangVal("frmFarbe", "Observer") & " : ")
            ' For scales 11 and 12 the 2° observer is written regardless of rbt2Grad, matching the
            ' fixed light source C above.
            If lstFarbmessung.SelectedIndex = 12 Or lstFarbmessung.SelectedIndex = 11 Then
                Text.Append("CIE 1931 standard colorimetric observer (2°)" & vbCrLf)
                ' Kuerzel is set as a side effect of building the header: empty for the 2°
                ' observer and "10" for the 10° observer.
                Kuerzel = String.Empty
            Else
                If rbt2Grad.Checked = True Then
                    Text.Append("CIE 1931 standard colorimetric observer (2°)" & vbCrLf)
                    Kuerzel = String.Empty
                Else
                    Text.Append("CIE 1964 standard colorimetric observer (10°)" & vbCrLf)
                    Kuerzel = "10"
                End If
            End If
            Text.Append(vbCrLf)
            Text.Append(MyParent._lang.GetLangVal("General", "Anwender") & " : " & MyParent._MN_User.User_Name & vbCrLf)
            Text.Append(MyParent._lang.GetLangVal("General", "Computer") & " : " & MyParent._MN_User.Computer_Name & vbCrLf)
            Text.Append(MyParent._lang.GetLangVal("frmMethodCenter", "GroupBox2") & " : " & MyParent._Geraet.Seriennummer & vbCrLf)
            Text.Append(vbCrLf)
            ' Set only after the header text has been built, so an exception before this point
            ' leaves the flag False and the next report tries the header again.
            HeaderIsWritten(0)(ColorMode) = True
            ' In flow-cell mode this TRUE line is written in addition to the flow-cell text added
            ' near the top of the header.
            If MyParent._Color_Settings.FlowCellMode Then
                Text.Append(MyParent._lang.GetLangVal("frmRGB", "chkFlowCellMode") + " : TRUE" + vbCrLf)
                Text.Append(vbCrLf)
            End If
        Catch ex As Exception
            WriteError("clsFarbe_Tools, Function GetReportHeader, Dif = " & Dif.ToString(Me.CI), ex)
        End Try

        ' Restores the form language even after an error. When called from GetReport, later
        ' sections are therefore built after the form language is back in place.
        Me.MyParent.SetFormLanguage()

        Return Text.ToString()

    End Function
End Class
