' The form keeps the measurement settings that its opener passes in and supplies spectral tables
' to the colour calculations. Setting SetMyParent creates fresh datasets that use the culture CI
' and a clsColor calculator tied to the same parent, and it takes the batch list and the test flag
' from that parent. Get_Light and Get_XYZ fill shared arrays from rows of dtSF and dtGrad and
' return those arrays, so each call overwrites what the previous call returned. On closing,
' unsaved rows in the online window trigger a yes/no prompt, and the online window is unlocked,
' then closed once its grid is empty.
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Management
Imports System.Globalization

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

    Public WithEvents cmdWeiter As System.Windows.Forms.Button
    Public WithEvents cmdOpenOffice As System.Windows.Forms.Button
    Public WithEvents cmdExcel As System.Windows.Forms.Button
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents lstFavoriten As System.Windows.Forms.ComboBox
    Public WithEvents cmdDeleteFromList As System.Windows.Forms.Button
    Public WithEvents cmdAddToList As System.Windows.Forms.Button
    Public WithEvents lstDDE As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents cmdSpektrum As System.Windows.Forms.Button
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents cmdCreateRef As System.Windows.Forms.Button
    Public WithEvents cmdLIS As System.Windows.Forms.Button
    Public WithEvents cmdDisableFavorite As System.Windows.Forms.Button
    Public WithEvents lblCal2 As System.Windows.Forms.Label
    Public WithEvents lblKüvettenmaterial As System.Windows.Forms.Label
    Public WithEvents cmdSaveScan As System.Windows.Forms.Button
    Public WithEvents cmdOpenScan As System.Windows.Forms.Button

    'SF-Datei mit Rohwerten

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            ' Each assignment replaces all four datasets, so any data loaded into the earlier ones
            ' is dropped. They are all given Locale CI so that every dataset formats and compares
            ' values under the same culture.
            MyParent = Value
            ds = New DataSet
            ds.Locale = CI
            dsFL11 = New DataSet
            dsFL11.Locale = CI
            dsDevObs = New DataSet
            dsDevObs.Locale = CI
            dsRef = New DataSet
            dsRef.Locale = CI
            Farbrechner = New clsColor
            ' The calculator is linked to the same parent as this form, so both read the same
            ' parent state.
            Farbrechner.SetMyParent = MyParent
            ListDS = MyParent.Batch_List
            ' Only the first table of the parent's batch list is used, and indexing Tables(0)
            ' throws if the batch list holds no table.
            ListTable = ListDS.Tables(0)
            Test_Version = MyParent._Software.TestVersion
        End Set
    End Property


    'Array mit aktueller Strahlungsverteilung (F-Funktion) (X)
    'Ausgabe-Spektrum (neu bei jedem get)
    Private DevObserver()() As Double
    'Array mit abweichenden normbeobachter-Tabellen
    '------------------------

    Friend WriteOnly Property Autosampler_Standard() As frmUVIS.StandardMeasurement
        Set(ByVal Value As frmUVIS.StandardMeasurement)
            StandardMeasurement = Value
        End Set
    End Property

    Friend WriteOnly Property Set_First_Cuvette() As String
        Set(ByVal Value As String)
            ' The cuvette text is kept, and its index is also computed at once into
            ' KuevettenIndex.
            FirstCuvette = Value
            KuevettenIndex = GetKuevettenIndex((Value))
        End Set
    End Property

    Friend ReadOnly Property Get_First_Cuvette() As Integer
        Get
            ' The index is worked out again from the stored text on every read, not taken from
            ' KuevettenIndex.
            Return GetKuevettenIndex(FirstCuvette)
        End Get
    End Property



    Friend WriteOnly Property Set_Scan() As String()
        Set(ByVal Value() As String)
            ' The array reference is stored without a copy, so later changes the caller makes to
            ' its elements show up here.
            Scan = Value
        End Set
    End Property

    Friend WriteOnly Property Online_Fenster() As frmOnline
        Set(ByVal value As frmOnline)
            OnlineFenster = value
        End Set
    End Property

    Friend ReadOnly Property Get_Ref_Field_Names() As String()
        Get
            ' The field's own array is returned, so callers that change its elements change this
            ' form's field names.
            Return RefFieldNames
        End Get
    End Property
    Friend WriteOnly Property Parent_Form() As frmProbenwechsler
        Set(ByVal Value As frmProbenwechsler)
            Opener = Value
        End Set
    End Property

    ''' <summary>
    ''' Because this is the default property, frm(n) selects the illuminant. Cases 0 to 5 read one
    ''' column of rows 0 to MaxRowIndex of dtSF into Strahlung2. For example, Licht = 1 copies
    ''' column SD65 row by row. A value outside 0 to 8 leaves Strahlung2 as the last call left it
    ''' and returns that.
    ''' </summary>
    Default Friend ReadOnly Property Get_Light(ByVal Licht As Integer) As Double()
        ' 0 = SA, 1 SD65, 2 SC, 3 SD50 (Tageslicht), 4 D55, 5 SD75, 6 Equal Energy, 7 Custom Settings, 8 FL
        Get
            Try
                Select Case Licht
                    Case 0
                        For i As Integer = 0 To MaxRowIndex
                            row = dtSF.Rows(i)
                            Strahlung2(i) = CDbl(row.Item("SA"))
                        Next i
                    Case 1
                        For i As Integer = 0 To MaxRowIndex
                            row = dtSF.Rows(i)
                            Strahlung2(i) = CDbl(row.Item("SD65"))
                        Next i
                    Case 2
                        For i As Integer = 0 To MaxRowIndex
                            row = dtSF.Rows(i)
                            Strahlung2(i) = CDbl(row.Item("SC"))
                        Next i
                    Case 3
                        For i As Integer = 0 To MaxRowIndex
                            row = dtSF.Rows(i)
                            Strahlung2(i) = CDbl(row.Item("SD50"))
                        Next i
                    Case 4
                        For i As Integer = 0 To MaxRowIndex
                            row = dtSF.Rows(i)
                            Strahlung2(i) = CDbl(row.Item("SD55"))
                        Next i
                    Case 5
                        For i As Integer = 0 To MaxRowIndex
                            row = dtSF.Rows(i)
                            Strahlung2(i) = CDbl(row.Item("SD75"))
                        Next i
                    Case 6
                        For i As Integer = 0 To MaxRowIndex
                            ' Equal energy needs no table, so every entry is set to the constant
                            ' 100.
                            Strahlung2(i) = 100
                        Next i
                    Case 7
                        For i As Integer = 0 To MaxRowIndex
                            ' CustomS must hold at least MaxRowIndex + 1 values, or the loop fails
                            ' and is caught below.
                            Strahlung2(i) = CustomS(i)
                        Next i
                    Case 8
                        ' This case returns StrahlungFL11 itself and leaves Strahlung2 untouched.
                        Return StrahlungFL11
                End Select


            Catch ex As Exception
                ' After an error the partly filled Strahlung2 is still returned.
                WriteError("Property Get_Light, Licht = " & Licht.ToString(CI), ex)
            End Try
            Return Strahlung2
        End Get
    End Property

    ''' <summary>
    ''' F picks the X, Y or Z column, and Grad2 picks the 2° or the 10° columns of dtGrad. For F
    ''' outside 0 to 2, no branch matches and SpektraleWerte is returned unchanged.
    ''' </summary>
    Friend ReadOnly Property Get_XYZ(ByVal F As Integer, ByVal Grad2 As Boolean, ByVal IsDelta As Boolean) As Double()
        'liefert die spezttralen Werte; Abhängig von Wahl: Normbeobachter, Observer-deviation, Farbart
        ' F = Farbvariable X, Y, Z; Grad2 = True: 2° Farbart; Grad2 = False 10° Farbart
        Get
            Try


                ' With IsDelta, element F of the row's DevObserver entry is added to the table
                ' value. For example, F = 1, Grad2 = True, Y2 = 0.5 and DevObserver(i)(1) = 0.01
                ' give 0.51. DevObserver then needs MaxRowIndex + 1 entries of at least three
                ' values each.
                If IsDelta Then
                    If Grad2 Then
                        For i As Integer = 0 To MaxRowIndex
                            row = dtGrad.Rows(i)
                            If F = 0 Then 'x
                                'Mögliche Abweichung von Standard-normbeobachter
                                SpektraleWerte(i) = CDbl(row.Item("X2")) + DevObserver(i)(0)
                            End If
                            If F = 1 Then 'y
                                'Mögliche Abweichung von Standard-normbeobachter
                                SpektraleWerte(i) = CDbl(row.Item("Y2")) + DevObserver(i)(1)
                            End If
                            If F = 2 Then 'z
                                'Mögliche Abweichung von Standard-normbeobachter
                                SpektraleWerte(i) = CDbl(row.Item("Z2")) + DevObserver(i)(2)
                            End If
                        Next i
                    Else
                        For i As Integer = 0 To MaxRowIndex
                            row = dtGrad.Rows(i)
                            If F = 0 Then 'x
                                'Mögliche Abweichung von Standard-normbeobachter
                                SpektraleWerte(i) = CDbl(row.Item("X10")) + DevObserver(i)(0)
                            End If
                            If F = 1 Then 'y
                                'Mögliche Abweichung von Standard-normbeobachter
                                SpektraleWerte(i) = CDbl(row.Item("Y10")) + DevObserver(i)(1)
                            End If
                            If F = 2 Then 'z
                                'Mögliche Abweichung von Standard-normbeobachter
                                SpektraleWerte(i) = CDbl(row.Item("Z10")) + DevObserver(i)(2)
                            End If
                        Next i
                    End If
                Else
                    ' Without IsDelta the standard table values are copied unchanged.
                    If Grad2 Then
                        For i As Integer = 0 To MaxRowIndex
                            row = dtGrad.Rows(i)
                            If F = 0 Then 'x
                                SpektraleWerte(i) = CDbl(row.Item("X2"))
                            End If
                            If F = 1 Then 'y
                                SpektraleWerte(i) = CDbl(row.Item("Y2"))
                            End If
                            If F = 2 Then 'z
                                SpektraleWerte(i) = CDbl(row.Item("Z2"))
                            End If
                        Next i
                    Else
                        For i As Integer = 0 To MaxRowIndex
                            row = dtGrad.Rows(i)
                            If F = 0 Then 'x
                                SpektraleWerte(i) = CDbl(row.Item("X10"))
                            End If
                            If F = 1 Then 'y
                                SpektraleWerte(i) = CDbl(row.Item("Y10"))
                            End If
                            If F = 2 Then 'z
                                SpektraleWerte(i) = CDbl(row.Item("Z10"))
                            End If
                        Next i
                    End If


                End If


            Catch ex As Exception
                WriteError("Property Get_XYZ, F = " & F.ToString(CI) & ", Grad2 = " & Grad2.ToString(CI) & ", IsDelta = " & IsDelta.ToString(CI), ex)
            End Try
            ' Every call returns the same SpektraleWerte array, so a caller that fetches X and
            ' then Y must copy X first, or Y overwrites it.
            Return SpektraleWerte

        End Get

    End Property

    Friend ReadOnly Property Is_Calculated() As Boolean
        Get
            Return IsCalculated
        End Get

    End Property

    ''' <summary>
    ''' Closing is blocked only when the data is unsaved, the online window still exists and the
    ''' user answers No.
    ''' </summary>
    Private Sub frmFarbe_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not Me.IsDisposed Then
                'ist das neue Formular geschlossen worden, so gibt es ein OnlineFenster
                'und eine Meldung ausgeben, wenn Array noch nicht gelöscht

                Dim Antwort As Integer


                Dim frmText As String = String.Empty 'Meldung "Daten ... enthalten. Diese durch versehentliches Aufzeichnen ..."
                Antwort = 0 'Rückgabe - Messagebox
                ' Once IsSaved is True, the prompt is skipped and only the cleanup below runs.
                If IsSaved = False Then 'noch nicht abgespeichert?
                    If Not OnlineFenster Is Nothing Then
                        If Not OnlineFenster.IsDisposed Then
                            ' Rows in the online grid mean data that would be lost, so the user is
                            ' asked before closing.
                            If OnlineFenster.Grid1.Rows.Count > 0 Then
                                frmText = MyParent._lang.GetLangVal("frmOnline", "TableNotSaved")
                                Antwort = MessageBox.Show(frmText, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo)

                                ' Setting e.Cancel keeps this form open, and leaving here also
                                ' skips the unlocking below.
                                If Antwort = DialogResult.No Then e.Cancel = True : Exit Sub
                            Else
                                ' An empty grid needs no prompt; the window is unlocked first and
                                ' then closed.
                                OnlineFenster.Is_Locked = False
                                OnlineFenster.Close()
                            End If
                        End If
                    End If
                End If


                'Antwort ist JA bzw. Grid schon leer

                If Not OnlineFenster Is Nothing Then
                    If Not OnlineFenster.IsDisposed Then
                        OnlineFenster.Is_Locked = False 'sicherheitshalber auf False setzen
                        If OnlineFenster.Grid1.Rows.Count < 1 Then OnlineFenster.Close()
                    End If
                End If

            End If


        Catch ex As Exception
            ' Errors are only logged, and the form then goes on closing.
            WriteError("Sub frmFarbe_FormClosing", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Dispose(True) releases the form's resources, and SuppressFinalize stops the finalizer from
    ''' running again afterwards. Any exception from either call is swallowed without logging.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)

        Catch ex As Exception

        End Try
    End Sub

End Class
