' Runs a lamp-line scan on the connected photometer and turns the resulting text lines into the
' block that is saved as original data. Lampenlinie checks the cuvette slot, pending scans and the
' connection, shows a wait message and hands the scan to the parent form, clearing Zeile1 to
' Zeile5 first so no stale text survives a new run. MakeLamp_Data and both MakeRepructivity_Data
' overloads each rebuild the shared OriginalData buffer from scratch with the heading, an optional
' document ID and the Zeile fields. One of them must therefore run before SaveOriginalFile passes
' that buffer to the parent with the number 9.
Option Explicit On 

Imports System.Text
Imports System.Math
Imports System.Windows.Forms
Imports GARRAVIO.clsSelectPrn
Imports System.ServiceProcess
Imports NetMatrix
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Globalization
Imports System.Data.OracleClient


Partial Friend Class frmKennlinien
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the parent started the scan and no abort was flagged; each failed
    ''' check shows a message box and returns False. RunMulti lets the run proceed while scans are
    ''' already pending, and a Counter above -99 adds a progress note to the wait text.
    ''' </summary>
    Private Function Lampenlinie(ByVal Weg As Integer, ByVal RunMulti As Boolean, ByVal Counter As Integer, ByVal Unterfahren As Boolean) As Boolean
        ' Marks that the UI has entered the wait state, so the Finally block restores cursor,
        ' GroupBox9 and the message window only in that case, including early returns and
        ' exceptions after that point.
        Dim Wartezustand As Boolean = False
        Try
            Zeile1 = String.Empty
            Zeile2 = String.Empty
            Zeile3 = String.Empty
            Zeile4 = String.Empty
            Zeile5 = String.Empty
            ' Stored before any check, so even an attempt that fails afterwards is recorded as the
            ' last lamp test.
            MyParent._Messungen.LetzterLampentest = Weg
            Dim Meldung As String = MyParent._Com1.GetCuvette()
            ' A reply of "empty", in any letter case, is treated as no answer from the device.
            If LCase(Meldung) = "empty" Then
                Meldung = MyParent._lang.GetLangVal("General", "NoConnection")
                MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return False
            End If
            ' Any non-empty reply other than "0" is taken to mean a sample is still in the slot.
            If Not (Meldung = String.Empty) And Not (Meldung = "0") Then
                Meldung = MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return False
            End If
            ' Scans still waiting block a single run, while a multi run expects them.
            If MyParent.Get_Scans_Length > 0 And Not RunMulti Then
                Meldung = MyParent._lang.GetLangVal("frmEinstellungen", "ToMuchScans")
                MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return False
            End If
            ' Makes a single reconnect attempt and gives up if the connection type is still NONE
            ' afterwards.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                MyParent.Connect()
                If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                    MessageBox.Show(MyParent._lang.GetLangVal("frmUVIS", "MessageBox NoPhotometer"), MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Return False
                End If
            End If
            Wartezustand = True
            Application.UseWaitCursor = True
            GroupBox9.Enabled = False
            Dim Wartetext As String = MyParent._lang.GetLangVal("General", "Wartenfenster")
            ' For example, Counter 3 appends a new line with "(3/10)" to the wait text, while -99
            ' or less shows the plain text.
            If Counter > -99 Then
                Wartetext = Wartetext & vbCrLf & "(" & Counter.ToString(CI) & "/10)"
            End If
            MyParent._MNMessage.txtLabel.Text = Wartetext
            ' Puts the caret at the end of the label text.
            MyParent._MNMessage.txtLabel.SelectionStart = MyParent._MNMessage.txtLabel.Text.Length
            MyParent._MNMessage.Text = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
            System.Media.SystemSounds.Asterisk.Play()
            MyParent._MNMessage.Show()
            MyParent._MNMessage.BringToFront()
            MyParent._Perform_Scan = True
            ' When the trigger fails or the abort flag is set, the function returns False and the
            ' Finally block undoes the wait state.
            If Not MyParent.LampenScanAusloesen(Weg, RunMulti, Unterfahren) Then
                Return False
            End If
            If MyParent._Software.Abbrechen Then
                Return False
            End If
            ' The success path restores the UI here, and the Finally block then repeats the same
            ' steps.
            MyParent._MNMessage.Hide()
            Application.UseWaitCursor = False
            GroupBox9.Enabled = True
            ' Set only when the scan completed without an abort.
            MyParent.Delete_Labels = True
            Return True
        Catch ex As Exception
            WriteError("Sub Lampenlinie, Weg =  " & Weg.ToString(CI) & ", RunMulti = " & RunMulti.ToString() & ", Counter = " & Counter.ToString(CI) & ", Unterfahren = " & Unterfahren.ToString(), ex)
            Return False
        Finally
            If Wartezustand Then
                MyParent._MNMessage.Hide()
                Application.UseWaitCursor = False
                GroupBox9.Enabled = True
            End If
        End Try
    End Function

    ''' <summary>
    ''' Result line of a single wavelength check: reference k and the wavelength found for it
    ''' (Reproduzierbarkeit, from the scan), e.g. "Ref. WL 1 (486.0 nm) : 486.0 nm".
    ''' </summary>
    Private Function WLZeile(ByVal k As Integer) As String
        Return "Ref. WL " & (k + 1).ToString(CI) & " (" & Format(Reproduzierbarkeit(k)(0), "###0.0") & " nm) : " & Format(Reproduzierbarkeit(k)(1), "###0.0") & " nm"
    End Function

    ''' <summary>
    ''' Saves whatever OriginalData holds at the time, so its content depends on which Make method
    ''' ran last.
    ''' </summary>
    Private Sub SaveOriginalFile()
        MyParent.SaveOriginal(OriginalData.ToString(), 9)
    End Sub

    ''' <summary>
    ''' Uses Zeile1 to Zeile5 as the caller left them; each field already ending in vbCrLf gets
    ''' another one, and empty fields still produce blank lines.
    ''' </summary>
    Private Sub MakeLamp_Data()
        Try
            ' Clears the buffer so repeated calls never concatenate old reports.
            If OriginalData.Length > 0 Then
                OriginalData.Remove(0, OriginalData.Length)
            End If
            OriginalData.Append(Überschrift2 & vbCrLf)
            If MyParent._Printer.UseGUID Then
                OriginalData.Append("Document ID : " & Guid & vbCrLf)
            End If
            OriginalData.Append(Zeile1 & vbCrLf)
            OriginalData.Append(Zeile2 & vbCrLf)
            OriginalData.Append(Zeile3 & vbCrLf)
            OriginalData.Append(Zeile4 & vbCrLf)
            OriginalData.Append(Zeile5 & vbCrLf)
        Catch ex As Exception
            WriteError("Sub MakeLamp_Data", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Indexes 0 to 2 of refs, Mittelwert, StdAbw, Min and Max are always reported, and index 3
    ''' only when the device is not UV_VIS. Index 0 and 1 of Values and VStdAbw belong to the 525 nm
    ''' and 630 nm absorbance lines.
    ''' </summary>
    Private Sub MakeRepructivity_Data(ByVal refs() As Double, ByVal Mittelwert() As Double, ByVal StdAbw() As Double, ByVal Values() As Double, ByVal VStdAbw() As Double, ByVal Max() As Double, ByVal Min() As Double)
        Dim FormatWL, FormatExt As String
        Dim Prozent(1) As Double
        FormatWL = "###0.0"
        FormatExt = "#0.000"
        Dim ShortExt As String = MyParent._lang.GetLangVal("frmStatistik", "ShortExt")
        Try
            If OriginalData.Length > 0 Then
                OriginalData.Remove(0, OriginalData.Length)
            End If
            OriginalData.Append(Überschrift2 & vbCrLf)
            If MyParent._Printer.UseGUID Then
                OriginalData.Append("Document ID : " & Guid & vbCrLf)
            End If
            ' A zero spread collapses the range, so the line prints "< 0.05 nm" followed by Min
            ' alone instead of the Min-Max range.
            If StdAbw(0) = 0.0R Then
                Zeile1 = "Ref. WL 1 (" & Format(refs(0), FormatWL) & " nm) : Median = " & Format(Mittelwert(0), FormatWL) & " nm, 3xs < 0.05 nm (" & Format(Min(0), FormatWL) & ")" & vbCrLf
            Else
                Zeile1 = "Ref. WL 1 (" & Format(refs(0), FormatWL) & " nm) : Median = " & Format(Mittelwert(0), FormatWL) & " nm, 3xs = " & Format(StdAbw(0), FormatWL) & " nm (" & Format(Min(0), FormatWL) & "-" & Format(Max(0), FormatWL) & ")" & vbCrLf
            End If
            If StdAbw(1) = 0.0R Then
                Zeile2 = "Ref. WL 2 (" & Format(refs(1), FormatWL) & " nm) : Median = " & Format(Mittelwert(1), FormatWL) & " nm, 3xs < 0.05 nm (" & Format(Min(1), FormatWL) & ")" & vbCrLf
            Else
                Zeile2 = "Ref. WL 2 (" & Format(refs(1), FormatWL) & " nm) : Median = " & Format(Mittelwert(1), FormatWL) & " nm, 3xs = " & Format(StdAbw(1), FormatWL) & " nm (" & Format(Min(1), FormatWL) & "-" & Format(Max(1), FormatWL) & ")" & vbCrLf
            End If
            If StdAbw(2) = 0.0R Then
                Zeile3 = "Ref. WL 3 (" & Format(refs(2), FormatWL) & " nm) : Median = " & Format(Mittelwert(2), FormatWL) & " nm, 3xs < 0.05 nm (" & Format(Min(2), FormatWL) & ")" & vbCrLf
            Else
                Zeile3 = "Ref. WL 3 (" & Format(refs(2), FormatWL) & " nm) : Median = " & Format(Mittelwert(2), FormatWL) & " nm, 3xs = " & Format(StdAbw(2), FormatWL) & " nm (" & Format(Min(2), FormatWL) & "-" & Format(Max(2), FormatWL) & ")" & vbCrLf
            End If
            ' Relative spread in percent, rounded to two places; for example VStdAbw 0.003 with
            ' Values 0.5 gives 0.6. This is Double division, so a zero Values entry yields
            ' Infinity or NaN rather than an exception.
            Prozent(0) = Math.Round(100.0R * VStdAbw(0) / Values(0), 2)
            Prozent(1) = Math.Round(100.0R * VStdAbw(1) / Values(1), 2)
            ' UV_VIS devices get three wavelength lines plus the absorbance lines in Zeile4 and
            ' Zeile5. Other devices get four wavelength lines, which moves the absorbance lines to
            ' Zeile5 and Zeile6.
            If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then
                If VStdAbw(0) = 0.0R Then
                    Zeile4 = ShortExt & " (525 nm) : Median = " & Format(Values(0), FormatExt) & ", 3xs < 0.001 " & vbCrLf
                Else
                    Zeile4 = ShortExt & " (525 nm) : Median = " & Format(Values(0), FormatExt) & ", 3xs = " & Format(VStdAbw(0), FormatExt) & " (" & Prozent(0).ToString(CI) & " %)" & vbCrLf
                End If
                If VStdAbw(1) = 0.0R Then
                    Zeile5 = ShortExt & " (630 nm) : Median = " & Format(Values(1), FormatExt) & ", 3xs < 0.001 " & vbCrLf
                Else
                    Zeile5 = ShortExt & " (630 nm) : Median = " & Format(Values(1), FormatExt) & ", 3xs = " & Format(VStdAbw(1), FormatExt) & " (" & Prozent(1).ToString(CI) & " %)" & vbCrLf
                End If
            Else
                If StdAbw(3) = 0.0R Then
                    Zeile4 = "Ref. WL 4 (" & Format(refs(3), FormatWL) & " nm) : Median = " & Format(Mittelwert(3), FormatWL) & " nm, 3xs < 0.05 nm (" & Format(Min(3), FormatWL) & ")" & vbCrLf
                Else
                    Zeile4 = "Ref. WL 4 (" & Format(refs(3), FormatWL) & " nm) : Median = " & Format(Mittelwert(3), FormatWL) & " nm, 3xs = " & Format(StdAbw(3), FormatWL) & " nm (" & Format(Min(3), FormatWL) & "-" & Format(Max(3), FormatWL) & ")" & vbCrLf
                End If
                If VStdAbw(0) = 0.0R Then
                    Zeile5 = ShortExt & " (525 nm) : Median = " & Format(Values(0), FormatExt) & ", 3xs < 0.001 " & vbCrLf
                Else
                    Zeile5 = ShortExt & " (525 nm) : Median = " & Format(Values(0), FormatExt) & ", 3xs = " & Format(VStdAbw(0), FormatExt) & " (" & Prozent(0).ToString(CI) & " %)" & vbCrLf
                End If
                If VStdAbw(1) = 0.0R Then
                    Zeile6 = ShortExt & " (630 nm) : Median = " & Format(Values(1), FormatExt) & ", 3xs < 0.001 " & vbCrLf
                Else
                    Zeile6 = ShortExt & " (630 nm) : Median = " & Format(Values(1), FormatExt) & ", 3xs = " & Format(VStdAbw(1), FormatExt) & " (" & Prozent(1).ToString(CI) & " %)" & vbCrLf
                End If
            End If
            OriginalData.Append(Zeile1 & vbCrLf)
            OriginalData.Append(Zeile2 & vbCrLf)
            OriginalData.Append(Zeile3 & vbCrLf)
            OriginalData.Append(Zeile4 & vbCrLf)
            OriginalData.Append(Zeile5 & vbCrLf)
            ' The UV_VIS branch does not assign Zeile6, so in that case this check sees whatever
            ' value the field already held.
            If Zeile6.Length > 0 Then
                OriginalData.Append(Zeile6 & vbCrLf)
            End If
        Catch ex As Exception
            WriteError("Sub MakeRepructivity_Data", ex)
        Finally
            ' Prozent is released in Finally, so this also happens when formatting throws.
            Erase Prozent
            Prozent = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites only Zeile3 from the given statistics and appends Zeile1, Zeile2, Zeile4 and Zeile5
    ''' as the caller set them. The numbers are written with CI and no fixed format, unlike the
    ''' array overload.
    ''' </summary>
    Private Sub MakeRepructivity_Data(ByVal Mittelwert As Double, ByVal StdAbw As Double, ByVal Max As Double, ByVal Min As Double)
        Try
            If OriginalData.Length > 0 Then
                OriginalData.Remove(0, OriginalData.Length)
            End If
            OriginalData.Append(Überschrift2 & vbCrLf)
            If MyParent._Printer.UseGUID Then
                OriginalData.Append("Document ID : " & Guid & vbCrLf)
            End If
            ' Unlike the array overload, a zero spread is reported as "< 0.1 nm" and the Min-Max
            ' range is still printed.
            If StdAbw = 0.0R Then
                Zeile3 = "Median = " & Mittelwert.ToString(CI) & " nm, 3xs < 0.1 nm (" & Min.ToString(CI) & "-" & Max.ToString(CI) & ")" & vbCrLf
            Else
                Zeile3 = "Median = " & Mittelwert.ToString(CI) & " nm, 3xs = " & StdAbw.ToString(CI) & " nm (" & Min.ToString(CI) & "-" & Max.ToString(CI) & ")" & vbCrLf
            End If
            OriginalData.Append(Zeile1 & vbCrLf)
            OriginalData.Append(Zeile2 & vbCrLf)
            OriginalData.Append(Zeile3 & vbCrLf)
            OriginalData.Append(Zeile4 & vbCrLf)
            OriginalData.Append(Zeile5 & vbCrLf)
        Catch ex As Exception
            WriteError("Sub MakeRepructivity_Data, Mittelwert = " & Mittelwert.ToString(CI) & ", StdAbw = " & StdAbw.ToString(CI) & ", Max = " & Max.ToString(CI) & ", Min = " & Min.ToString(CI), ex)
        End Try
    End Sub
End Class
