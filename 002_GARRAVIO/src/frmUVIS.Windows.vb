Partial Friend Class frmUVIS
    Inherits System.Windows.Forms.Form

#Region " *** Fenster öffnen *** "

    ''' <summary>
    ''' Opens the window of the code, or brings it to the front when the one kept in Fenster is
    ''' still open (the way of frmProbenwechsler.OpenFormFarbe). AlsKindfenster True shows it as
    ''' child window at the top left corner of the main window, False as dialog in the middle of
    ''' the screen. Fensterindex is the index of the open window in MdiChildren when the caller
    ''' knows it; -99 lets it be looked up by FensterName.
    ''' Codes: 0 Einstellungen, 1 Kennlinien (device test), 2 LOG, 3 Statistik (method
    ''' creation), 4 Standard (standard methods, result window mode 2), 5 Standard (special
    ''' methods, result window mode 11), 6 method database, 7 scan methods, 8 export of the
    ''' customer methods, 9 import of the customer methods, 10 Bioanalytik, 11 BioScan,
    ''' 12 WeinScan, 13 Farbe (result window mode 5), 14 Bier (mode 8), 15 Enzyme,
    ''' 16 Anisidin (mode 13), 17 Cola_Faktor (mode 14), 18 Cola_Messen (mode 14), 19 MultiWL
    ''' (mode 4), 20 BatchList, 21 ScanEinstellungen, 22 Probenwechsler (mode 12), 23 GUID,
    ''' 24 Info, 27 DBLIMS, 31 Company, 33 Hash, 34 Adressverwaltung, 42 FP100.
    ''' A window that writes into the result window gets a new one, locked until the window
    ''' closes; while another result window is open it is not opened.
    ''' </summary>
    Friend Sub OpenWindow(Of T As Form)(ByVal AlsKindfenster As Boolean, ByVal FensterName As String, ByVal Code As Integer,
                                        ByVal Fensterindex As Integer, ByRef Fenster As T)
        Dim Neu As Form = Nothing
        Try
            Application.UseWaitCursor = True

            If Fensterindex = -99 Then Fensterindex = CheckOpenWindow(FensterName)

            ' An open window is reused; a disposed one is dropped and made anew.
            If Fensterindex > -99 Then
                If Fenster IsNot Nothing Then
                    If Not Fenster.IsDisposed Then
                        Fenster.Show()
                        Fenster.BringToFront()
                        Application.UseWaitCursor = False
                        Exit Sub
                    Else
                        Fenster = Nothing
                    End If
                End If
            End If

            Select Case Code
                Case 0
                    Dim f As New frmEinstellungen
                    f.SetMyParent = Me
                    Neu = f
                Case 1
                    Dim f As New frmKennlinien
                    f.SetMyParent = Me
                    Neu = f
                Case 2
                    Dim f As New frmLOG
                    f.SetMyParent = Me
                    f.E_Mail = Email
                    Neu = f
                Case 3
                    Dim f As New frmStatistik
                    f.SetMyParent = Me
                    Neu = f
                Case 4, 5
                    ' Standard and special methods are measured in the same window; the mode of
                    ' the result window tells them apart.
                    If Code = 4 Then
                        If Not NeuesOnlineFenster(2) Then Exit Sub
                    Else
                        If Not NeuesOnlineFenster(11) Then Exit Sub
                    End If
                    Dim f As New frmStandard
                    f.SetMyParent = Me
                    Neu = f
                Case 6, 7, 8, 9
                    ' -99 method database, 0 export and 1 import of the customer methods. The
                    ' mode is read when the window is made, so it is set only for a new one.
                    Select Case Code
                        Case 8 : _Is_Customer_Mode = 0
                        Case 9 : _Is_Customer_Mode = 1
                        Case Else : _Is_Customer_Mode = -99
                    End Select
                    Dim f As New frmMethodCenter(Code = 7)
                    f.SetMyParent = Me
                    Neu = f
                Case 10
                    Dim f As New frmBioanalytik
                    f.SetMyParent = Me
                    Neu = f
                Case 11
                    Dim f As New frmBioScan
                    f.SetMyParent = Me
                    Neu = f
                Case 12
                    Dim f As New frmWeinscan
                    f.SetMyParent = Me
                    Neu = f
                Case 13
                    If Not NeuesOnlineFenster(5) Then Exit Sub
                    ' frmFarbe and frmBier give mnBier back when they close.
                    mnBier.Enabled = False
                    Dim f As New frmFarbe
                    f.SetMyParent = Me
                    f.Online_Fenster = OnlineFenster
                    Neu = f
                Case 14
                    If Not NeuesOnlineFenster(8) Then Exit Sub
                    mnBier.Enabled = False
                    Dim f As New frmBier
                    f.SetMyParent = Me
                    f.Online_Fenster = OnlineFenster
                    Neu = f
                Case 15
                    Dim f As New frmEnzyme
                    f.SetMyParent = Me
                    Neu = f
                Case 16
                    If Not NeuesOnlineFenster(13) Then Exit Sub
                    Dim f As New frmAnisidin
                    f.SetMyParent = Me
                    f.Online_Fenster = OnlineFenster
                    Neu = f
                Case 17
                    If Not NeuesOnlineFenster(14) Then Exit Sub
                    Dim f As New frmCola_Faktor
                    f.SetMyParent = Me
                    f.Online_Fenster = OnlineFenster
                    Neu = f
                Case 18
                    If Not NeuesOnlineFenster(14) Then Exit Sub
                    Dim f As New frmCola_Messen
                    f.SetMyParent = Me
                    f.Online_Fenster = OnlineFenster
                    Neu = f
                Case 19
                    If Not NeuesOnlineFenster(4) Then Exit Sub
                    Dim f As New frmMultiWL
                    f.SetMyParent = Me
                    f.Online_Fenster = OnlineFenster
                    Neu = f
                Case 20
                    Dim f As New frmBatchList
                    f.SetMyParent = Me
                    Neu = f
                Case 21
                    Dim f As New frmScanEinstellungen
                    f.SetMyParent = Me
                    Neu = f
                Case 22
                    If Not NeuesOnlineFenster(12) Then Exit Sub
                    Dim f As New frmProbenwechsler
                    f.SetMyParent = Me
                    f.Online_Fenster = OnlineFenster
                    Neu = f
                Case 23
                    Dim f As New frmGUID
                    f.SetMyParent = Me
                    Neu = f
                Case 24
                    Dim f As New frmInfo
                    f.SetMyParent = Me
                    Neu = f
                Case 27
                    Dim f As New frmDBLIMS
                    f.SetMyParent = Me
                    Neu = f
                Case 31
                    Dim f As New frmCompany
                    f.SetMyParent = Me
                    Neu = f
                Case 33
                    Dim f As New frmHash
                    f.SetMyParent = Me
                    Neu = f
                Case 34
                    Dim f As New frmAdressverwaltung
                    f.SetMyParent = Me
                    Neu = f
                Case 42
                    Dim f As New frmFP100
                    f.SetMyParent = Me
                    Neu = f
                Case Else
                    WriteError("Sub OpenWindow: unknown code " & Code.ToString(CI) & " for " & FensterName)
                    Exit Sub
            End Select

            Fenster = DirectCast(CObj(Neu), T)

            If AlsKindfenster Then
                Neu.MdiParent = Me
                Neu.StartPosition = FormStartPosition.Manual
                Neu.Location = New Point(0, 0)
                Neu.Show()
                CheckFormFonts(Neu.Controls, Neu.Text)
                Neu.BringToFront()
            Else
                Neu.StartPosition = FormStartPosition.CenterScreen
                CheckFormFonts(Neu.Controls, Neu.Text)
                Application.UseWaitCursor = False
                Neu.ShowDialog()
            End If

        Catch ex As Exception
            WriteError("Sub OpenWindow, FensterName = " & FensterName & ", Code = " & Code.ToString(CI), ex)
        Finally
            Application.UseWaitCursor = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens a new result window in the given mode (frmOnline.Is_Online) for a measuring window
    ''' and locks it, so that it stays open while the measuring window writes into it; the
    ''' measuring window unlocks it when it closes. False, with a message, while another result
    ''' window is open.
    ''' </summary>
    Private Function NeuesOnlineFenster(ByVal Modus As Integer) As Boolean
        Try
            If CheckOpenWindow("frmOnline") > -99 Then
                System.Media.SystemSounds.Hand.Play()
                Application.UseWaitCursor = False
                MessageBox.Show(_lang.GetLangVal("frmUVIS", "OnlineIsOpen"), _lang.GetLangVal("General", "MessageBox Hinweis"),
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            MakeNewOnlineWindow(Modus, False, False, String.Empty, String.Empty, String.Empty)
            If Online_Window_Is_Nothing Then Return False

            OnlineFenster.Is_Locked = True
            Return True
        Catch ex As Exception
            WriteError("Function NeuesOnlineFenster, Modus = " & Modus.ToString(CI), ex)
        End Try
        Return False
    End Function

#End Region

End Class
