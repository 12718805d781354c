' Gathers reference extinction values and tolerances for two solutions at up to eight wavelengths,
' checks their ranges, and writes them per lot into an encrypted check file. It also copies them
' into the parent's shared _Ref_Test_Values and display window. Numbers are read with Val, which
' only accepts '.' as the decimal mark, so RemoveKomma has to run before CheckValues,
' SetTolerances and GoNanocheck read the text boxes. The eighth wavelength is optional and is used
' only when txtWL8 holds text. Each routine logs exceptions through WriteError and returns
' normally.
Imports System.Globalization

Partial Class frmNanocheck
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Copies the delta boxes into NanoTolerance1 and NanoTolerance2, one slot per wavelength. Val
  ''' returns 0 for text that does not start with a number, so a box that was never validated stores
  ''' 0 rather than raising an error.
  ''' </summary>
  Private Sub SetTolerances()
    Try
      MyParent._Ref_Test_Values.NanoTolerance1(0) = Val(txtDelta1_1.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance1(1) = Val(txtDelta1_2.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance1(2) = Val(txtDelta1_3.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance1(3) = Val(txtDelta1_4.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance1(4) = Val(txtDelta1_5.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance1(5) = Val(txtDelta1_6.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance1(6) = Val(txtDelta1_7.Text.Trim)
      ' The eighth slot is written only when an eighth wavelength is entered; otherwise index 7
      ' keeps whatever value it held before.
      If txtWL8.Text.Trim.Length > 0 Then MyParent._Ref_Test_Values.NanoTolerance1(7) = Val(txtDelta1_8.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance2(0) = Val(txtDelta2_1.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance2(1) = Val(txtDelta2_2.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance2(2) = Val(txtDelta2_3.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance2(3) = Val(txtDelta2_4.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance2(4) = Val(txtDelta2_5.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance2(5) = Val(txtDelta2_6.Text.Trim)
      MyParent._Ref_Test_Values.NanoTolerance2(6) = Val(txtDelta2_7.Text.Trim)
      If txtWL8.Text.Trim.Length > 0 Then MyParent._Ref_Test_Values.NanoTolerance2(7) = Val(txtDelta2_8.Text.Trim)
    Catch ex As Exception
      WriteError("Sub SetTolerances", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Publishes the entered check values to the parent and closes the form, but only when no cuvette
  ''' is reported. It does not validate the values itself.
  ''' </summary>
  Private Sub GoNanocheck()
    Try
      Dim nc As String = MyParent._Com1.GetCuvette
      ' Any answer other than "0" from GetCuvette shows a warning and leaves through Exit Sub.
      ' That also skips the Me.Close at the end, so the form stays open for another attempt.
      If nc <> "0" Then
        System.Media.SystemSounds.Hand.Play()
        nc = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
        MessageBox.Show(nc, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Exit Sub
      End If

      ' Unlike the tolerances, all eight extinction slots are written even without an eighth
      ' wavelength, so an empty eighth box stores 0.
      MyParent._Ref_Test_Values.NanoExt1(0) = Val(txtSample1_1.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt1(1) = Val(txtSample1_2.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt1(2) = Val(txtSample1_3.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt1(3) = Val(txtSample1_4.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt1(4) = Val(txtSample1_5.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt1(5) = Val(txtSample1_6.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt1(6) = Val(txtSample1_7.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt1(7) = Val(txtSample1_8.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt2(0) = Val(txtSample2_1.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt2(1) = Val(txtSample2_2.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt2(2) = Val(txtSample2_3.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt2(3) = Val(txtSample2_4.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt2(4) = Val(txtSample2_5.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt2(5) = Val(txtSample2_6.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt2(6) = Val(txtSample2_7.Text.Trim)
      MyParent._Ref_Test_Values.NanoExt2(7) = Val(txtSample2_8.Text.Trim)

      ' The display window is handed the same NanoExt arrays that were just filled, so its centre
      ' values match the stored extinctions.
      MyParent._Nano_Anzeige_Fenster.Zentrum_1() = MyParent._Ref_Test_Values.NanoExt1
      MyParent._Nano_Anzeige_Fenster.Zentrum_2() = MyParent._Ref_Test_Values.NanoExt2

      ' Wavelengths, expiry and lot are kept as trimmed text, not parsed, so an empty eighth
      ' wavelength is stored as an empty string.
      MyParent._Ref_Test_Values.NanoWL(0) = txtWL1.Text.Trim
      MyParent._Ref_Test_Values.NanoWL(1) = txtWL2.Text.Trim
      MyParent._Ref_Test_Values.NanoWL(2) = txtWL3.Text.Trim
      MyParent._Ref_Test_Values.NanoWL(3) = txtWL4.Text.Trim
      MyParent._Ref_Test_Values.NanoWL(4) = txtWL5.Text.Trim
      MyParent._Ref_Test_Values.NanoWL(5) = txtWL6.Text.Trim
      MyParent._Ref_Test_Values.NanoWL(6) = txtWL7.Text.Trim
      MyParent._Ref_Test_Values.NanoWL(7) = txtWL8.Text.Trim

      MyParent._Ref_Test_Values.NanoExp = txtDate.Text.Trim
      MyParent._Ref_Test_Values.NanoLOT = txtLOT2.Text.Trim

      If IstAbgelaufen Then
        MyParent._Ref_Test_Values.NanoRemark = MyParent._lang.GetLangVal("frmNanocheck", "NichtHaltbar")
      Else
        ' A single space, not an empty string, marks "no remark".
        MyParent._Ref_Test_Values.NanoRemark = " "
      End If

      ' IsBusy is raised together with NanocheckIsSet; the inline comment says this stops the
      ' files from being read in again here.
      MyParent._Software.NanocheckIsSet = True
      MyParent._Software.IsBusy = True ' so dass hier nicht nochmal die Dateien eingelesen werden können

    Catch ex As Exception
      WriteError("Sub GoNanocheck", ex)
    End Try
    ' Reached after success and after a logged exception alike, so the form closes in both cases.
    Me.Close()
  End Sub

  ''' <summary>
  ''' Returns False at the first box that is empty or out of range, leaving that box marked red;
  ''' later boxes are not checked. Extinctions must lie in 0.05–2.0 and tolerances in 0.02–0.07,
  ''' both bounds inclusive.
  ''' </summary>
  Private Function CheckValues() As Boolean
    Try
      Dim Max As Double = 2.0
      Dim Min As Double = 0.05

      If Not CheckTextBox(txtSample1_1, Max, Min) Then Return False
      If Not CheckTextBox(txtSample1_2, Max, Min) Then Return False
      If Not CheckTextBox(txtSample1_3, Max, Min) Then Return False
      If Not CheckTextBox(txtSample1_4, Max, Min) Then Return False
      If Not CheckTextBox(txtSample1_5, Max, Min) Then Return False
      If Not CheckTextBox(txtSample1_6, Max, Min) Then Return False
      If Not CheckTextBox(txtSample1_7, Max, Min) Then Return False
      If Not CheckTextBox(txtSample2_1, Max, Min) Then Return False
      If Not CheckTextBox(txtSample2_2, Max, Min) Then Return False
      If Not CheckTextBox(txtSample2_3, Max, Min) Then Return False
      If Not CheckTextBox(txtSample2_4, Max, Min) Then Return False
      If Not CheckTextBox(txtSample2_5, Max, Min) Then Return False
      If Not CheckTextBox(txtSample2_6, Max, Min) Then Return False
      If Not CheckTextBox(txtSample2_7, Max, Min) Then Return False
      ' The eighth pair is checked only when an eighth wavelength is given, matching how
      ' SetTolerances and WriteCheckFile treat index 7.
      If txtWL8.Text.Trim.Length > 0 Then
        If Not CheckTextBox(txtSample1_8, Max, Min) Then Return False
        If Not CheckTextBox(txtSample2_8, Max, Min) Then Return False
      End If

      ' The same Max and Min variables are reused for the tolerance range from here on.
      Max = 0.07 : Min = 0.02
      If Not CheckTextBox(txtDelta1_1, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta1_2, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta1_3, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta1_4, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta1_5, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta1_6, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta1_7, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta2_1, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta2_2, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta2_3, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta2_4, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta2_5, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta2_6, Max, Min) Then Return False
      If Not CheckTextBox(txtDelta2_7, Max, Min) Then Return False
      If txtWL8.Text.Trim.Length > 0 Then
        If Not CheckTextBox(txtDelta1_8, Max, Min) Then Return False
        If Not CheckTextBox(txtDelta2_8, Max, Min) Then Return False
      End If
    Catch ex As Exception
      WriteError("Function CheckValues", ex)
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Rejects a box that is empty or whose Val value lies outside [Min, Max], and colours it through
  ''' the parent. For example, "0.01" against Min 0.02 fails, while "0.02" passes. A box still
  ''' holding "0,03" reads as 0 through Val and fails, which is why commas must be replaced first.
  ''' </summary>
  Private Function CheckTextBox(ByRef C As TextBox, ByVal Max As Double, ByVal Min As Double) As Boolean
    Try
      If C.Text.Trim = String.Empty Or Val(C.Text.Trim) < Min Or Val(C.Text.Trim) > Max Then
        MyParent.SetControlRed(C, String.Empty, True)
        Return False
      End If
    Catch ex As Exception
      WriteError("Function CheckTextBox, TextBox = " & C.Name, ex)
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Turns every comma into a dot in all sample and delta boxes, in place, so that Val and the
  ''' written file both see '.' decimals. Wavelength and date boxes are left unchanged.
  ''' </summary>
  Private Sub RemoveKomma()
    Try
      txtSample1_1.Text = txtSample1_1.Text.Replace(",", ".")
      txtSample1_2.Text = txtSample1_2.Text.Replace(",", ".")
      txtSample1_3.Text = txtSample1_3.Text.Replace(",", ".")
      txtSample1_4.Text = txtSample1_4.Text.Replace(",", ".")
      txtSample1_5.Text = txtSample1_5.Text.Replace(",", ".")
      txtSample1_6.Text = txtSample1_6.Text.Replace(",", ".")
      txtSample1_7.Text = txtSample1_7.Text.Replace(",", ".")
      txtSample1_8.Text = txtSample1_8.Text.Replace(",", ".")

      txtSample2_1.Text = txtSample2_1.Text.Replace(",", ".")
      txtSample2_2.Text = txtSample2_2.Text.Replace(",", ".")
      txtSample2_3.Text = txtSample2_3.Text.Replace(",", ".")
      txtSample2_4.Text = txtSample2_4.Text.Replace(",", ".")
      txtSample2_5.Text = txtSample2_5.Text.Replace(",", ".")
      txtSample2_6.Text = txtSample2_6.Text.Replace(",", ".")
      txtSample2_7.Text = txtSample2_7.Text.Replace(",", ".")
      txtSample2_8.Text = txtSample2_8.Text.Replace(",", ".")

      txtDelta1_1.Text = txtDelta1_1.Text.Replace(",", ".")
      txtDelta1_2.Text = txtDelta1_2.Text.Replace(",", ".")
      txtDelta1_3.Text = txtDelta1_3.Text.Replace(",", ".")
      txtDelta1_4.Text = txtDelta1_4.Text.Replace(",", ".")
      txtDelta1_5.Text = txtDelta1_5.Text.Replace(",", ".")
      txtDelta1_6.Text = txtDelta1_6.Text.Replace(",", ".")
      txtDelta1_7.Text = txtDelta1_7.Text.Replace(",", ".")
      txtDelta1_8.Text = txtDelta1_8.Text.Replace(",", ".")

      txtDelta2_1.Text = txtDelta2_1.Text.Replace(",", ".")
      txtDelta2_2.Text = txtDelta2_2.Text.Replace(",", ".")
      txtDelta2_3.Text = txtDelta2_3.Text.Replace(",", ".")
      txtDelta2_4.Text = txtDelta2_4.Text.Replace(",", ".")
      txtDelta2_5.Text = txtDelta2_5.Text.Replace(",", ".")
      txtDelta2_6.Text = txtDelta2_6.Text.Replace(",", ".")
      txtDelta2_7.Text = txtDelta2_7.Text.Replace(",", ".")
      txtDelta2_8.Text = txtDelta2_8.Text.Replace(",", ".")
    Catch ex As Exception
      WriteError("Sub RemoveKomma", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Builds one check file per lot at NanoCheck_Path\nanocheck_&lt;LOT&gt;.def and returns True
  ''' only when it was saved and the lot was added to lstLots.
  ''' </summary>
  Private Function WriteCheckFile() As Boolean
    Dim WriteOK As Boolean = False
    Dim f As String = MyParent.NanoCheck_Path & "\nanocheck_" & txtLOT2.Text.Trim & ".def"
    Try
      ' An existing file for the lot is never overwritten. The user is told, and the method
      ' returns False without writing.
      If IO.File.Exists(f) Then
        System.Media.SystemSounds.Hand.Play()
        Dim m As String = MyParent._lang.GetLangVal("frmNanocheck", "CheckExists")
        MessageBox.Show(m, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return WriteOK
      End If

      ' The file body is a header with LOT and EXPIRY, then a SOLUTION_1 block and a SOLUTION_2
      ' block, each with one line per entered wavelength.
      Dim content As String = "REF:925701" & vbCrLf
      content = content & "LOT:" & txtLOT2.Text.Trim & vbCrLf
      content = content & "EXPIRY:" & txtDate.Text.Trim & vbCrLf
      content = content & "SOLUTION_1" & vbCrLf

      ' Each line is "wavelength;extinction;tolerance", e.g. wavelength 405, sample 0.5 and delta
      ' 0.03 give "405;0.5;0.03". Wavelengths left empty produce no line.
      If txtWL1.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL1.Text.Trim & ";" & txtSample1_1.Text.Trim & ";" & txtDelta1_1.Text.Trim & vbCrLf
      If txtWL2.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL2.Text.Trim & ";" & txtSample1_2.Text.Trim & ";" & txtDelta1_2.Text.Trim & vbCrLf
      If txtWL3.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL3.Text.Trim & ";" & txtSample1_3.Text.Trim & ";" & txtDelta1_3.Text.Trim & vbCrLf
      If txtWL4.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL4.Text.Trim & ";" & txtSample1_4.Text.Trim & ";" & txtDelta1_4.Text.Trim & vbCrLf
      If txtWL5.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL5.Text.Trim & ";" & txtSample1_5.Text.Trim & ";" & txtDelta1_5.Text.Trim & vbCrLf
      If txtWL6.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL6.Text.Trim & ";" & txtSample1_6.Text.Trim & ";" & txtDelta1_6.Text.Trim & vbCrLf
      If txtWL7.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL7.Text.Trim & ";" & txtSample1_7.Text.Trim & ";" & txtDelta1_7.Text.Trim & vbCrLf
      If txtWL8.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL8.Text.Trim & ";" & txtSample1_8.Text.Trim & ";" & txtDelta1_8.Text.Trim & vbCrLf

      content = content & "SOLUTION_2" & vbCrLf

      If txtWL1.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL1.Text.Trim & ";" & txtSample2_1.Text.Trim & ";" & txtDelta2_1.Text.Trim & vbCrLf
      If txtWL2.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL2.Text.Trim & ";" & txtSample2_2.Text.Trim & ";" & txtDelta2_2.Text.Trim & vbCrLf
      If txtWL3.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL3.Text.Trim & ";" & txtSample2_3.Text.Trim & ";" & txtDelta2_3.Text.Trim & vbCrLf
      If txtWL4.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL4.Text.Trim & ";" & txtSample2_4.Text.Trim & ";" & txtDelta2_4.Text.Trim & vbCrLf
      If txtWL5.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL5.Text.Trim & ";" & txtSample2_5.Text.Trim & ";" & txtDelta2_5.Text.Trim & vbCrLf
      If txtWL6.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL6.Text.Trim & ";" & txtSample2_6.Text.Trim & ";" & txtDelta2_6.Text.Trim & vbCrLf
      If txtWL7.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL7.Text.Trim & ";" & txtSample2_7.Text.Trim & ";" & txtDelta2_7.Text.Trim & vbCrLf
      If txtWL8.Text.Trim <> String.Empty Then _
      content = content & "" & txtWL8.Text.Trim & ";" & txtSample2_8.Text.Trim & ";" & txtDelta2_8.Text.Trim & vbCrLf

      ' The hash is taken over the body only, then placed in front of it as a HASHCODE line.
      ' Anything that checks the file must strip that line before hashing.
      Dim aHash As String = MyParent.CreateHash(content).Trim
      content = "HASHCODE:" & aHash & vbCrLf & content
      ' The encryptor works through state: set the data, call Encrypt, then read the result back,
      ' in that order.
      MyParent._Encryptor.Set_Data = content
      MyParent._Encryptor.Encrypt()
      content = MyParent._Encryptor.Get_Data

      ' Saved as windows-1252 with FileMode.Create. A failed save returns False before the lot is
      ' listed.
      If Not MyParent._Writer.SaveText(content, f, IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252")) Then Return WriteOK
      'Writen into File

      lstLots.Items.Add(txtLOT2.Text.Trim)

      WriteOK = True
    Catch ex As Exception
      WriteError("Function WriteCheckFile", ex)
    End Try

    Return WriteOK
  End Function

  ''' <summary>
  ''' Returns True when today is past the last day of the expiry month given as "month/year" in
  ''' txtDate, so True means expired. Malformed text returns False.
  ''' </summary>
  Private Function CheckDate() As Boolean
    Dim d() As String = Nothing
    Dim ExpYear, ExpMonth, Mon As Integer
    Dim ProductExpDateString As String
    Dim ProductExpirationDate As DateTime
    Dim ENCULTURE As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("de-DE", True)
    Dim cal As GregorianCalendar = New GregorianCalendar()

    Try
      Try
        'Get Only numbers from textbox with date
        d = txtDate.Text.Split("/"c)
        Dim ExpOK As Boolean = False
        ExpYear = CInt(d(1))
        ExpMonth = CInt(d(0))
        ' Gives the last day of the expiry month. For month 4 it returns 30, so the parsed string
        ' becomes "30.4.<year>", read in de-DE day.month.year order.
        Mon = CInt(cal.GetDaysInMonth(ExpYear, ExpMonth))
        ProductExpDateString = Mon.ToString(CI).Trim & "." & ExpMonth.ToString(CI).Trim & "." & ExpYear.ToString(CI).Trim
        ProductExpirationDate = DateTime.Parse(ProductExpDateString, ENCULTURE, DateTimeStyles.NoCurrentDateDefault)
        ' The comparison is strict, so on the last day itself the result is 0 and the product
        ' still counts as usable.
        If Date.Compare(System.DateTime.Today, ProductExpirationDate) > 0 Then ' today is greater than expiration date
          ExpOK = True
        End If
        Return ExpOK
      Catch ex As Exception
        WriteError("Sub CheckDate", ex)
        Return False
      End Try

    Finally
      d = Nothing
      d = Nothing
      ENCULTURE = Nothing
      cal = Nothing
    End Try
  End Function

End Class
