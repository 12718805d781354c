' Holds the button handlers and helpers of the method form that moves measuring methods between a
' left grid and the instrument's method memory shown in the right grid, plus a timer that triggers
' a series of scans at fixed intervals. Copying, deleting and reloading go through MyParent._Com1,
' whose string answers ("true", "false", "error") decide each branch, and then update the right
' grid's table. LeftMethod and RightMethod carry the method being worked on, and the handlers read
' them after DataGrid1Selected or DataGrid2Selected has run for a row. Every handler that changes
' a grid ends with CheckDataGrids, so the buttons match whether each grid has rows. Timer1_Tick
' counts down Sekunden, advances SchonGemessen towards Anzahl and keeps IsScanKineticRunning set
' until CloseTimer clears it.
Imports System.Globalization

Partial Class frmMethodCenter
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Functions"

    ''' <summary>
    ''' generates a descriptive text out of the method parmeters 
    ''' </summary>
    ''' <param name="Side">side: 0 - left, 1 - right</param>
    ''' <returns>text with method parameters</returns>
    ''' <remarks>
    ''' uses 
    ''' <list>
    ''' <item>user language</item>
    ''' <item><seealso cref="frmUVIS.MethodParameter">frmUVIS.MethodParameter</seealso></item>
    ''' <item><seealso cref="frmMethodCenter.LeftMethod">frmMethodCenter.LeftMethod</seealso></item>
    ''' <item><seealso cref="frmMethodCenter.RightMethod">frmMethodCenter.RightMethod</seealso></item>
    ''' </list>
    ''' </remarks>
    Private Function Get_Method_Text(ByVal Side As Integer) As String
        ' Builds one "label : value" line per method field, with labels from the user language,
        ' and returns everything gathered so far even if an exception stops the build partway.
        Dim s As String = String.Empty
        ' The new instance is only a placeholder. It is replaced by LeftMethod or RightMethod
        ' before any field is read.
        Dim tmp As New frmUVIS.MethodParameter
        Try
            ' Only 0 and 1 are valid sides. Any other value returns an empty string before any
            ' text is built.
            Select Case Side
                Case 0 : tmp = LeftMethod
                Case 1 : tmp = RightMethod
                Case Else
                    Return String.Empty
            End Select
            s &= MyParent._lang.GetLangVal("frmScandaten", "Label1") & " : " & tmp.MethodName & vbNewLine
            s &= MyParent._lang.GetLangVal("Photometer", "Nummer") & " : " & tmp.MethodNumber & vbNewLine
            ' MethodType is a string code from "0" to "4". An unknown code adds no type line, and
            ' code "4" adds fixed text that is not looked up in the user language.
            Select Case tmp.MethodType
                Case "0" : s &= MyParent._lang.GetLangVal("frmCreateMethod", "lblTyp") & " : " & MyParent._lang.GetLangVal("frmCreateMethod", "WL") & vbNewLine
                Case "1" : s &= MyParent._lang.GetLangVal("frmCreateMethod", "lblTyp") & " : " & MyParent._lang.GetLangVal("frmCreateMethod", "Typ2") & vbNewLine
                Case "2" : s &= MyParent._lang.GetLangVal("frmCreateMethod", "lblTyp") & " : " & MyParent._lang.GetLangVal("frmCreateMethod", "Typ3") & vbNewLine
                Case "3" : s &= MyParent._lang.GetLangVal("frmCreateMethod", "lblTyp") & " : " & MyParent._lang.GetLangVal("frmUVIS", "MenuKinetik2") & vbNewLine
                Case "4" : s &= "Scan KInetic" & vbNewLine
            End Select
            s &= MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & tmp.Cuvette & vbNewLine
            s &= MyParent._lang.GetLangVal("General", "Decimals") & " : " & tmp.Decimals & vbNewLine
            s &= MyParent._lang.GetLangVal("frmSaveMethod", "lblDirection") & " : " & tmp.Direction & vbNewLine
            s &= "F0 : " & tmp.F0 & vbNewLine
            s &= "F1 : " & tmp.F1 & vbNewLine
            s &= "F2 : " & tmp.F2 & vbNewLine
            s &= "F3 : " & tmp.F3 & vbNewLine
            s &= "F4 : " & tmp.F4 & vbNewLine
            s &= MyParent._lang.GetLangVal("frmCreateMethod", "WL") & "1 : " & tmp.Wavelength1 & " nm" & vbNewLine
            s &= MyParent._lang.GetLangVal("frmCreateMethod", "WL") & "2 : " & tmp.Wavelength2 & " nm" & vbNewLine
            s &= MyParent._lang.GetLangVal("frmCreateMethod", "WL") & "3 : " & tmp.Wavelength3 & " nm" & vbNewLine
            s &= MyParent._lang.GetLangVal("frmCreateMethod", "WL") & "4 : " & tmp.Wavelength4 & " nm" & vbNewLine
            s &= MyParent._lang.GetLangVal("frmSaveMethod", "lblFormel") & " : " & tmp.Form & vbNewLine
            s &= "Is_Scan_Kinetic : " & tmp.IsScanKinetic & vbNewLine
            s &= MyParent._lang.GetLangVal("General", "Von") & " : " & tmp.Range1 & vbNewLine
            s &= MyParent._lang.GetLangVal("frmSaveMethod", "lblBis") & tmp.Range2 & vbNewLine
            s &= MyParent._lang.GetLangVal("General", "ZScan") & " : " & tmp.ScanKineticNumber & vbNewLine
            s &= MyParent._lang.GetLangVal("frmCreateMethod", "lblScanKinInt") & " : " & tmp.ScanKineticTime & vbNewLine
            s &= MyParent._lang.GetLangVal("frmCreateMethod", "lblReaktionszeit2") & " 1 : " & tmp.Time1 & vbNewLine
            s &= MyParent._lang.GetLangVal("frmCreateMethod", "lblReaktionszeit2") & " 2 : " & tmp.Time2 & vbNewLine
            ' BAR_Code_Number is formatted with the form's culture CI and trimmed, so the line
            ' does not depend on the user's regional settings.
            s &= "BAR-Code : " & tmp.BAR_Code_Number.ToString(CI).Trim & vbNewLine
            s &= MyParent._lang.GetLangVal("Photometer", "Einheit") & " : " & tmp.Unit & vbNewLine
            ' Only the string "1" shows TRUE. Any other value, including empty, shows FALSE.
            If tmp.MeasureTurbidity = "1" Then
                s &= MyParent._lang.GetLangVal("frmStandard", "chkNTU") & " : TRUE" & vbNewLine
            Else
                s &= MyParent._lang.GetLangVal("frmStandard", "chkNTU") & " : FALSE" & vbNewLine
            End If
        Catch ex As Exception
            ' The side is included in the error text so the log shows which method failed. The
            ' caller still gets the partial text in s.
            WriteError("Function Get_Method_Text, Side = " & Side.ToString(CI), ex)
        Finally
            tmp = Nothing
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Fires when the pointer enters the form or either group box. While a scan kinetic is running,
    ''' lblToolTip holds the countdown written by Timer1_Tick, so it is kept. Otherwise it is
    ''' cleared.
    ''' </summary>
    Private Sub frmMethodCenter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, GroupBox1.MouseEnter, GroupBox2.MouseEnter
        If Not Me.IsScanKineticRunning Then Me.lblToolTip.Text = String.Empty
        Me.Hinweisfenster.Hide()
    End Sub

    ''' <summary>
    ''' Brings both button sets in line with the grid contents. The left side is handled first and
    ''' the right side second, so for the buttons that both sides touch (cmdMethodeLöschen,
    ''' cmdAlle2) the right grid's row count decides the final state.
    ''' </summary>
    Private Sub CheckDataGrids()
        Try

            If Me.DataGrid1.Rows.Count > 0 Then
                Me.EnableLeft()
            Else
                Me.DisableLeft()
            End If

            If Me.DataGrid2.Rows.Count > 0 Then
                Me.EnableRight()
            Else
                Me.DisableRight()
            End If

        Catch ex As Exception
            WriteError("Sub CheckDataGrids", ex)
        End Try
    End Sub

    ''' <summary>
    ''' enables user controls on left side
    ''' </summary>
    Private Sub EnableLeft()
        Me.cmdMethodeSpeichern.Enabled = True
        Me.cmdMethodeLöschen.Enabled = True
        Me.cmdPrintLeft.Enabled = True
        Me.cmdCopyLeft.Enabled = True
        Me.cmdNew_1.Enabled = True
        Me.cmdEdit_1.Enabled = True
        Me.cmdDeleteDatabaseRow.Enabled = True
        Me.cmdAlle2.Enabled = True
        Me.cmdDatenBankLöschen.Enabled = True
        Me.cmdAbbrechen.Enabled = True
    End Sub

    ''' <summary>
    ''' disables user controls on left side
    ''' </summary>
    Private Sub DisableLeft()
        Me.cmdMethodeSpeichern.Enabled = False
        Me.cmdMethodeLöschen.Enabled = False
        Me.cmdPrintLeft.Enabled = False
        Me.cmdCopyLeft.Enabled = False
        ' cmdNew_1 stays enabled even when the left grid is empty, so a first method can still be
        ' created there.
        Me.cmdNew_1.Enabled = True
        Me.cmdEdit_1.Enabled = False
        Me.cmdDeleteDatabaseRow.Enabled = False
        Me.cmdAlle2.Enabled = False
        Me.cmdDatenBankLöschen.Enabled = False
        Me.cmdAbbrechen.Enabled = False
    End Sub

    ''' <summary>
    ''' enables user controls on right side
    ''' </summary>
    Private Sub EnableRight()
        Me.cmdCopyToDatabase.Enabled = True
        Me.cmdMethodeLöschen.Enabled = True
        Me.cmdPrintRight.Enabled = True
        Me.cmdCopyRight.Enabled = True
        Me.cmdNew_2.Enabled = True
        Me.cmdEdit_2.Enabled = True
        Me.cmdDeletePhotometerRow.Enabled = True
        Me.cmdAlle2.Enabled = True
        Me.cmdPhotometerLöschen.Enabled = True
    End Sub

    ''' <summary>
    ''' disables user controls on right side
    ''' </summary>
    Private Sub DisableRight()
        Me.cmdCopyToDatabase.Enabled = False
        Me.cmdMethodeLöschen.Enabled = False
        Me.cmdPrintRight.Enabled = False
        Me.cmdCopyRight.Enabled = False
        Me.cmdNew_2.Enabled = False
        ' With a live connection and an empty right grid, cmdNew_2 stays disabled. Without a
        ' connection it remains usable.
        If Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then Me.cmdNew_2.Enabled = True
        Me.cmdEdit_2.Enabled = False
        Me.cmdDeletePhotometerRow.Enabled = False
        Me.cmdAlle2.Enabled = False
        Me.cmdPhotometerLöschen.Enabled = False
    End Sub

#End Region

#Region "Timer1.Tick"

    ''' <summary>
    ''' sends a new scan command to the photometer
    ''' uses 
    ''' <list>
    ''' <item>user language</item>
    ''' <item><seealso cref="NullPunkt">NullPunkt</seealso></item>
    ''' <item><seealso cref="ZeitPunkt">ZeitPunkt</seealso></item>
    ''' <item><seealso cref="AnzeigeZeit">AnzeigeZeit</seealso></item>
    ''' <item><seealso cref="frmUVIS.CheckOpenWindow">CheckOpenWindow()</seealso></item>
    ''' <item><seealso cref="frmScan.txtSampleName">frmScan.txtSampleName</seealso></item>
    ''' </list>
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim s As String = String.Empty
        Try

            s = MyParent._lang.GetLangVal("General", "Messung") & " " & SchonGemessen.ToString(CI) & " "
            s &= MyParent._lang.GetLangVal("frmMethodCenter", "T2") & " " & Anzahl.ToString(CI) & " "
            s &= MyParent._lang.GetLangVal("frmMethodCenter", "T3")
            Me.lblToolTip.Text = s

            ' Sekunden is decremented before the checks below, so the label shows the value after
            ' this tick.
            Me.Sekunden -= 1
            Me.lblToolTip.Text &= " " & MyParent._lang.GetLangVal("frmMethodCenter", "Sekunden") & " " & Sekunden.ToString(CI)
            Me.lblToolTip.Refresh()

            ' A negative count or the global cancel flag ends the series at once. The zero case
            ' below is then never reached on this tick.
            If Me.Sekunden < 0 Then
                Me.CloseTimer()
                Exit Sub
            ElseIf MyParent._Software.Abbrechen Then
                Me.CloseTimer()
                Exit Sub
            End If
            If Me.Sekunden = 0 Then
                ' The timer is paused while the scan is triggered, so no further tick can run
                ' during NeuScanAusloesen and its window updates.
                Me.Timer1.Enabled = False
                ' The progress bar moves up one step per scan and wraps back to 0 once it reaches
                ' Maximum, instead of going past it.
                If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum Then
                    MyParent.ToolStripProgressBar1.Value += 1
                Else
                    MyParent.ToolStripProgressBar1.Value = 0
                End If
                MyParent.NeuScanAusloesen()
                Me.SchonGemessen += 1
                ' The countdown is reloaded from Interval in minutes. For example, an Interval of
                ' 0.5 gives CInt(30) = 30 ticks until the next scan.
                Me.Sekunden = CInt(Interval * 60)
                ZeitPunkt = CInt(MyParent._Scans(MyParent._Scan_Values.PresentScan).TimeStamp)
                ' The elapsed time is the present scan's timestamp minus NullPunkt, divided by
                ' 1000. For example, 125000 - 0 gives 125, which is shown as the sample name in
                ' the scan window.
                AnzeigeZeit = CInt((ZeitPunkt - Me.NullPunkt) / 1000)
                ' CheckOpenWindow returns a value above -99 when the scan window is found. Only
                ' then are its text box and flag touched.
                If MyParent.CheckOpenWindow("frmScan") > -99 Then
                    MyParent._Scan_Fenster.txtSampleName.Text = MyParent._lang.GetLangVal("frmMethodCenter", "Zeit") & " " & AnzeigeZeit.ToString(CI)
                    MyParent._Scan_Fenster.txtSampleName.DeselectAll()
                End If
                Me.Timer1.Enabled = True

                Me.BringToFront()
            End If
            ' This is checked after the scan has been counted, so the tick that takes the
            ' Anzahl-th scan also marks the scan window as a scan kinetic, stops the timer and
            ' disposes this form.
            If Me.SchonGemessen = Me.Anzahl Then
                If MyParent.CheckOpenWindow("frmScan") > -99 Then
                    MyParent._Scan_Fenster._ScanKinetic = True
                End If
                Me.CloseTimer()
                Me.Dispose()
            End If

        Catch ex As Exception
            WriteError("Sub Timer1_Tick", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the series and hides its progress UI. Clearing IsScanKineticRunning lets the
    ''' MouseEnter handler clear lblToolTip again.
    ''' </summary>
    Private Sub CloseTimer()
        Me.Timer1.Enabled = False
        MyParent.ToolStripProgressBar1.Visible = False
        Me.cmdAbbrechen.Visible = False
        IsScanKineticRunning = False
    End Sub

#End Region

#Region "cmdReload.Click"

    ''' <summary>
    ''' reloads ebdded methods to the grid (right side)
    ''' uses 
    ''' <list>
    ''' <item><seealso cref="FillPhotometerTable()">FillPhotometerTable()</seealso></item>
    ''' <item><seealso cref="DisableRight()">DisableRight()</seealso></item>
    ''' <item><seealso cref="CheckDataGrids()">CheckDataGrids()</seealso></item>
    ''' <item><seealso cref="frmUVIS.Connect()">frmUVIS.Connect()</seealso></item>
    ''' </list>
    ''' </summary>
    Private Sub cmdReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReload.Click
        ' Tries to connect only when there is no connection yet, then checks the connection type
        ' again to see whether connecting worked.
        Try

            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then MyParent.Connect()
            If MyParent._Geraet.ConnectionType <> CONNECTION_TYPE.NONE Then
                ' After a successful reload the button is hidden, because the right grid now
                ' reflects the device.
                Me.FillPhotometerTable()
                Me.cmdReload.Visible = False
            Else
                System.Media.SystemSounds.Hand.Play()
                Me.DisableRight()
            End If
            ' This runs on both paths, so if the right grid still holds rows, buttons disabled by
            ' DisableRight may be enabled again.
            Me.CheckDataGrids()
        Catch ex As Exception
            WriteError("Sub cmdReload_Click", ex)
        End Try
    End Sub

#End Region

#Region "cmdMethodeSpeichern.Click"

    ''' <summary>
    ''' loads a method from the grid on the left side onto the photometer (right side grid)
    ''' uses 
    ''' <list>
    ''' <item>user language</item>
    ''' <item><seealso cref="ConnectToPhotometer()">ConnectToPhotometer()</seealso></item>
    ''' <item><seealso cref="frmUVIS.ShowWarnMessage()">frmUVIS.ShowWarnMessage()</seealso></item>
    ''' <item><seealso cref="clsTopMostInputBox">Class clsTopMostInputBox</seealso></item>
    ''' <item><seealso cref="LeftMethod">frmMethodCenter.LeftMethod</seealso></item>
    ''' </list>
    ''' </summary>
    Private Sub cmdMethodeSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMethodeSpeichern.Click
        ' Without a device connection nothing is copied. The beep is the only feedback.
        If Not Me.ConnectToPhotometer Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If
        If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()
        MyParent._Software.IsInEditMode = False

        Dim MethNum As String = String.Empty
        Dim msg As String = String.Empty
        Dim i As Integer = 0

        Try
            ' Both the grid having rows and at least one selected row are required. Otherwise the
            ' user only hears a beep.
            If Me.DataGrid1.Rows.Count < 1 Or Me.DataGrid1.SelectedRows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            Application.UseWaitCursor = True

            ' AnzahlMethoden is the last loop index, not a count. It is capped at 99, so at most
            ' 100 selected rows are processed in one click.
            Dim AnzahlMethoden As Integer = Me.DataGrid1.SelectedRows.Count - 1

            If AnzahlMethoden > 99 Then AnzahlMethoden = 99

            For i = 0 To AnzahlMethoden

                ' Methode ist ausgewählt
                If DataGrid1Selected(i) Then

                    ' Val accepts text such as " 1" or an empty string (which gives 0). Any
                    ' positive value marks a scan kinetic, which is reported and skipped because
                    ' it cannot be stored on the device.
                    If CInt(Val(LeftMethod.IsScanKinetic.Trim)) > 0 Then
                        ' can not copy scan kinetics to photometer
                        msg = MyParent._lang.GetLangVal("frmMethodCenter", "NoScanKinetic")
                        System.Windows.Forms.MessageBox.Show(msg, _
                                                             MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxIcon.Information)
                        Continue For
                    End If

                    ' IsMetFree answers with a string. "true" means the number is free and "false"
                    ' means it is taken. Any other answer matches neither branch, so the row is
                    ' left unchanged.
                    MethNum = MyParent._Com1.IsMetFree(LeftMethod.MethodNumber.Trim)
                    ' Methodennummer ist frei
                    If LCase(MethNum) = "true" Then
                        ' A method for a 40 mm cuvette is refused on a device without 40 mm
                        ' support, both here and in the other write branches.
                        If LeftMethod.Cuvette = "40" And Not MyParent._Geraet.Hat40MM Then
                            ' nur für 10mm abgefüllt
                            msg = MyParent._lang.GetLangVal("General", "No40mm")
                            System.Windows.Forms.MessageBox.Show(msg, _
                                                                 MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                                                                 MessageBoxButtons.OK, _
                                                                 MessageBoxIcon.Error)
                        Else
                            ' Neue Methode anlegen
                            MethNum = MyParent._Com1.SetMet(LeftMethod)
                            ' This branch treats any answer other than "false" or "error"
                            ' (case-insensitive) as success and adds the method to the right
                            ' table.
                            If Not LCase(MethNum) = "false" And Not LCase(MethNum) = "error" Then
                                'methode ins gerät geschrieben
                                MyParent._Writer.Save_Message = "   --- method " & LeftMethod.MethodNumber & " copied to phototmeter"
                                Me.WriteIntoRightTable()
                            Else ' wohl doch kein speicherplatz
                                'methode nicht ins gerät geschrieben
                                MyParent._Writer.Save_Message = "   --- method " & LeftMethod.MethodNumber & " not copied to phototmeter"
                                msg = MyParent._lang.GetLangVal("General", "PhotometerError")
                                System.Windows.Forms.MessageBox.Show(msg, _
                                                                     MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                                                                     MessageBoxButtons.OK, _
                                                                     MessageBoxIcon.Error)
                            End If
                        End If

                        ' Methodennummer ist belegt
                    ElseIf LCase(MethNum) = "false" Then

                        If LeftMethod.Cuvette = "40" And Not MyParent._Geraet.Hat40MM Then
                            ' nur für 10mm abgefüllt
                            msg = MyParent._lang.GetLangVal("General", "No40mm")
                            System.Windows.Forms.MessageBox.Show(msg, _
                                                                 MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                                                                 MessageBoxButtons.OK, _
                                                                 MessageBoxIcon.Error)

                        ElseIf Not (MyParent._MN_User.Is_Authenticated And MyParent._MN_User.Is_Administrator) Then
                            ' überschreiben nicht erlaubt
                            ' Neue Methode kann nicht angelegt werden
                            msg = MyParent._lang.GetLangVal("frmMethodCenter", "NoRights1") & " " & LeftMethod.MethodNumber & vbNewLine & msg
                            msg &= vbNewLine & MyParent._lang.GetLangVal("frmMethodCenter", "AndereNummer")
                            Dim msgres As Integer = System.Windows.Forms.MessageBox.Show(msg, _
                                                                                         MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), _
                                                                                         MessageBoxButtons.YesNo, _
                                                                                         MessageBoxIcon.Warning)
                            If msgres = MsgBoxResult.Yes Then
                                ' andere Nummer eingeben
                                Using Inp As New clsTopMostInputBox
                                    Inp.SetMyParent = MyParent
                                    MethNum = Inp.Show("", MyParent._lang.GetLangVal("Photometer", "Nummer"), "200").Trim
                                End Using
                                ' The new number must be exactly three characters and lie strictly
                                ' between 200 and 300, so 201 to 299 are accepted and the
                                ' suggested "200" is not. Text that is three characters long but
                                ' not numeric makes CInt throw, and the outer Catch then ends the
                                ' whole loop.
                                If MethNum.Length = 3 Then
                                    Dim mn As Integer = CInt(MethNum)
                                    If mn > 200 And mn < 300 Then
                                        ' Korrekte Methodennummer

                                        Dim OldNumber As String = LeftMethod.MethodNumber
                                        Dim NewNumber As String = MethNum
                                        MethNum = MyParent._Com1.IsMetFree(NewNumber)
                                        If LCase(MethNum) = "true" Then
                                            If LeftMethod.Cuvette = "40" And Not MyParent._Geraet.Hat40MM Then
                                                ' nur für 10mm abgefüllt
                                                msg = MyParent._lang.GetLangVal("General", "No40mm")
                                                System.Windows.Forms.MessageBox.Show(msg, _
                                                                                     MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                                                                                     MessageBoxButtons.OK, _
                                                                                     MessageBoxIcon.Error)
                                            Else
                                                ' MethodNumber is swapped only for the write, so
                                                ' SetMet and WriteIntoRightTable see the new number.
                                                ' It is restored afterwards, so the left-side method
                                                ' keeps its original number.
                                                LeftMethod.MethodNumber = NewNumber
                                                MethNum = MyParent._Com1.SetMet(LeftMethod)
                                                If Not LCase(MethNum) = "false" And Not LCase(MethNum) = "error" Then
                                                    Me.WriteIntoRightTable()
                                                    MyParent._Writer.Save_Message = "   --- method " & LeftMethod.MethodNumber & " copied to phototmeter as number " & NewNumber
                                                Else
                                                    MyParent._Writer.Save_Message = "   --- method " & LeftMethod.MethodNumber & " not copied to phototmeter"
                                                    msg = MyParent._lang.GetLangVal("General", "PhotometerError")
                                                    System.Windows.Forms.MessageBox.Show(msg, _
                                                                                         MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                                                                                         MessageBoxButtons.OK, _
                                                                                         MessageBoxIcon.Error)
                                                End If
                                                LeftMethod.MethodNumber = OldNumber
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                'methode in datenbank nicht ins gerät geschrieben, weil schon da war
                                MyParent._Writer.Save_Message = "   --- method " & LeftMethod.MethodNumber & " not copied to phototmeter (already exists)"
                            End If

                        Else
                            ' overwriting of method is enabled.
                            ' Neue Methode überschreiben?
                            msg = MyParent._lang.GetLangVal("frmMethodCenter", "Rights")
                            Dim msgres As Integer = System.Windows.Forms.MessageBox.Show(msg, _
                                                                                         MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), _
                                                                                         MessageBoxButtons.YesNo, _
                                                                                         MessageBoxIcon.Information)
                            If msgres = MsgBoxResult.Yes Then
                                ' Overwriting means deleting the old method and then writing the
                                ' new one. Unlike the free-number branch, success here requires
                                ' SetMet to return exactly "true". If the delete does not return
                                ' "true", nothing is written and no message is shown.
                                MethNum = MyParent._Com1.DelMet(LeftMethod.MethodNumber)
                                If LCase(MethNum) = "true" Then
                                    MethNum = MyParent._Com1.SetMet(LeftMethod)
                                    If LCase(MethNum) = "true" Then
                                        'Methode erst mal gelöscht und dann wieder geschrieben
                                        MyParent._Writer.Save_Message = "   --- method " & LeftMethod.MethodNumber & " overwritten in phototmeter memory"
                                        ' The old row is removed from the right table before the
                                        ' new one is added, so that number appears only once.
                                        Me.RemoveFromRightTable(LeftMethod.MethodNumber)
                                        Me.WriteIntoRightTable()
                                    Else
                                        'Methode konnte nach dem löschen auch nicht geschrieben werden
                                        MyParent._Writer.Save_Message = "   --- method " & LeftMethod.MethodNumber & " not overwritten in phototmeter memory"
                                        msg = MyParent._lang.GetLangVal("General", "PhotometerError")
                                        System.Windows.Forms.MessageBox.Show(msg, _
                                                                             MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                                                                             MessageBoxButtons.OK, _
                                                                             MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' The selection is cleared so a second click cannot resend the same rows, and the
            ' buttons are then resynchronised.
            Me.DataGrid1.ClearSelection()
            Me.CheckDataGrids()

            Application.UseWaitCursor = False

        Catch ex As Exception
            WriteError("Sub cmdMethodeSpeichern_Click", ex)
        End Try
    End Sub

#End Region

#Region "cmdMethodeLöschen.Click"

    ''' <summary>
    ''' Deletes the selected right-grid methods from the device after a rights check, a connection
    ''' check and a yes/no confirmation whose wording depends on whether one row or several rows are
    ''' selected.
    ''' </summary>
    Private Sub cmdMethodeLöschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMethodeLöschen.Click

        If MyParent.ShowNoRights Then Exit Sub
        If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then System.Media.SystemSounds.Hand.Play() : Exit Sub

        Dim Meldung As String = String.Empty
        Dim MyRes As Integer = -99
        Dim Antwort As Boolean = True
        Dim RowData As DataGridViewRow = Nothing
        Dim i As Integer = 0

        Try
            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()

            If Me.DataGrid2.Rows.Count < 1 Or Me.DataGrid2.SelectedRows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            ' is at least one line selected ?
            ' wenn ja, soll überhaupt was gelöscht werden ?

            If Me.DataGrid2.SelectedRows.Count > 1 Then
                Meldung = MyParent._lang.GetLangVal("frmMethodCenter", "DeletePhotometerRows")
            Else
                Meldung = MyParent._lang.GetLangVal("frmMethodCenter", "DeletePhotometerRow")
            End If
            MyRes = System.Windows.Forms.MessageBox.Show(Meldung, _
                                                         MyParent._lang.GetLangVal("General", "MessageBox Warnung"), _
                                                         MessageBoxButtons.YesNo, _
                                                         MessageBoxIcon.Warning)

            If MyRes = MsgBoxResult.No Then
                ' No --> Load unterbrechen
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            Application.UseWaitCursor = True

            ' Holds one slot per selected row. Slots for rows that are not deleted stay Nothing,
            ' and Nothing = String.Empty is True in Visual Basic, so the cleanup loop skips them.
            Dim DeleteNumbers(Me.DataGrid2.SelectedRows.Count - 1) As String

            For i = 0 To (Me.DataGrid2.SelectedRows.Count - 1)

                Antwort = Me.DataGrid2Selected(i)

                If Antwort Then

                    ' The method is handed to WriteIntoXMLDataBase before DeleteFromPhotometer
                    ' removes it from the device, so that call always runs first.
                    Me.WriteIntoXMLDataBase(RightMethod, False)
                    RowData = Me.DataGrid2.SelectedRows.Item(i)
                    ' The number in the first cell is stored so the row can be removed from the
                    ' table later.
                    DeleteNumbers(i) = RowData.Cells(0).Value.ToString
                    Me.DeleteFromPhotometer(RowData)
                    Meldung = "frmMethodCenter : User " & MyParent._MN_User.User_Name & " deleted method " & RightMethod.MethodName & " from photometer"
                    MyParent._Writer.Save_Message = Meldung
                Else
                    System.Media.SystemSounds.Hand.Play()
                End If

            Next

            ' Rows are removed from the table only after the selection loop has finished. Removing
            ' them inside the loop would change DataGrid2.SelectedRows while it is still being
            ' indexed.
            For i = 0 To DeleteNumbers.GetUpperBound(0)
                If Not DeleteNumbers(i) = String.Empty Then
                    Me.RemoveFromRightTable(DeleteNumbers(i))
                End If
            Next


            Me.DataGrid2.ClearSelection()
            ' The database is saved once, after all deletions, rather than once per row.
            Me.SaveDatabase()
            Me.CheckDataGrids()
            Application.UseWaitCursor = False

        Catch ex As Exception
            WriteError("Sub cmdMethodeLöschen_Click", ex)
        Finally
            RowData = Nothing
        End Try
    End Sub

#End Region

#Region "cmdBeenden.Click"

    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub

#End Region

#Region "cmdPhotometerLöschen.Click"

    ''' <summary>
    ''' After a rights check, a connection check and a confirmation, this either deletes a partial
    ''' multi-row selection or clears the device's whole method memory.
    ''' </summary>
    Private Sub cmdPhotometerLöschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPhotometerLöschen.Click

        If MyParent.ShowNoRights Then Exit Sub
        If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then System.Media.SystemSounds.Hand.Play() : Exit Sub

        Dim metlist() As String = Nothing
        Dim NewLine As DataRow = Nothing

        Dim MethListe As String = String.Empty
        Dim i As Integer = -99
        Dim sMessage As String = String.Empty
        Dim ergebnis As Integer = -99
        sMessage = MyParent._lang.GetLangVal("frmMethodCenter", "DeletePhotometer")

        Try
            If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()

            ' wirklich alle löschen ?
            ergebnis = System.Windows.Forms.MessageBox.Show(sMessage, _
                                            MyParent._lang.GetLangVal("General", "MessageBox Warnung"), _
                                            MessageBoxButtons.YesNo, _
                                            MessageBoxIcon.Error)

            If ergebnis = MsgBoxResult.Yes Then
                ' Yes --> alle löschen
                If Me.DataGrid2.SelectedRows.Count > 1 And Me.DataGrid2.SelectedRows.Count < Me.DataGrid2.Rows.Count Then
                    cmdDeletePhotometerRow_Click(sender, e)
                    Me.DataGrid2.Refresh()
                    ' In this branch the log line is written once, whatever the number of rows
                    ' that were deleted.
                    MyParent._Writer.Save_Message = "   --- one method deleted from phototmeter by user " & MyParent._MN_User.User_Name
                    Exit Sub
                Else
                    Me.DataGrid2.ClearSelection()
                    MethListe = MyParent._Com1.GetMetList
                    ' GetMetList returns numbers separated by semicolons. For example, "101;102;"
                    ' splits into "101", "102" and "", and the empty last piece is skipped. DelMet
                    ' answers are not checked.
                    metlist = MethListe.Split(CChar(";"))
                    For i = 0 To metlist.GetUpperBound(0)
                        If Not metlist(i) = String.Empty Then
                            MyParent._Com1.DelMet(metlist(i))
                        End If
                    Next
                    ' The local table is emptied regardless of the device's answers, so after this
                    ' step the right grid no longer shows what was on the device.
                    dt2.Rows.Clear()
                    Me.DataGrid2.Refresh()
                    sMessage = "   --- all methods deleted from phototmeter by user " & MyParent._MN_User.User_Name
                    MyParent._Writer.Save_Message = sMessage
                    MyParent._Log_Writer.WriteLog(sMessage, 4, 1095)

                    ' The table is rebuilt and one blank row is added. RemoveEmptyLines then runs
                    ' on the grid, which is also the only cleanup done when the user answers No.
                    CreatePhotometerTable()
                    ' Neue Zeile einfügen
                    NewLine = dt2.NewRow()
                    dt2.Rows.Add(NewLine)
                End If
            End If

            Me.DataGrid2.ClearSelection()
            Me.RemoveEmptyLines(Me.DataGrid2)
        Catch ex As Exception
            WriteError("Sub cmdPhotometerLöschen_Click", ex)
        Finally
            NewLine = Nothing
            metlist = Nothing
            metlist = Nothing
        End Try

    End Sub

#End Region

End Class
