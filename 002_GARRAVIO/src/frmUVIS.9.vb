' Renders the protocol header preview, manages the remote-control and LIMS helper instances, keeps
' the address data set and the current customer header in step, and applies the localized texts of
' the main form. Protocol_Preview draws the logo and the three header lines held in _Customer onto
' a 522 x 230 bitmap and makes it the form background. InitializeAddress writes a one-row default
' address file and then resets _Customer to matching defaults. InitializeCustomer loads the
' selected row of dsAdresse into _Customer. The preview reads whatever _Customer holds, so it
' reflects the last of these calls. CreateNewCom and CreateLIMSWriter each dispose any previous
' instance before creating a new one and linking it to this form.
Imports System.IO.Ports
Imports System.IO
Imports System.ServiceProcess
Imports System.Management
Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " PROTOCOL "

    ''' <summary>
    ''' Create the Preview image
    ''' </summary>
    Friend Sub Protocol_Preview()
        Dim M As Rectangle
        ' FT is the point size for all preview text; it starts at 8 and is rescaled only when the
        ' font checker is in use.
        Dim FT As Single = 8.0F
        Dim BIW As Integer = 0
        Dim LogoHoehe As Integer = 0
        Dim LogoBreite As Integer = 0
        Dim Text As String = String.Empty

        Try
            If _Software.UseFontChecker Then
                ' The checker is created once, lazily, from the horizontal DPI of this form's
                ' graphics, and is reused on later calls.
                If FontChecker Is Nothing Then
                    Using myGraphics As Graphics = CreateGraphics()
                        FontChecker = New clsChangeFormFontsSize(myGraphics.DpiX)
                        FontChecker.SetMyParent = Me
                    End Using
                End If

                ' The size is scaled by 96 over the checker's screen resolution, reduced by 0.3
                ' and rounded to one decimal. For example, a resolution of 120 gives 8 * 0.8 = 6.4
                ' and then 6.1, and a resolution of 96 gives 7.7.
                Dim dpiXScale As Single = 96 / FontChecker.Screen_X_Res
                FT = FT * dpiXScale
                FT = CSng(Math.Round(FT - 0.3, 1))
            End If
        Catch ex As Exception
            ' A failure while scaling is only logged, and drawing goes on with FT as it stands.
            WriteError("Sub Protocol_Preview(I)", ex)
        End Try

        Try
            ' A new 522 x 230 bitmap is made on every call, and all positions below are in its
            ' pixels.
            MyBackgroundImage = New Bitmap(522, 230)
            Using DrawImg As Graphics = Graphics.FromImage(MyBackgroundImage)
                ' All three Arial faces share the size FT. Bold is used for the first part of line
                ' one, regular for its second part and for line two, and bold italic for line
                ' three and the language line.
                Using drawFont As New Font("Arial", FT, FontStyle.Bold),
                    drawKursivBold As New Font("Arial", FT, FontStyle.Bold Or FontStyle.Italic),
                    drawFontReg As New Font("Arial", FT, FontStyle.Regular)
                    DrawImg.Clear(Color.White)
                    ' LogoBreite is the logo width as a percentage of the 522 px canvas. LogoHoehe
                    ' keeps the image's aspect ratio. For example, a 400x200 image at ImageSize 50
                    ' gives LogoBreite = 261 and LogoHoehe = 130.5, which CInt rounds to the even value
                    ' 130. An image width of zero makes CInt overflow, and the whole preview is then
                    ' skipped.
                    LogoBreite = CInt(522 * _Customer.ImageSize / 100)
                    LogoHoehe = CInt((_Customer.Image.Height / _Customer.Image.Width) * 522 * _Customer.ImageSize / 100)
                    Dim StX As Integer = 0
                    Dim StY As Integer = 0
                    ' ImagePosition places the logo along the top edge: 0 and 3 both put it at the
                    ' left, 1 centres it and 2 aligns it right. With LogoBreite 261 the x is 0,
                    ' 130 or 261. Any other value leaves the logo at the left.
                    If _Customer.ImagePosition = 0 Then
                        StX = 0
                        StY = 0
                    End If
                    If _Customer.ImagePosition = 1 Then
                        StX = CInt((522 - LogoBreite) / 2)
                        StY = 0
                    End If
                    If _Customer.ImagePosition = 2 Then
                        StX = 522 - LogoBreite
                        StY = 0
                    End If
                    If _Customer.ImagePosition = 3 Then
                        StX = 0
                        StY = 0
                    End If

                    ' When the printer uses no logo, _Customer.Image is replaced by a blank white
                    ' bitmap of the same size. The logo rectangle is then still drawn, but stays
                    ' white, and the replacement remains in _Customer after this call.
                    If Not _Printer.UseLogo Then
                        Dim TestImage As New Bitmap(_Customer.Image.Width, _Customer.Image.Height)
                        Using g = Graphics.FromImage(TestImage)
                            g.Clear(Color.White)
                            _Customer.Image = TestImage
                            GoTo JP
                        End Using
                    End If
JP:
                    ' ScaleImage receives the target rectangle at the logo origin, with the scaled
                    ' width and height computed above.
                    M = New Rectangle(StX, StY, LogoBreite, LogoHoehe)
                    ScaleImage(DrawImg, _Customer.Image, M)
                    BIW = 0
                    Text = _Customer.Z1L
                    ' The header lines are placed from the bottom edge upward: line one sits 4
                    ' text heights above the bottom, line two 2.5 heights and line three one
                    ' height. With a measured height of 14 px, that gives y = 174, 195 and 216.
                    StY = CInt(230 - 4 * DrawImg.MeasureString(Text, drawFont).Height)
                    ' Position sets the alignment of every header line: 0 starts at a 5 px left
                    ' margin, 1 centres the line, and 2 right-aligns it against x = 517, which
                    ' leaves the same 5 px margin. Any other value keeps the previous x, which
                    ' here is the logo's x.
                    If _Customer.Position = 0 Then StX = 5
                    If _Customer.Position = 1 Then
                        Text = _Customer.Z1L & " "
                        ' Line one is measured as Z1L plus a space in bold, plus Z1R in regular,
                        ' because both parts are drawn side by side. If the parts measure 120 and
                        ' 80 px, centring gives (522 - 200) / 2 = 161 and right alignment gives
                        ' 517 - 200 = 317.
                        BIW = CInt(DrawImg.MeasureString(Text, drawFont).Width)
                        Text = _Customer.Z1R
                        BIW = CInt(BIW + DrawImg.MeasureString(Text, drawFontReg).Width)
                        BIW = CInt((522 - BIW) / 2)
                        StX = BIW
                    End If
                    If _Customer.Position = 2 Then
                        Text = _Customer.Z1L & " "
                        BIW = CInt(DrawImg.MeasureString(Text, drawFont).Width)
                        Text = _Customer.Z1R
                        BIW = CInt(BIW + DrawImg.MeasureString(Text, drawFontReg).Width)
                        BIW = 517 - BIW
                        StX = BIW
                    End If
                    Text = _Customer.Z1L
                    Using SB As New SolidBrush(Color.Black)
                        DrawImg.DrawString(Text, drawFont, SB, StX, StY)
                        ' Z1R starts right after the bold Z1L and one space, with that width
                        ' measured in the bold font.
                        StX = CInt(StX + DrawImg.MeasureString(Text & " ", drawFont).Width)
                        Text = _Customer.Z1R
                        DrawImg.DrawString(Text, drawFontReg, SB, StX, StY)
                        ' Line two's y is measured from Z1R in the bold font rather than from Z2,
                        ' so its height follows the first line's text.
                        StY = CInt(230 - 2.5 * DrawImg.MeasureString(Text, drawFont).Height)
                        If _Customer.Position = 0 Then StX = 5
                        If _Customer.Position = 1 Then
                            Text = _Customer.Z2
                            BIW = CInt(DrawImg.MeasureString(Text, drawFontReg).Width)
                            BIW = CInt((522 - BIW) / 2)
                            StX = BIW
                        End If
                        If _Customer.Position = 2 Then
                            Text = _Customer.Z2
                            BIW = CInt(DrawImg.MeasureString(Text, drawFontReg).Width)
                            BIW = 517 - BIW
                            StX = BIW
                        End If
                        Text = _Customer.Z2
                        DrawImg.DrawString(Text, drawFontReg, SB, StX, StY)
                        ' Line three's y is likewise measured from Z2 in the bold font, not from
                        ' Z3.
                        StY = CInt(230 - DrawImg.MeasureString(Text, drawFont).Height)
                        If _Customer.Position = 0 Then StX = 5
                        If _Customer.Position = 1 Then
                            Text = _Customer.Z3
                            ' Line three is measured in bold italic because it is drawn in that
                            ' font, so centring and right alignment match the drawn width.
                            BIW = CInt(DrawImg.MeasureString(Text, drawKursivBold).Width)
                            BIW = CInt((522 - BIW) / 2)
                            StX = BIW
                        End If
                        If _Customer.Position = 2 Then
                            Text = _Customer.Z3
                            BIW = CInt(DrawImg.MeasureString(Text, drawKursivBold).Width)
                            BIW = 517 - BIW
                            StX = BIW
                        End If
                        Text = _Customer.Z3
                        DrawImg.DrawString(Text, drawKursivBold, SB, StX, StY)
                        ' The protocol language line combines the localized caption with
                        ' _Software.Protokollsprache. It is always centred at the fixed y of 115,
                        ' whatever the Position and logo settings are.
                        StY = 115
                        Text = _lang.GetLangVal("General", "Protocol language") & " : " & _Software.Protokollsprache
                        BIW = CInt(DrawImg.MeasureString(Text, drawKursivBold).Width)
                        BIW = CInt((522 - BIW) / 2)
                        StX = BIW
                        DrawImg.DrawString(Text, drawKursivBold, SB, StX, StY)
                    End Using
                    ' The finished bitmap becomes the form background, and MyBackgroundImage keeps
                    ' a reference to it.
                    BackgroundImage = MyBackgroundImage
                End Using
            End Using
        Catch ex As Exception
            ' Any failure, including one in the logo size computation, is logged and leaves the
            ' form background unchanged, because it is assigned only at the end.
            WriteError("Sub Protocol_Preview(II)", ex)
        Finally
            M = Nothing
            FT = Nothing
            BIW = Nothing
            LogoHoehe = Nothing
            LogoBreite = Nothing
            Text = String.Empty
            Text = Nothing
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' create a new com instance
    ''' </summary>
    Friend Sub CreateNewCom()
        Try
            ' No new instance is created once the form is flagged as closed.
            If _Software.FormIstGeschlossen Then Exit Sub
            If _Com1 IsNot Nothing Then
                ' The old instance is disposed, unless it is already disposed, before the field is
                ' cleared, so the replaced instance does not stay open.
                If Not _Com1.IsDisposed Then _Com1.Dispose()
                _Com1 = Nothing
            End If
            _Com1 = New clsRemoteControl
            ' The new instance is linked to this form and receives the current Exclusions right
            ' after construction, before anything else uses it.
            _Com1.SetMyParent = Me
            _Com1.Set_Exclusions = Exclusions
        Catch ex As Exception
            WriteError("Sub CreateNewCom", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Initialize the address dataset
    ''' </summary>
    Friend Sub InitializeAddress()
        Try
            ' The data set is created on first use and reused afterwards. Clear empties the rows
            ' of any tables it already holds before the default table is added.
            If dsAdresse Is Nothing Then
                dsAdresse = New DataSet
                dsAdresse.Locale = CI
            End If
            dsAdresse.Clear()
            Using DT As New DataTable("Adresses")
                DT.Locale = CI
                ' Column order matters, because InitializeCustomer reads the columns by ordinal: 1
                ' to 4 are the header texts, 5 is the image path, 7 is Position, 8 is Selected, 9
                ' is ImageSize and 10 is ImagePosition.
                DT.Columns.Add("Index", System.Type.GetType("System.Int32"))
                DT.Columns.Add("Row1L", System.Type.GetType("System.String"))
                DT.Columns.Add("Row1R", System.Type.GetType("System.String"))
                DT.Columns.Add("Row2", System.Type.GetType("System.String"))
                DT.Columns.Add("Row3", System.Type.GetType("System.String"))
                DT.Columns.Add("Image", System.Type.GetType("System.String"))
                DT.Columns.Add("Language", System.Type.GetType("System.String"))
                DT.Columns.Add("Position", System.Type.GetType("System.Int32"))
                DT.Columns.Add("Selected", System.Type.GetType("System.Boolean"))
                DT.Columns.Add("ImageSize", System.Type.GetType("System.Int32"))
                DT.Columns.Add("ImagePosition", System.Type.GetType("System.Int32"))
                DT.Columns.Add("UseLogo", System.Type.GetType("System.Boolean"))
                ' The single default row is marked Selected, so InitializeCustomer picks it. Its
                ' values match those set by InitializeCustomer_MN: Position 1 (centred), ImageSize
                ' 100 and ImagePosition 3 (left).
                Dim DR As DataRow = DT.NewRow
                DR.Item("Index") = 1
                DR.Item("Row1L") = _lang.GetLangVal("PR", "Firma1")
                DR.Item("Row1R") = _lang.GetLangVal("PR", "Firma2")
                DR.Item("Row2") = _lang.GetLangVal("PR", "Firma3")
                DR.Item("Row3") = _lang.GetLangVal("General", "Companyemail")
                ' "---" is the same name that Image_Name receives when the built-in letterhead is
                ' used.
                DR.Item("Image") = "---"
                DR.Item("Language") = Language
                DR.Item("Position") = 1
                DR.Item("Selected") = True
                DR.Item("ImageSize") = 100
                DR.Item("ImagePosition") = 3
                DR.Item("UseLogo") = True
                DT.Rows.Add(DR)
                dsAdresse.Tables.Add(DT)
                ' The default address list is written to AdressPfad as XML in the windows-1252
                ' code page.
                _Writer.DS_Save_XML(AdressPfad, dsAdresse, System.Text.Encoding.GetEncoding("windows-1252"))
                DR = Nothing
                ' The customer is reset only after the file has been written, so if saving throws,
                ' the error is logged and _Customer keeps its previous values.
                InitializeCustomer_MN()
            End Using
        Catch ex As Exception
            WriteError("Sub InitializeAddress", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Initialize the customer variable
    ''' </summary>
    Private Sub InitializeCustomer_MN()
        ' Resets the header to the built-in letterhead resource and the localized default company
        ' texts, matching the default address row. The printer's UseLogo setting is not touched
        ' here.
        _Customer.Image = My.Resources.letter_head
        _Customer.Image_Name = "---"
        _Customer.Index = 1
        _Customer.Position = 1
        _Customer.Z1L = _lang.GetLangVal("PR", "Firma1")
        _Customer.Z1R = _lang.GetLangVal("PR", "Firma2")
        _Customer.Z2 = _lang.GetLangVal("PR", "Firma3")
        _Customer.Z3 = _lang.GetLangVal("General", "Companyemail")
        _Customer.ImageSize = 100
        _Customer.ImagePosition = 3
    End Sub

    ''' <summary>
    ''' Initialize the customer variable
    ''' </summary>
    Private Sub InitializeCustomer()
        Dim DR As DataRow = Nothing
        Dim Selected As Boolean
        Dim RowIndex As Integer = -99
        Selected = False

        Try
            ' Precondition: dsAdresse holds at least one table, otherwise the exception is logged.
            ' An empty first table falls back to the defaults.
            If dsAdresse.Tables.Item(0).Rows.Count = 0 Then
                InitializeCustomer_MN()
                Exit Sub
            End If
            ' When address data has no UseLogo column, one is added and every existing row is set
            ' to True, so such data loads with the logo enabled.
            If Not dsAdresse.Tables.Item(0).Columns.Contains("UseLogo") Then
                Using UseLogo As New DataColumn("UseLogo", System.Type.GetType("System.Boolean"))
                    dsAdresse.Tables.Item(0).Columns.Add(UseLogo)
                End Using
                For RowIndex = 0 To dsAdresse.Tables.Item(0).Rows.Count - 1
                    DR = dsAdresse.Tables.Item(0).Rows.Item(RowIndex)
                    DR.Item("UseLogo") = True
                Next
            End If
            ' The first row whose Selected column (ordinal 8) is True wins, and later selected
            ' rows are ignored. A DBNull in that column makes the cast throw; the exception is
            ' logged and _Customer is left unchanged.
            For RowIndex = 0 To dsAdresse.Tables.Item(0).Rows.Count - 1
                DR = dsAdresse.Tables.Item(0).Rows.Item(RowIndex)
                If CType(DR.Item(8), Boolean) = True Then
                    Selected = True
                    Exit For
                End If
            Next
            ' With no selected row, the built-in defaults are used instead.
            If Selected = False Then
                InitializeCustomer_MN()
                Exit Sub
            End If
            ' The letterhead resource is set first as the fallback. It is replaced below only when
            ' the stored path names an existing file.
            _Customer.Image = My.Resources.letter_head
            _Customer.Image_Name = "---"
            ' RowIndex is the 0-based row index kept by Exit For, so Index is 1-based. RowIndex cannot reach
            ' Rows.Count here, because the unselected case has already returned.
            _Customer.Index = RowIndex + 1
            ' Values are read by column ordinal, so the table layout built in InitializeAddress
            ' must be kept. For example, a row with Position 2 and ImageSize 50 right-aligns the
            ' text and draws the logo at half the canvas width.
            _Customer.Position = CType(DR.Item(7), Integer)
            _Customer.Z1L = DR.Item(1).ToString
            _Customer.Z1R = DR.Item(2).ToString
            _Customer.Z2 = DR.Item(3).ToString
            _Customer.Z3 = DR.Item(4).ToString
            _Customer.ImageSize = CType(DR.Item(9), Integer)
            _Customer.ImagePosition = CType(DR.Item(10), Integer)
            ' The path from column 5 is trimmed both for the existence check and for loading. It
            ' is stored as Image_Name only when the file exists.
            If File.Exists(DR.Item(5).ToString.Trim) Then
                _Customer.Image = Image.FromFile(DR.Item(5).ToString.Trim)
                _Customer.Image_Name = DR.Item(5).ToString.Trim
            End If
        Catch ex As Exception
            WriteError("Sub InitializeCustomer", ex)
        Finally
            DR = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Create new LIMSWriter instance
    ''' </summary>
    Friend Sub CreateLIMSWriter()
        Try
            ' Any previous writer is disposed before a new one is created and linked to this form.
            If _LIMS_Writer IsNot Nothing Then
                _LIMS_Writer.Dispose()
                _LIMS_Writer = Nothing
            End If
            _LIMS_Writer = New clsSendToLIMS
            _LIMS_Writer.SetMyParent = Me
        Catch ex As Exception
            WriteError("Sub CreateLIMSWriter", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Dispose the LIMSWriter instance
    ''' </summary>
    Friend Sub DisposeLIMSWriter()
        Try
            ' Does nothing when there is no writer, so it may be called more than once; the field
            ' is cleared after disposing.
            If _LIMS_Writer IsNot Nothing Then
                _LIMS_Writer.Dispose()
                _LIMS_Writer = Nothing
            End If
        Catch ex As Exception
            WriteError("Sub DisposeLIMSWriter", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Set all texts according to language
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Dim LastDot As Integer = Application.ProductVersion.LastIndexOf(".", StringComparison.Ordinal)
            Dim V = Application.ProductVersion.Substring(0, LastDot)
            Me.Text = _lang.GetLangVal("frmUVIS", "Me.Text") & " " & V
            ' The status bar texts sit in their own Try with an empty Catch. Any failure there,
            ' such as _Com1 being Nothing, silently skips the remaining status labels, while
            ' buttons and menus are still updated.
            Try
                ToolStripStatusLabel1.Text = _lang.GetLangVal("frmUVIS", "StatusLabel1") & " " & _Geraet.Seriennummer
                ' The time and date formats of the current language are stored in _Software. The
                ' time format is stored before Get_Time_String fills label 2.
                _Software.TimeFormat = _lang.GetLangVal("General", "TimeFormat")
                ToolStripStatusLabel2.Text = Get_Time_String
                _Software.DateFormat = _lang.GetLangVal("General", "DateFormat")
                ' Label 3 is built from the character at index 1 of the first LeerString entry,
                ' followed by "0 " and a localized suffix. An entry shorter than two characters
                ' throws and ends the status label block.
                ToolStripStatusLabel3.Text = _Com1.LeerString(0).Substring(1, 1) & "0 " & _lang.GetLangVal("frmUVIS", "StatusLabel4")
                ToolStripStatusLabel5.Text = _lang.GetLangVal("frmUVIS", "StatusLabel5")
                ToolStripStatusLabel6.Text = _lang.GetLangVal("frmUVIS", "StatusLabel6")
                ToolStripStatusLabel7.Text = _lang.GetLangVal("frmUVIS", "StatusLabel7")
                ToolStripStatusLabel8.Text = _lang.GetLangVal("General", "ZScan") & " : - "
                ToolStripStatusLabel9.Text = _lang.GetLangVal("General", "AScan") & " : - "
                ToolStripStatusLabel10.Text = "OK"
                ' Label 11 reuses the scan dialog's radio button captions: RadioButton2 when scans
                ' are overwritten, RadioButton1 otherwise.
                ToolStripStatusLabel11.Text = _lang.GetLangVal("frmScan", If(_Scan_Settings.Overwrite_Scans, "RadioButton2", "RadioButton1"))
                ToolStripStatusLabel13.Text = String.Empty
                ToolStripStatusLabel1.ToolTipText = _lang.GetLangVal("Photometer", "SN")
                ToolStripStatusLabel2.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipLabel2")
                ToolStripStatusLabel3.ToolTipText = _lang.GetLangVal("General", "Datum")
                ToolStripStatusLabel4.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipLabel4")
                ToolStripStatusLabel5.ToolTipText = _lang.GetLangVal("frmCreateMethod", "WL") & " [nm]"
                ToolStripStatusLabel6.ToolTipText = _lang.GetLangVal("General", "Extinktion")
                ToolStripStatusLabel7.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipLabel7")
                ToolStripStatusLabel8.ToolTipText = _lang.GetLangVal("General", "ZScan")
                ToolStripStatusLabel9.ToolTipText = _lang.GetLangVal("General", "AScan")
                ToolStripStatusLabel10.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipLabel12")
                ToolStripStatusLabel11.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipLabel11")
                ToolStripStatusLabel12.ToolTipText = _lang.GetLangVal("frmUVIS", "StatusLabel12a")
                ToolStripStatusLabel13.ToolTipText = _lang.GetLangVal("frmUVIS", "StatusLabel13")
                ToolStripStatusLabel14.ToolTipText = _lang.GetLangVal("frmUVIS", "StatusLabel14")
                ToolStripStatusLabel15.ToolTipText = _lang.GetLangVal("frmUVIS", "StatusLabel15")
                ToolStripStatusLabel16.ToolTipText = _lang.GetLangVal("General", "SendToLIS")
                ' Label 16 always shows the fixed letter L; only its tooltip is localized.
                ToolStripStatusLabel16.Text = "L"
                ToolStripProgressBar1.Visible = False
            Catch
            End Try
            ' These are the toolbar tooltips. Several reuse keys of other forms, such as the scan
            ' settings dialog title for btnScanSettings.
            btnEnde.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Close")
            btnInfo.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Info")
            btnSettings.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Settings")
            btnDelete.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Delete All")
            btnDeletePrScan.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Delete Present")
            btnOeffnen.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Open")
            btnSave.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Save")
            btnScan.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Spectrum")
            btnLesen.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Offline")
            btnMessen.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Online")
            btnStatistik.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Statistic")
            btnConnect.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Connect")
            btnTrennen.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Disconnect")
            btnInternet.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Internet")
            btnSpecial.ToolTipText = _lang.GetLangVal("frmUVIS", "ToolTipIcon Special")
            btnScanSettings.ToolTipText = _lang.GetLangVal("frmScanEinstellungen", "Me.Text")
            btnAutosampler.ToolTipText = _lang.GetLangVal("frmUVIS", "mnProbenwechsler")
            btnMultiWL.ToolTipText = _lang.GetLangVal("frmUVIS", "mnMulti")
            btnCieLab.ToolTipText = _lang.GetLangVal("frmFarbe", "BoxFarbe")
            btnReadFromStick.ToolTipText = _lang.GetLangVal("frmUVIS", "mnImportStick")
            btnSampleList.ToolTipText = _lang.GetLangVal("frmBatchList", "Me.Text")

            ' These are the menu captions. Some items share one key, such as mnImportANDI and
            ' mnSaveANDI, or the two scan settings entries.
            mnWeinScan.Text = _lang.GetLangVal("frmUVIS", "MenuWeinScan")
            mnBioScan.Text = _lang.GetLangVal("frmUVIS", "MenuBioScan")
            mnMessen.Text = _lang.GetLangVal("frmUVIS", "MenuMessen")
            mnOffline.Text = _lang.GetLangVal("frmUVIS", "MenuMessenOffline")
            mnOnline.Text = _lang.GetLangVal("frmUVIS", "MenuMessenOnline")
            mnScan.Text = _lang.GetLangVal("frmUVIS", "MenuScan")
            mnScannen.Text = _lang.GetLangVal("frmUVIS", "MenuScanCreate")
            mnScanoeffnen.Text = _lang.GetLangVal("frmUVIS", "MenuScanOpen")
            mnScanmethodeoeffnen.Text = _lang.GetLangVal("frmUVIS", "MenuScanMethod")
            mnScanEinstellungen.Text = _lang.GetLangVal("frmScanEinstellungen", "Me.Text")
            mnScanEinstellungen2.Text = _lang.GetLangVal("frmScanEinstellungen", "Me.Text")
            mnCDFspeichern.Text = _lang.GetLangVal("frmUVIS", "MenuScanSave")
            mnScandrucken.Text = _lang.GetLangVal("frmUVIS", "MenuScanPrint")
            mnScanExport.Text = _lang.GetLangVal("frmUVIS", "MenuScanExport")
            mnScanImport.Text = _lang.GetLangVal("frmUVIS", "MenuScanImport")
            mnImportANDI.Text = _lang.GetLangVal("frmUVIS", "MenuScanExport3")
            mnScanascii.Text = _lang.GetLangVal("frmUVIS", "MenuScanExport1")
            mnSaveANDI.Text = _lang.GetLangVal("frmUVIS", "MenuScanExport3")
            mnScanexcel.Text = _lang.GetLangVal("frmUVIS", "MenuScanExport2")
            mnPrScanLoeschen.Text = _lang.GetLangVal("frmUVIS", "MenuScanDel1")
            mnAlleScansLoeschen.Text = _lang.GetLangVal("frmUVIS", "MenuScanDel2")
            mnScanDivision.Text = _lang.GetLangVal("frmBioanalytik", "lblVerhaeltnis")
            mnRightsReport.Text = _lang.GetLangVal("frmUVIS", "mnRightsReport")
            mnEinstellungen.Text = _lang.GetLangVal("frmUVIS", "MenuSettings")
            mnFenster.Text = _lang.GetLangVal("frmUVIS", "MenuWindow")
            mnFensterÖffnen.Text = _lang.GetLangVal("frmUVIS", "MenuWindow1")
            mnBerichtOeffnen.Text = _lang.GetLangVal("frmUVIS", "MenuWindow2")
            mnInfo.Text = _lang.GetLangVal("frmUVIS", "MenuInfo")
            mnInfo2.Text = _lang.GetLangVal("frmUVIS", "MenuInfo")
            mnBio.Text = _lang.GetLangVal("frmUVIS", "MenuBio")
            mnMethode.Text = _lang.GetLangVal("frmUVIS", "MenuMethode")
            mnNeuScannen.Text = _lang.GetLangVal("frmUVIS", "MenuNeuScannen")
            mnNeuNull.Text = _lang.GetLangVal("frmUVIS", "MenuNeuNull")
            mnVerbinden.Text = _lang.GetLangVal("frmUVIS", "MenuVerbinden")
            mnBeenden.Text = _lang.GetLangVal("General", "Ende")
            mnSystem.Text = _lang.GetLangVal("frmUVIS", "MenuSystem")
            mnTrennen.Text = _lang.GetLangVal("frmUVIS", "MenuTrennen")
            mnKinetik2.Text = _lang.GetLangVal("frmUVIS", "MenuKinetik2")
            mnCopyGraphic.Text = _lang.GetLangVal("frmUVIS", "MenuCopyClipboard")
            mnDeleteAllLabels.Text = _lang.GetLangVal("frmUVIS", "MenuDeleteAllLabels")
            mnOpenOriginal.Text = _lang.GetLangVal("frmUVIS", "MenuOpenOriginal")
            mnAusOriginal.Text = _lang.GetLangVal("frmUVIS", "MenuAusOriginal")
            mnSonder.Text = _lang.GetLangVal("frmUVIS", "mnSonder")
            mnSondermethoden.Text = _lang.GetLangVal("frmMethodCenter", "Me.Text")
            mnDeletePresentLabels.Text = _lang.GetLangVal("frmUVIS", "MenuDeletePresentLabels")
            mnDeletePresentLine.Text = _lang.GetLangVal("frmUVIS", "MenuDeletePresentLine")
            mnSaveGraphic.Text = _lang.GetLangVal("frmUVIS", "mnSaveAsImage")
            mnGrafik.Text = _lang.GetLangVal("frmUVIS", "mnGrafik")
            mnStandard.Text = _lang.GetLangVal("frmUVIS", "mnStandard")
            mnLOGFiles.Text = _lang.GetLangVal("frmUVIS", "mnLOGFile")
            mnHash.Text = _lang.GetLangVal("frmUVIS", "mnHash")
            mnMulti.Text = _lang.GetLangVal("frmUVIS", "mnMulti")
            mnFarbe.Text = _lang.GetLangVal("frmFarbe", "BoxFarbe")
            mnOpenOffice.Text = _lang.GetLangVal("frmUVIS", "mnOpenOffice")
            mnCompanyName.Text = _lang.GetLangVal("General", "CompanyName")
            mnBier.Text = _lang.GetLangVal("frmUVIS", "mnBier")
            mnGUID.Text = _lang.GetLangVal("frmUVIS", "ManageGUID")
            mnLIMS2.Text = _lang.GetLangVal("frmUVIS", "mnLIMS")
            mnEnzyme.Text = _lang.GetLangVal("General", "Enzyme")
            mnRGB2.Text = _lang.GetLangVal("General", "mnRGB")
            mnImportStick.Text = _lang.GetLangVal("frmUVIS", "mnImportStick")
            mnAdressen2.Text = _lang.GetLangVal("frmAdresse", "GroupBox3")
            mnBatchList.Text = _lang.GetLangVal("frmBatchList", "Me.Text")
            mnProbenwechsler.Text = _lang.GetLangVal("frmUVIS", "mnProbenwechsler")
            mnIQK.Text = _lang.GetLangVal("General", "IQK")
            mnAnisidinzahl.Text = _lang.GetLangVal("frmUVIS", "mnAnisidinzahl")
            mnFensterAnordnen.Text = _lang.GetLangVal("frmUVIS", "mnFensterAnordnen")
            mnInfoUpdate.Text = _lang.GetLangVal("frmUVIS", "mnInfoUpdate")
            mnWartung.Text = _lang.GetLangVal("frmKennlinien", "Me.Text")
            mnAllgemeinEinstellungen.Text = _lang.GetLangVal("frmEinstellungen", "GroupBox5")
            mnColaFaktor.Text = _lang.GetLangVal("frmUVIS", "mnColaFaktor")
            mnColaMessen.Text = _lang.GetLangVal("frmUVIS", "mnColaMessen")
            mnStandardSize.Text = _lang.GetLangVal("frmUVIS", "mnStandardSize")
            mnAbleitung.Text = _lang.GetLangVal("frmScans", "Ableitung")
            mnCDFspeichernAls.Text = _lang.GetLangVal("frmScans", "mnCDFspeichernAls")
            mnReport.Text = _lang.GetLangVal("frmOnline", "GroupBox5")
            mnDailyReport.Text = _lang.GetLangVal("frmUVIS", "Tagesbericht")
            mnQUARIRIADaten2.Text = _lang.GetLangVal("mnQuariria", "mnQuaririaDaten")
            ' SetWindowsTexts is called last, after every caption of this form has been set.
            SetWindowsTexts()
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

End Class
