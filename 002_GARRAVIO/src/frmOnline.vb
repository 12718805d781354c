''' <summary>
''' Shows photometer measurements in a grid and moves them onward. The Is_Online setter picks a mode
''' that does one of three things: it reads the instrument memory and parses it through
''' SeperateMemory (RunOffline), it takes rows pushed in one at a time while online (Line and
''' Set_Test_Table), or it filters the stored database (modes 15 and 16). The tick in column 13
''' marks rows for export: GetSelectedRows counts them, the file exports compare that count with the
''' rows written, and the LIMS paths untick each row they send, either in one loop (GetLimsRow) or
''' one row per Uhr tick (GetLimsRow2). SetDatagridColor marks each row against its target range and
''' then hands the table to the database through CheckQuaririaData. A complete export of memory data
''' leads to TryDelete or DeleteMemory, which can clear the instrument memory, and FormBeenden
''' writes a raw copy of the grid before the form closes.
''' </summary>
Friend Class frmOnline
#Region "declares"

    ''' <summary>
    ''' Timer for the row-by-row LIMS export. SetUhr creates it, each tick runs Uhr_Elapsed, and
    ''' CleanUp closes and disposes it.
    ''' </summary>
    Private WithEvents Uhr As System.Timers.Timer
    Private MyParent As frmUVIS
    ''' <summary>
    ''' Invariant culture, used for every number-to-text conversion and as the locale of the
    ''' alternative-name tables, so that the output does not change with the user's regional
    ''' settings.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo

    ''' <summary>
    ''' ds is loaded by DefineTable, or replaced by the stored database in modes 15 and 16. dt is
    ''' the first table bound at load; online rows, the LIMS export and database storage all work on
    ''' it.
    ''' </summary>
    Private ds As DataSet
    Private dt As DataTable
    ''' <summary>
    ''' Dialog for the LIMS additional fields. It is created again for each row that needs such
    ''' fields.
    ''' </summary>
    Private AddFenster As frmAddFenster
    ''' <summary>
    ''' Current row of the bulk LIMS loop in cmdLIS_Click. GetLimsRow reads it, so it must be set
    ''' before that call.
    ''' </summary>
    Private myReihe As DataRow
    Private MyParentForm As frmFarbe
    ''' <summary>
    ''' Raw memory or online text that SeperateMemory hands to clsMemorySeparator.
    ''' </summary>
    Private Messung As String
    ''' <summary>
    ''' Mode number set through Is_Online. 0 reads memory offline, 1 is online, 10 imports from the
    ''' stick, and 15 and 16 are database views; the other numbers only pick the title.
    ''' cmdAbbrechen_Click can switch mode 1 to 12.
    ''' </summary>
    Private OnlineMessung As Integer
    ''' <summary>
    ''' True when the data comes from a saved original or from the database. SeperateMemory then
    ''' uses Seperate_Original, and no path offers to delete memory, because each checks this flag.
    ''' </summary>
    Private OriginalMessung As Boolean
    ''' <summary>
    ''' True when an original file was opened. RunOffline then parses OriginalDaten instead of
    ''' reading the instrument, and FormBeenden writes no new original copy.
    ''' </summary>
    Private OriginalFile As Boolean
    ''' <summary>
    ''' Set once an export has written as many rows as are ticked. cmdDelete_Click requires it, and
    ''' FormBeenden asks before closing a filled table without it.
    ''' </summary>
    Private TableIsSaved As Boolean
    ''' <summary>
    ''' Set from outside through Table_Is_Filled. Load clears it, and FormBeenden asks about unsaved
    ''' data only while it is True.
    ''' </summary>
    Private TableIsFilled As Boolean
    ''' <summary>
    ''' Makes sure FormBeenden writes the original copy at most once, even when closing is cancelled
    ''' and tried again.
    ''' </summary>
    Private OriginalIsSaved As Boolean

    ''' <summary>
    ''' One LIMS record of 28 fields (indices 0 to 27). GetLimsRow or GetLimsRow2 fills it again for
    ''' each row before it goes to the LIMS writer.
    ''' </summary>
    Private LimsZeile() As String
    Private LimsHeaderZeile() As String
    Private OriginalDaten As String
    ''' <summary>
    ''' With ElternTitel it keeps the form open while a parent window named in the title still needs
    ''' it; see frmOnline_FormClosing.
    ''' </summary>
    Private IsLocked As Boolean
    ''' <summary>
    ''' State of the select-all toggle on the column 13 header. New sets it to True, so the first
    ''' double-click unticks every row and the second ticks them all again.
    ''' </summary>
    Private IsSelectAll As Boolean
    ''' <summary>
    ''' Title text without the row counter. Line and Set_Test_Table add the current count to it.
    ''' </summary>
    Private MeText As String
    Private ElternTitel As String
    ''' <summary>
    ''' Set while code changes the sort check boxes, so that their CheckedChanged handlers ignore
    ''' changes the code made itself.
    ''' </summary>
    Private IsSystem As Boolean
    Private IsFromStick As Boolean
    ''' <summary>
    ''' Date pattern for the LIKE filter of mode 16 and for the date line of the daily report.
    ''' </summary>
    Private SuchDatum As String
    Private MethodenFilePath As String
    Private MethodenFilePath2 As String
    ''' <summary>
    ''' Column names from the database manager, used by index (10 is the user column, 3 and 21
    ''' appear in the mode 16 filter) to reach cells and filters by name instead of by position.
    ''' </summary>
    Private XMLnames() As String
    ''' <summary>
    ''' Alternative LIMS test names. They are read from XML only on first use, in cmdLIS_Click or
    ''' GetLimsRow2, and filtered by TESTNO.
    ''' </summary>
    Private dsAltNames As DataSet
    Private dtAltNames As DataTable
    Private dvAltNames As DataView
    Private ds_MethodenFile As DataSet
    ''' <summary>
    ''' Alternative sample places, read on first use in cmdLIS_Click, with a view that skips deleted
    ''' entries.
    ''' </summary>
    Private dsAltPlaces As DataSet
    Private dtAltPlaces As DataTable
    Private dvAltPlaces As DataView
    ''' <summary>
    ''' View the grid is bound to in every mode except online mode; it carries the row filter of
    ''' modes 15 and 16.
    ''' </summary>
    Private dvTag As DataView
    ''' <summary>
    ''' Target ranges from the decrypted method file. MakeDailyReport fills them and Get_Sollwert
    ''' filters them by test.
    ''' </summary>
    Private dt_MN_Teste As DataTable
    Private dv_MN_Teste As DataView
    ''' <summary>
    ''' False until the form is first shown. It keeps the check-box and list handlers from acting on
    ''' values set during Load.
    ''' </summary>
    Private IsActivated As Boolean
    ''' <summary>
    ''' Path of the working copy of the RALLAVIK workbook in the export folder. It is set only when
    ''' the template exists.
    ''' </summary>
    Private RALLAVIK_Path As String
    ''' <summary>
    ''' True when the RALLAVIK template was found. cmdExcel_Click then offers the RALLAVIK export.
    ''' </summary>
    Private IsSpecialSheet As Boolean
    ''' <summary>
    ''' Tells CopyGridToRallavik whether it writes into a workbook just copied from the template.
    ''' </summary>
    Private IsNewRallavik As Boolean
#End Region

#Region "delegates"
    ''' <summary>
    ''' Signature of RefreshDatagrid, so that Check_Invoke can marshal the refresh onto the form's
    ''' thread. The integer argument is not read.
    ''' </summary>
    Private Delegate Sub dlgRefreshDatagrid(ByVal I As Integer)
#End Region

#Region "structures"
    ''' <summary>
    ''' Target range of one test from the method file: von and bis bound the range, Stellen holds
    ''' the decimals and Einheit the unit. Get_Sollwert sets the numbers to -99 when the test is
    ''' missing.
    ''' </summary>
    Private Structure Sollwert1
        Public von As Double
        Public bis As Double
        Public Einheit As String
        Public Stellen As Integer
    End Structure
#End Region

#Region "form properties"

#Region "getter/setter for forms private variables"
    ''' <summary>
    ''' Setting the parent also loads XMLnames. It must therefore be set before Load and before
    ''' Is_Online, whose mode 15 and 16 filters are built from those names.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            XMLnames = MyParent._Quariria_DB_Manager.Get_XML_Names
        End Set
    End Property
    Friend WriteOnly Property Table_Is_Filled() As Boolean
        Set(ByVal value As Boolean)
            TableIsFilled = value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before Is_Online is set to 16, because that mode's filter embeds this text.
    ''' </summary>
    Friend WriteOnly Property Get_Search_Date() As String
        Set(ByVal value As String)
            SuchDatum = value
        End Set
    End Property
    ''' <summary>
    ''' Passed on to clsMemorySeparator, but only for memory parsing; original parsing always passes
    ''' False.
    ''' </summary>
    Friend WriteOnly Property Is_From_Stick() As Boolean
        Set(ByVal value As Boolean)
            IsFromStick = value
        End Set
    End Property

    Friend WriteOnly Property Is_Locked() As Boolean
        Set(ByVal value As Boolean)
            IsLocked = value
        End Set
    End Property
    Friend WriteOnly Property Parent_Title() As String
        Set(ByVal value As String)
            ElternTitel = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the mode runs the whole start-up of the view. It hides the cancel button, stops the
    ''' parent's COM timer, binds the loaded table without a filter and then applies the mode. The
    ''' getter only returns the mode number.
    ''' </summary>
    Friend Property Is_Online() As Integer
        Get
            Return OnlineMessung
        End Get
        Set(ByVal value As Integer)
            OnlineMessung = value

            Dim DSFilter As String

            Try
                ' The additional-field dialog is prepared hidden only when the LIMS configuration
                ' defines extra fields.
                If MyParent._LIMS.AdditionalFieldsCount > 0 Then
                    AddFenster = New frmAddFenster
                    AddFenster.SetMyParent = MyParent
                    AddFenster.Hide()
                End If
                cmdAbbrechen.Enabled = False
                cmdAbbrechen.Visible = False
                MyParent._Com1.Timer_On = False

                DSFilter = String.Empty

                ' The first call binds the table from DefineTable without a filter. In online mode
                ' it returns at once, because there the rows arrive one by one.
                SetDataset(DSFilter)

                ' The title is set after the first SetDataset call, so the row count that call
                ' appended is lost. Only modes 15 and 16 show a count, from their second call.
                Select Case OnlineMessung
                    Case 0
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - OFFLINE"
                        ' Mode 0 reads the instrument memory immediately.
                        RunOffline()
                    Case 1
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - ONLINE"
                        cmdAbbrechen.Enabled = True
                        cmdAbbrechen.Visible = True
                        ' Online mode turns the parent's COM timer back on and starts the LIMS
                        ' timer, so that new measurements can go out at each tick.
                        MyParent._Com1.Timer_On = True
                        SetUhr()

                    Case 2
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent.mnStandard.Text
                    Case 3
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent.mnBio.Text
                    Case 4
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent.mnMulti.Text
                    Case 5
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent.mnFarbe.Text
                    Case 6
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent.mnKinetik2.Text
                    Case 7
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent.mnEnzyme.Text
                    Case 8
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent.mnBier.Text
                    Case 9
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & "Device Test"
                    Case 10
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & "IMPORT STICK"
                        ' In mode 10 RunOffline only closes the parent's waiting window, because
                        ' it reads memory only in mode 0.
                        RunOffline()
                    Case 11
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent.mnSonder.Text
                    Case 12
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & "Autosampler AS 53"
                    Case 13
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & "Anisidin"
                    Case 14
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & "Phosphat"

                    Case 15
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent._lang.GetLangVal("frmOnline", "GroupBox5")
                        OriginalMessung = True
                        ' Modes 15 and 16 replace ds with the stored database and bind it again
                        ' with a filter that keeps only rows whose XMLnames(21) column is False.
                        ds = MyParent._Quariria_DB_Manager.Get_Quariria_Dataset
                        DSFilter = "[" & XMLnames(21) & "] = False"
                        SetDataset(DSFilter)

                    Case 16
                        Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - " & MyParent._lang.GetLangVal("frmUVIS", "Tagesbericht")
                        OriginalMessung = True
                        ds = MyParent._Quariria_DB_Manager.Get_Quariria_Dataset
                        ' Mode 16 also keeps only rows whose XMLnames(3) column matches SuchDatum
                        ' under the DataView LIKE rules.
                        DSFilter = "[" & XMLnames(3) & "] LIKE '" & SuchDatum & "' AND [" & XMLnames(21) & "] = False"
                        SetDataset(DSFilter)

                End Select

                If MyParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.nothing Then
                    cmdLIS.Enabled = False
                Else
                    cmdLIS.Enabled = True
                End If

                ' Stored so that later row-count updates keep the mode title.
                MeText = Me.Text

            Catch ex As Exception
                WriteError("Property Line, value = " & value.ToString(CI), ex)
            End Try
            ' Runs after the Try, so the grid is redrawn even when the set-up failed and was only
            ' logged.
            Me.Grid1.Refresh()

        End Set
    End Property

    ''' <summary>
    ''' An opened original is never offered for deletion from the instrument, so the delete button
    ''' is disabled here and again when the form is shown.
    ''' </summary>
    Friend WriteOnly Property Is_Original() As Boolean
        Set(ByVal value As Boolean)
            OriginalFile = value
            cmdDelete.Enabled = False
        End Set
    End Property
    ''' <summary>
    ''' Entry point for online data. It is ignored outside mode 1, and only text that contains a
    ''' semicolon is parsed; '?' fields become 'NN', so '3;?;7' turns into '3;NN;7'. The row counter
    ''' in the title is updated even when the text was skipped.
    ''' </summary>
    Friend WriteOnly Property Line() As String
        Set(ByVal value As String)
            Try
                If OnlineMessung <> 1 Then Exit Property
                If value <> String.Empty And value.IndexOf(";", StringComparison.Ordinal) > -1 Then
                    value = value.Replace(";?;", ";NN;")
                    Messung = value
                    SeperateMemory(False)
                    SetDatagridColor()
                End If
                MeText = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - ONLINE"
                MeText = MeText & " ,  " & MyParent._lang.GetLangVal("frmOnline", "Zeile") & " : "
                Me.Text = MeText & dt.Rows.Count.ToString(CI)
                Exit Property
            Catch ex As Exception
                WriteError("Property Line, value = " & value, ex)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Prepares parsing of saved original data. The text is kept, the original flag is set and the
    ''' mode is forced to offline 0. RunOffline takes this text instead of the instrument memory
    ''' only when Is_Original has also set OriginalFile.
    ''' </summary>
    Friend WriteOnly Property Set_Original_Data() As String
        Set(ByVal value As String)
            OriginalDaten = value
            cmdDelete.Enabled = False
            OriginalMessung = True
            OnlineMessung = 0
        End Set
    End Property

    ''' <summary>
    ''' Mirrors this form's LIS button rule on the colour form, so that both follow the same LIMS
    ''' type.
    ''' </summary>
    Friend WriteOnly Property SetParentForm() As frmFarbe
        Set(ByVal value As frmFarbe)
            MyParentForm = value
            If MyParentForm IsNot Nothing Then
                If MyParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.nothing Then
                    MyParentForm.cmdLIS.Enabled = False
                Else
                    MyParentForm.cmdLIS.Enabled = True
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Parses the given text right away, with the original and stick flags that are set at that
    ''' moment.
    ''' </summary>
    Friend WriteOnly Property Seperate_Memory() As String
        Set(ByVal value As String)
            Messung = value
            SeperateMemory(False)
        End Set
    End Property

#End Region

#End Region

#Region "Form Load"

#Region "private procedures"
    ''' <summary>
    ''' Releases everything the form built: the LIMS writer created in Load, the additional-field
    ''' dialog, the tables and views, and the timer. It then clears all flags and strings. An
    ''' exception is only logged, and the lines after the Try still run.
    ''' </summary>
    Private Sub CleanUp()
        Try
            Application.UseWaitCursor = False

            OnlineMessung = 0
            OriginalFile = False
            MyParent.ToolStripStatusLabel4.Text = "0 Byte"

            ' Disposed under the same condition under which frmOnline_Load created it, so the
            ' writer and the status label only change when a LIMS type is configured.
            If MyParent._LIMS.Type <> GUI_PARA.clsGUILIMS.enumExport.nothing Then
                MyParent.DisposeLIMSWriter()
                MyParent.ToolStripStatusLabel16.Visible = False
            End If


            If AddFenster IsNot Nothing Then
                If Not AddFenster.IsDisposed Then AddFenster.Dispose()
                AddFenster = Nothing
            End If

            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If

            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If

            myReihe = Nothing
            LimsZeile = Nothing
            XMLnames = Nothing
            LimsHeaderZeile = Nothing
            LimsZeile = Nothing
            XMLnames = Nothing
            LimsHeaderZeile = Nothing

            If dv_MN_Teste IsNot Nothing Then
                dv_MN_Teste.Dispose()
                dv_MN_Teste = Nothing
            End If
            If dt_MN_Teste IsNot Nothing Then
                dt_MN_Teste.Dispose()
                dt_MN_Teste = Nothing
            End If

            If dvAltPlaces IsNot Nothing Then
                dvAltPlaces.Dispose()
                dvAltPlaces = Nothing
            End If

            If dtAltPlaces IsNot Nothing Then
                dtAltPlaces.Dispose()
                dtAltPlaces = Nothing
            End If

            If dsAltPlaces IsNot Nothing Then
                dsAltPlaces.Dispose()
                dsAltPlaces = Nothing
            End If

            If ds_MethodenFile IsNot Nothing Then
                ds_MethodenFile.Dispose()
                ds_MethodenFile = Nothing
            End If

            If dvAltNames IsNot Nothing Then
                dvAltNames.Dispose()
                dvAltNames = Nothing
            End If

            If dtAltNames IsNot Nothing Then
                dtAltNames.Dispose()
                dtAltNames = Nothing
            End If

            If dsAltNames IsNot Nothing Then
                dsAltNames.Dispose()
                dsAltNames = Nothing
            End If

            If dvTag IsNot Nothing Then
                dvTag.Dispose()
                dvTag = Nothing
            End If


            ' Closed before disposal, so that the timer raises no further Elapsed events into a
            ' form that is being torn down.
            If Uhr IsNot Nothing Then
                Uhr.Close()
                Uhr.Dispose()
                Uhr = Nothing
            End If

            OnlineMessung = 0
            OriginalMessung = False
            OriginalFile = False
            TableIsSaved = False
            TableIsFilled = False
            OriginalIsSaved = False
            IsLocked = False
            IsSelectAll = False
            IsActivated = False
            IsSystem = False
            IsFromStick = False
            ' The path is first emptied and then cleared to Nothing, the same way as the other
            ' strings below.
            RALLAVIK_Path = String.Empty : RALLAVIK_Path = Nothing
            IsSpecialSheet = False

            SuchDatum = String.Empty
            MethodenFilePath = String.Empty
            MethodenFilePath2 = String.Empty
            MeText = String.Empty
            ElternTitel = String.Empty
            Messung = String.Empty
            OriginalDaten = String.Empty

            SuchDatum = Nothing
            MethodenFilePath = Nothing
            MethodenFilePath2 = Nothing
            MeText = Nothing
            ElternTitel = Nothing
            Messung = Nothing
            OriginalDaten = Nothing
            MyParentForm = Nothing

            CI = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try

        ' Runs after the Try block, so the cancel flag is reset even when the cleanup above
        ' failed. MyParent is cleared last; the form's Dispose can run CleanUp a second time
        ' (an MDI child is disposed on close and again by its MDI client), then it is Nothing.
        If MyParent IsNot Nothing Then MyParent._Software.Abbrechen = False
        MyParent = Nothing

    End Sub
    ''' <summary>
    ''' Checks run in a fixed order: a running LIS export, then the parent lock, then FormBeenden.
    ''' Any of them can set e.Cancel and stop the close before the next one runs.
    ''' </summary>
    Private Sub frmOnline_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sMessage As String
        Dim myResult As Integer
        Try
            If MyParent._LIS_Export_Runs Then
                sMessage = MyParent._lang.GetLangVal("frmOnline", "LIS_Export_Runs")
                System.Media.SystemSounds.Exclamation.Play()
                myResult = MessageBox.Show(sMessage, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                ' Any other answer than Yes keeps the form open while a LIS export
                ' is still running.
                If myResult <> System.Windows.Forms.DialogResult.Yes Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            If IsLocked Then
                sMessage = MyParent._lang.GetLangVal("frmOnline", "ParentIsPresent")
                ' The lock blocks closing only when a parent title of more than two characters is
                ' known. Otherwise the form closes normally.
                If ElternTitel.Trim.Length > 2 Then
                    sMessage &= vbNewLine & Chr(34) & ElternTitel & Chr(34)
                    MessageBox.Show(sMessage, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            If Not Me.IsDisposed Then
                ' When FormBeenden agrees, cmdAbbrechen_Click stops online measurement first (it
                ' acts only in mode 1), and the close goes ahead.
                If FormBeenden() Then
                    MyParent._Software.Abbrechen = False
                    MyParent._Software.IsBusy = False
                    cmdAbbrechen_Click(sender, e)
                    e.Cancel = False
                Else
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            ' Cleared so that a closed form leaves no LIS export marked as running in the parent.
            MyParent._LIS_Export_Runs = False
        Catch ex As Exception
            WriteError("Sub frmOnline_FormClosing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether the form may close. It stores the RALLAVIK options, asks about an unsaved
    ''' table, closes the changed database file and writes the original copy. It returns False only
    ''' when the user answers No, and True on an empty grid or when an exception leaves an empty
    ''' grid.
    ''' </summary>
    Private Function FormBeenden() As Boolean
        FormBeenden = True
        Dim MyMsg As String = String.Empty
        Dim MyResult As Integer = 0
        Dim OriginaldatenStr As String = String.Empty

        Try
            ' The RALLAVIK options are stored before the empty-grid return, so they are kept even
            ' when no rows were loaded.
            MyParent._Software.RALLAVIK_Estimated_Values = chkUseEstimatedValues.Checked
            MyParent._Software.RALLAVIK_Overwrite_Values = chkRallavikOverwrite.Checked

            If Grid1.Rows.Count < 1 Then Return True

            If TableIsFilled And Not TableIsSaved Then
                MyMsg = MyParent._lang.GetLangVal("frmOnline", "TableNotSaved")
                MyResult = MessageBox.Show(MyMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                ' No keeps the form open. The original copy below is
                ' still written on that path.
                If MyResult = System.Windows.Forms.DialogResult.No Then FormBeenden = False Else FormBeenden = True
            End If
            ' Database changes are written out before closing, whatever the user answered above.
            If MyParent._Quariria_DB_Manager.Quariria_Database_Has_Changed Then
                MyParent._Quariria_DB_Manager.Close_Quariria_XML_Database(False)
            End If
            ' Skipped for opened originals, so reopening an original file never creates a second
            ' copy of it.
            If Not OriginalIsSaved And Not OriginalFile Then
                ' The grid is turned into semicolon text, and it is saved only when CountBreak
                ' finds more than zero in it.
                OriginaldatenStr = ConvertTableToString()
                If OriginaldatenStr.Length > 0 AndAlso OriginaldatenStr <> String.Empty AndAlso MyParent.CountBreak(OriginaldatenStr) > 0 Then
                    ' The second argument of SaveOriginal depends on the mode: 0 for offline, 10
                    ' for mode 12, 2 for standard and 4 for multi-wavelength measurements (the
                    ' prefixes their viewers read), 1 for all others.
                    If OnlineMessung = 0 Then
                        MyParent.SaveOriginal(OriginaldatenStr, 0)
                    ElseIf OnlineMessung = 12 Then
                        MyParent.SaveOriginal(OriginaldatenStr, 10)
                    ElseIf OnlineMessung = 2 Or OnlineMessung = 4 Then
                        MyParent.SaveOriginal(OriginaldatenStr, OnlineMessung)
                    Else
                        MyParent.SaveOriginal(OriginaldatenStr, 1)
                    End If
                    OriginalIsSaved = True
                End If
            End If

        Catch ex As Exception
            WriteError("Function FormBeenden", ex)
            If Grid1.Rows.Count < 1 Then
                Return True
            End If
        End Try

        Return FormBeenden
    End Function

    ''' <summary>
    ''' Public Dispose that runs the normal disposal and suppresses finalization. Any exception from
    ''' the disposal is swallowed here.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Puts every field into a known state before the designer code runs. MyParent is still
    ''' Nothing, so each use of the parent has to wait until SetMyParent has been set.
    ''' </summary>
    Friend Sub New()
        MyParent = Nothing
        Uhr = Nothing
        CI = System.Globalization.CultureInfo.InvariantCulture
        ds = Nothing
        dt = Nothing
        AddFenster = Nothing
        myReihe = Nothing
        MyParentForm = Nothing
        Messung = String.Empty
        OnlineMessung = 0
        OriginalMessung = False
        OriginalFile = False
        TableIsSaved = False
        TableIsFilled = False
        OriginalIsSaved = False
        ' 28 slots each, indices 0 to 27, which match the field loops in GetLimsRow and
        ' GetLimsRow2.
        LimsZeile = New String(27) {}
        LimsHeaderZeile = New String(27) {}
        OriginalDaten = String.Empty
        IsLocked = False
        ' True at the start, so the first double-click on the tick header unticks all rows.
        IsSelectAll = True
        MeText = String.Empty
        ElternTitel = String.Empty
        IsSystem = False
        IsFromStick = False
        SuchDatum = String.Empty
        MethodenFilePath = String.Empty
        MethodenFilePath2 = String.Empty
        XMLnames = Nothing
        dsAltNames = Nothing
        dtAltNames = Nothing
        dvAltNames = Nothing
        ds_MethodenFile = Nothing
        dsAltPlaces = Nothing
        dtAltPlaces = Nothing
        dvAltPlaces = Nothing
        dvTag = Nothing
        dt_MN_Teste = Nothing
        dv_MN_Teste = Nothing
        IsActivated = False
        RALLAVIK_Path = String.Empty
        IsSpecialSheet = False
        IsNewRallavik = True

        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' The encrypted method file, and the decrypted copy that MakeDailyReport writes and
            ' then reads.
            MethodenFilePath = frmUVIS.Data_Path & "\ini\methodenfile.xml"
            MethodenFilePath2 = frmUVIS.Data_Path & "\ini\methodenfile_tmp.xml"
            ' Add any initialization after the InitializeComponent() call.
            LimsZeile.Initialize()
            LimsHeaderZeile.Initialize()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the message to the parent's error log with the form name and the caller in front. A
    ''' failure while logging is swallowed, so error handling never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim Text As String
        Try
            Text = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(Text, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills labels and tool tips from the parent's language table, read by section and key.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            chkInverse.Text = MyParent._lang.GetLangVal("frmOnline", "chkInverse")
            GroupBox2.Text = MyParent._lang.GetLangVal("frmOnline", "GroupBox2")
            GroupBox1.Text = MyParent._lang.GetLangVal("frmOnline", "GroupBox1")
            GroupBox3.Text = MyParent._lang.GetLangVal("frmOnline", "GroupBox3")
            GroupBox4.Text = MyParent._lang.GetLangVal("frmOnline", "GroupBox4")
            GroupBox5.Text = MyParent._lang.GetLangVal("frmOnline", "GroupBox5")
            chkNichtTrennen.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton1")
            chkProbenort.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton2")
            chkTestnummer.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton3")
            chkAnwender.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton4")
            chkDatum.Text = MyParent._lang.GetLangVal("frmOnline", "RadioButton5")
            chkUseEstimatedValues.Text = MyParent._lang.GetLangVal("frmLIMS", "chkEstimatedValues")
            chkRallavikOverwrite.Text = MyParent._lang.GetLangVal("frmOnline", "OverwriteValues")


            ToolTip1.SetToolTip(cmdBeenden, MyParent._lang.GetLangVal("General", "Ende"))
            ToolTip1.SetToolTip(cmdXML, MyParent._lang.GetLangVal("frmOnline", "ToolTip3"))
            ToolTip1.SetToolTip(cmdText, MyParent._lang.GetLangVal("frmOnline", "ToolTip4"))
            ToolTip1.SetToolTip(cmdExcel, MyParent._lang.GetLangVal("frmOnline", "ToolTip2"))
            ToolTip1.SetToolTip(cmdOpenOffice, MyParent._lang.GetLangVal("frmOnline", "ToolTipOpenOffice"))
            ToolTip1.SetToolTip(cmdDelete, MyParent._lang.GetLangVal("frmOnline", "ToolTipLoeschen"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("frmOnline", "ToolTipAbbrechen"))
            ToolTip1.SetToolTip(cmdBericht, MyParent._lang.GetLangVal("frmOnline", "ToolTipBericht"))
            ToolTip1.SetToolTip(cmdLIS, MyParent._lang.GetLangVal("frmOnline", "ToolTipcmdLIS"))
            ToolTip1.SetToolTip(lstFillUserName, MyParent._lang.GetLangVal("frmOnline", "ToolTipListUserName"))
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Binds ds's first table through a new DataView with the given row filter, colours the rows,
    ''' sets up the columns and adds the visible row count to the title, for example "  (42)". In
    ''' online mode it does nothing, because that mode binds dt directly.
    ''' </summary>
    Private Sub SetDataset(ByVal Filter As String)
        Try
            If OnlineMessung = 1 Then Exit Sub
            ' ChangeDate is called on the table before the view is built, so the grid shows the
            ' table as ChangeDate left it.
            MyParent.ChangeDate(ds.Tables(0))

            dvTag = New DataView(ds.Tables(0))
            dvTag.RowFilter = Filter

            Grid1.DataSource = dvTag
            SetDatagridColor()
            SetReadOnly()

            Me.Text = Me.Text & "  (" & dvTag.Count.ToString(CI) & ")"
        Catch ex As Exception
            WriteError("Sub SetDataset", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Creates a fresh timer for the LIMS export. The interval comes from the LIMS configuration,
    ''' and enabling it starts the ticks at once.
    ''' </summary>
    Private Sub SetUhr()
        Try
            Uhr = New Timers.Timer
            ' The ticks run on the window's thread, where the export opens its windows and timers.
            Uhr.SynchronizingObject = Me
            Uhr.Interval = MyParent._LIMS.TimerInterval
            Uhr.Enabled = True
        Catch ex As Exception
            WriteError("Sub SetUhr", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the form as active for the check-box and list handlers, and keeps delete disabled for
    ''' opened originals.
    ''' </summary>
    Private Sub frmOnline_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        IsActivated = True
        If OriginalFile Then cmdDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Builds the fixed-size window, binds the table, sets up the LIMS writer when a LIMS type is
    ''' configured, and shows the RALLAVIK options only when the template exists.
    ''' </summary>
    Private Sub frmOnline_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 1000
        Me.Height = 630
        ' The extra 12 pixels are added on systems the parent reports as not Vista.
        If Not MyParent.Runs_On_Vista Then Me.Height = Me.Height + 12
        Try
            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            Set_Text()
            DefineTable()
            cmdDelete.Enabled = False
            TableIsFilled = False

            If MyParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.nothing Then
                cmdLIS.Enabled = False
            End If

            ' The writer created here is disposed again in CleanUp under the same test.
            If MyParent._LIMS.Type <> GUI_PARA.clsGUILIMS.enumExport.nothing Then
                MyParent.CreateLIMSWriter()
                MyParent.ToolStripStatusLabel16.Visible = True
            Else
                MyParent.ToolStripStatusLabel16.Visible = False
                cmdLIS.Enabled = False
            End If
            ' 28 is the normal button row. CheckRALLAVIK moves it to 19 when it shows the RALLAVIK
            ' options.
            SetButtons_Y(28)
            chkUseEstimatedValues.Visible = False
            chkUseEstimatedValues.Checked = MyParent._Software.RALLAVIK_Estimated_Values
            chkRallavikOverwrite.Visible = False
            chkRallavikOverwrite.Checked = MyParent._Software.RALLAVIK_Overwrite_Values
            chkRallavikFormat.Visible = False
            chkRallavikFormat.Checked = True
            ' CheckRALLAVIK runs after the RALLAVIK controls are hidden and shows them again only
            ' when the template file exists.
            CheckRALLAVIK()

            MyParent.CheckOfficeButton(cmdExcel, True)
            MyParent.CheckOfficeButton(cmdOpenOffice, False)

            chkNichtTrennen.Checked = True
            lstFillUserName.Enabled = False
            ' Setting minimum and maximum to the current size keeps the window from being resized.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size
        Catch ex As Exception
            WriteError("Sub Form_Load", ex)
        End Try


    End Sub

    ''' <summary>
    ''' Looks for the RALLAVIK template next to the program. If it is there, the options are shown,
    ''' the buttons move up and the export copy is created on first use. If it is missing,
    ''' IsSpecialSheet stays False and cmdExcel_Click ignores the RALLAVIK path.
    ''' </summary>
    Private Sub CheckRALLAVIK()
        Try
            IsSpecialSheet = False
            If IO.File.Exists(Application.StartupPath & "\RALLAVIK\RALLAVIK_IS.xlsx") Then
                IsSpecialSheet = True
                chkUseEstimatedValues.Visible = True
                chkRallavikOverwrite.Visible = True
                chkRallavikFormat.Visible = True
                SetButtons_Y(19)
                RALLAVIK_Path = MyParent.Export_Data_Path & "\RALLAVIK_IS_EXPORT.xlsx"

                If Not IO.File.Exists(RALLAVIK_Path) Then
                    ' The template is copied to the export folder on first use. IsNewRallavik
                    ' tells the copier whether it is writing into that fresh copy.
                    IO.File.Copy(Application.StartupPath & "\RALLAVIK\RALLAVIK_IS.xlsx", RALLAVIK_Path)
                    IsNewRallavik = True
                Else
                    IsNewRallavik = False
                End If
            End If
        Catch ex As Exception
            WriteError("Sub CheckRALLAVIK", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts all nine action buttons on the same top coordinate.
    ''' </summary>
    Private Sub SetButtons_Y(ByVal Y As Integer)
        Try
            cmdBeenden.Top = Y
            cmdAbbrechen.Top = Y
            cmdExcel.Top = Y
            cmdXML.Top = Y
            cmdText.Top = Y
            cmdOpenOffice.Top = Y
            cmdLIS.Top = Y
            cmdBericht.Top = Y
            cmdDelete.Top = Y

        Catch ex As Exception
            WriteError("Sub SetButtons_Y, Y = " & Y.ToString(CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the first table of the manager's data set and lays out the grid: no user adds, deletes
    ''' or reorders, fixed widths, and the tick column moved to the front.
    ''' </summary>
    Private Sub DefineTable()
        Try
            ds = MyParent._Quariria_DB_Manager.Get_Data_Set
            dt = ds.Tables(0)
            Grid1.DataSource = dt

            Grid1.AllowUserToAddRows = False
            Grid1.AllowUserToDeleteRows = False
            Grid1.MultiSelect = False
            Grid1.AllowUserToOrderColumns = False
            ' Column 29 stays hidden. Column 21 gets no width here because SetReadOnly hides it.
            Grid1.Columns.Item(29).Visible = False
            Grid1.ReadOnly = False
            Grid1.ScrollBars = ScrollBars.Both

            Grid1.Columns(0).Width = 60
            Grid1.Columns(1).Width = 170
            Grid1.Columns(2).Width = 130
            Grid1.Columns(3).Width = 90
            Grid1.Columns(4).Width = 90
            Grid1.Columns(5).Width = 70
            Grid1.Columns(6).Width = 120
            Grid1.Columns(7).Width = 100
            Grid1.Columns(8).Width = 120
            Grid1.Columns(9).Width = 100
            Grid1.Columns(10).Width = 80
            Grid1.Columns(11).Width = 100
            Grid1.Columns(12).Width = 80
            Grid1.Columns(13).Width = 80
            Grid1.Columns(14).Width = 80
            Grid1.Columns(15).Width = 80
            Grid1.Columns(16).Width = 120
            Grid1.Columns(17).Width = 120
            Grid1.Columns(18).Width = 90
            Grid1.Columns(19).Width = 90
            Grid1.Columns(20).Width = 80
            Grid1.Columns(22).Width = 80
            Grid1.Columns(23).Width = 80
            Grid1.Columns(24).Width = 80
            Grid1.Columns(25).Width = 80
            Grid1.Columns(26).Width = 80
            Grid1.Columns(27).Width = 80
            Grid1.Columns(28).Width = 80

            ' SetReadOnly, called next, sets every header again from the manager's list, including
            ' this one.
            Grid1.Columns.Item(13).HeaderText = MyParent._lang.GetLangVal("frmOnline", "ColHeaderText")
            ' Column 20 is shown with three decimals, so 1.5 appears as 1.500.
            Grid1.Columns.Item(20).DefaultCellStyle.Format = "##0.000"
            ' The tick column is displayed first, while its index stays 13.
            Grid1.Columns(13).DisplayIndex = 0
            SetReadOnly()
            Exit Sub
        Catch ex As Exception
            WriteError("Sub DefineTable", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Locks every column, turns off sorting by click and sets the headers in the program's
    ''' language. Only the remark column 8 and the tick column 13 stay editable.
    ''' </summary>
    Private Sub SetReadOnly()
        Dim I As Integer
        Dim MyHeader() As String
        Dim Aktspalte As DataGridViewColumn
        Dim ex As Exception

        Try
            ' The manager returns one header per grid column. A shorter list throws inside the
            ' loop, and the remaining columns keep their old settings.
            MyHeader = MyParent._Quariria_DB_Manager(MyParent._Software.Sprache)

            For I = 0 To Grid1.Columns.Count - 1
                Aktspalte = Grid1.Columns.Item(I)
                Grid1.Columns.Item(I).ReadOnly = True
                Aktspalte.SortMode = DataGridViewColumnSortMode.NotSortable
                Aktspalte.HeaderText = MyHeader(I)
                Aktspalte = Nothing
            Next
            ' Column 8 becomes the remark sent to the LIMS, and column 13 selects rows for export.
            Grid1.Columns.Item(8).ReadOnly = False
            Grid1.Columns.Item(13).ReadOnly = False
            Grid1.Columns.Item(21).Visible = False
        Catch ex
            WriteError("Sub SetReadOnly", ex)
        End Try


    End Sub

    Private Sub frmOnline_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Gets the data for modes 0 and 10. Mode 0 reads the instrument memory or the opened original,
    ''' saves a raw copy of fresh memory, parses it and fills the user list. Mode 10 only closes the
    ''' waiting window. Every early exit resets the wait cursor and closes the parent's waiting
    ''' window.
    ''' </summary>
    Private Sub RunOffline()
        Try
            Messung = String.Empty

            Application.UseWaitCursor = True
            MyParent.ToolStripProgressBar1.Minimum = 0
            MyParent.ToolStripProgressBar1.Maximum = 100
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True

            ' Only mode 0 starts the parent's wait display and reads. Any other mode leaves here.
            If OnlineMessung = 0 Then
                MyParent.StopUhrStarten(0, 1)
            Else
                If MyParent._Warten_Fenster IsNot Nothing Then
                    If Not MyParent._Warten_Fenster.IsDisposed Then MyParent._Warten_Fenster.Close()
                End If
                Application.UseWaitCursor = False
                Exit Sub
            End If

            If OriginalFile Then
                MyParent._Writer.Save_Message = "   --- open original file started"
                Messung = OriginalDaten
            Else
                ' Without a configured connection there is nothing to read, so an error sound
                ' plays and the method stops.
                If MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                    System.Media.SystemSounds.Hand.Play()
                    MyParent.StopUhrBeenden()
                    If MyParent._Warten_Fenster IsNot Nothing Then
                        If Not MyParent._Warten_Fenster.IsDisposed Then MyParent._Warten_Fenster.Close()
                    End If
                    Application.UseWaitCursor = False
                    Exit Sub
                End If
                If MyParent._Geraet.IsIncompatible Then MyParent.ShowWarnMessage()
                MyParent._Writer.Save_Message = "   --- read photometer memory started"
                ' The whole memory arrives as one text from the COM layer.
                Messung = MyParent._Com1.GetMemAll
            End If

            ' An empty reply is reported as empty memory instead of being parsed.
            If Messung = String.Empty Then
                Messung = MyParent._lang.GetLangVal("frmOnline", "MessageBox EmptyMemory")
                MessageBox.Show(Messung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Application.UseWaitCursor = False
                MyParent.StopUhrBeenden()
                If MyParent._Warten_Fenster IsNot Nothing Then
                    If Not MyParent._Warten_Fenster.IsDisposed Then MyParent._Warten_Fenster.Close()
                End If
                Exit Sub
            End If

            If Not OriginalFile Then
                ' The raw memory is stored as an original in format 0 before parsing, so the data
                ' survives a parsing failure.
                If Messung <> String.Empty AndAlso MyParent.CountBreak(Messung) > 0 Then MyParent.SaveOriginal(Messung, 0)
            End If

            ' A leading line break is removed, and parsing needs more than 10 characters. A reply
            ' of a line break plus 20 characters is cut to 20 characters and parsed.
            If Messung.Length > 2 Then
                If Messung.Substring(0, 2) = vbNewLine Then Messung = Messung.Substring(2)
                If Messung.Length > 10 Then
                    SeperateMemory(False)
                    MyParent._Software.IsBusy = False
                End If
            End If

            MyParent.StopUhrBeenden()
            Application.UseWaitCursor = False
            frmUVIS.Sleep(500)
            ' The user list that allows deleting one user's data is filled only when the user may
            ' delete.
            If MyParent._Software.CanDelete Then
                FillUserName()
                lstFillUserName.Enabled = True
            Else
                lstFillUserName.Enabled = False
            End If
        Catch ex As Exception
            WriteError("Sub RunOffline", ex)
        End Try
        ' Reached only when the method did not leave early, which includes the case where an
        ' exception was logged.
        System.Media.SystemSounds.Asterisk.Play()

    End Sub

    ''' <summary>
    ''' Sends at most one LIMS row per tick. The timer is stopped while the tick runs, and the
    ''' Finally block decides whether to start it again.
    ''' </summary>
    Private Sub Uhr_Elapsed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Uhr.Elapsed
        Dim myFields() As String

        Try
            Uhr.Enabled = False
            ' While the file checker still sees the last export file, nothing is sent and the
            ' timer is started again, so a row waits until the LIMS has taken that file.
            If MyParent._Lims_File_Checker IsNot Nothing AndAlso Not MyParent._Lims_File_Checker.IsDisposed Then
                If MyParent._Lims_File_Checker.Is_File_Present Then
                    Uhr.Enabled = True
                    Exit Sub
                End If
            End If

            ' GetLimsRow2 returns False when no ticked row is left. The Finally block then stops
            ' the timer unless an online send is still wanted.
            If Not GetLimsRow2() Then Exit Sub

            ' The prepared 28-field record is handed to the LIMS writer before its additional
            ' fields.
            MyParent._LIMS_Writer.Get_Data_Set = LimsZeile


            ' The dialog asks for the extra fields and stores the answers in the LIMS
            ' configuration, where they are read back.
            If MyParent._LIMS.AdditionalFieldsCount > 0 Then

                ReDim myFields(MyParent._LIMS.AdditionalFieldsCount - 1)
                myFields.Initialize()

                AddFenster = New frmAddFenster
                AddFenster.SetMyParent = MyParent
                AddFenster.ShowDialog()
                myFields = MyParent._LIMS.AdditionalFieldValue

            Else
                ' Without extra fields the writer gets two empty entries.
                ReDim myFields(1)
                myFields.Initialize()
            End If
            MyParent._LIMS_Writer.Get_Additional_Fields = myFields
            MyParent._LIMS_Writer.SendData()

        Catch ex As Exception
            WriteError("Uhr_Elapsed", ex)
        Finally
            ' The timer is rearmed while _LIS_Export_Runs is set, and in online mode with single
            ' rows, where each new measurement goes out at the next tick. Once GetLimsRow2 has
            ' sent the last row of an export run, the flag is False and the timer stays off.
            If MyParent IsNot Nothing Then
                If MyParent._LIS_Export_Runs Or (OnlineMessung = 1 And MyParent._LIMS.SendSingleDataRows And MyParent._LIMS.Type <> GUI_PARA.clsGUILIMS.enumExport.nothing) Then
                    Uhr.Enabled = True
                Else
                    Uhr.Enabled = False
                    Application.UseWaitCursor = False
                    Application.DoEvents()
                    ' The success message is shown when the timer stops and the grid has rows.
                    If Grid1.Rows.Count > 0 Then ShowSuccess()
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the grid. When called from another thread, the call is marshalled to the form's
    ''' thread through the delegate.
    ''' </summary>
    Friend Sub Check_Invoke()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New dlgRefreshDatagrid(AddressOf RefreshDatagrid), New Object() {1})
            Else
                Grid1.Refresh()
            End If
        Catch ex As Exception
            WriteError("Sub Check_Invoke", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forces a full repaint of the grid.
    ''' </summary>
    Private Sub RefreshDatagrid(ByVal I As Integer)
        Try
            Grid1.Invalidate()
            Grid1.Refresh()
        Catch ex As Exception
            WriteError("Sub RefreshDatagrid", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds LimsZeile from myReihe for the bulk export in cmdLIS_Click. It moves comparison
    ''' values into the remark, may use an estimated value, fixes decimal separators, and replaces
    ''' test names and sample places with alternatives. Errors are logged and leave LimsZeile partly
    ''' updated.
    ''' </summary>
    Private Sub GetLimsRow()
        Dim MyHeader() As String
        Dim LIMSWert As String
        Dim Bemerkung As String
        Dim StelleNeg As Integer
        Dim StellePos As Integer
        Dim j As Integer
        Dim myResult As String
        Dim MyResult2 As String
        Dim AktALT_NAME As String
        Dim AltNamesFilter As String
        Dim AktReihe As DataRow
        Dim aMyResult As Object
        Dim AltPlacesFilter As String
        Dim aktPlace As String
        Dim aktPlaceReihe As DataRow
        Dim k As Integer

        Try
            LIMSWert = myReihe.Item(6).ToString
            Bemerkung = String.Empty

            ' A value with '<' or '>' is not a number for the LIMS. "<0.5" is moved into the
            ' remark and the value becomes "0". An empty value also becomes "0".
            If LIMSWert.IndexOf("<", StringComparison.Ordinal) > -1 Or LIMSWert.IndexOf(">", StringComparison.Ordinal) > -1 Then Bemerkung = LIMSWert : LIMSWert = "0"
            If LIMSWert.Trim = String.Empty Then LIMSWert = "0"

            ' The user's remark from column 8 is appended to any moved value, with two spaces
            ' between them.
            MyResult = myReihe.Item(8).ToString
            If MyResult.Length > 0 Then
                If Bemerkung.Length > 0 Then
                    Bemerkung = Bemerkung & "  " & MyResult
                Else
                    Bemerkung = MyResult
                End If
                StelleNeg = Bemerkung.IndexOf(">", System.StringComparison.CurrentCulture)
                StellePos = Bemerkung.IndexOf("<", System.StringComparison.CurrentCulture)

                ' Example: value "<0.5" and remark "(~0.32)" give Bemerkung "<0.5  (~0.32)". With the
                ' minimum-estimate option on, LIMSWert becomes "0.32". "<" triggers the minimum
                ' option and ">" the maximum option. The second check runs only while the value is
                ' still "0".
                If LIMSWert = "0" And MyParent._LIMS.UseEstimetedMinValue And StellePos > -1 Then
                    myResult = GetLimsEstimatedValue(Bemerkung)
                    If myResult <> String.Empty Then LIMSWert = myResult
                End If

                If LIMSWert = "0" And MyParent._LIMS.UseEstimetedMaxValue And StelleNeg > -1 Then
                    MyResult2 = GetLimsEstimatedValue(Bemerkung)
                    If MyResult2 <> String.Empty Then LIMSWert = MyResult2
                End If

            End If

            ' All 28 fields are copied first. Value, remark, the range fields 14 and 15 and field
            ' 20 are then overwritten with their converted forms.
            For j = 0 To 27
                LimsZeile(j) = myReihe.Item(j).ToString
            Next
            LimsZeile(6) = SetDezimalSeparator(LIMSWert)
            LimsZeile(8) = Bemerkung
            LimsZeile(14) = SetDezimalSeparator(LimsZeile(14))
            LimsZeile(15) = SetDezimalSeparator(LimsZeile(15))
            LimsZeile(20) = SetDezimalSeparator(LimsZeile(20))

            ' dvAltNames is loaded by cmdLIS_Click before its loop. If that load failed, the view
            ' is Nothing, the catch ends the method, and the empty-field step below does not run.
            If MyParent._LIMS.UseAlternativeNames Then
                ' The test number is inserted without quotes, so "12" gives "[TESTNO] = 12". An
                ' empty or non-numeric number makes the filter invalid and ends in the catch.
                AltNamesFilter = "[TESTNO] = " & LimsZeile(0)
                dvAltNames.RowFilter = AltNamesFilter
                If dvAltNames.Count > 0 Then
                    AktReihe = dvAltNames.Item(0).Row
                    AktALT_NAME = AktReihe("ALT_NAME").ToString
                    If AktALT_NAME.Trim <> String.Empty Then
                        LimsZeile(1) = AktALT_NAME.Trim
                    End If
                End If
            End If

            If MyParent._LIMS.ChangeSamplePlace Then
                ' Quotes in the place name are doubled for the filter, so O'Neil becomes
                ' 'O''Neil'. The first non-deleted match is used.
                AltPlacesFilter = "[PLACE_NAME] = '" & LimsZeile(2).Replace("'", "''") & "' AND [DELETED] = False"
                dvAltPlaces.RowFilter = AltPlacesFilter
                If dvAltPlaces.Count > 0 Then
                    aktPlaceReihe = dvAltPlaces.Item(0).Row
                    aktPlace = aktPlaceReihe("ALTERNATIVE_NAME").ToString
                    If aktPlace.Trim <> String.Empty Then
                        LimsZeile(2) = aktPlace.Trim
                    End If
                End If
            End If

            ' Unless empty fields are allowed, every blank field is sent as "-".
            If Not MyParent._LIMS.AllowZeroFields Then
                For k = 0 To LimsZeile.GetUpperBound(0)
                    If LimsZeile(k).Trim = String.Empty Then LimsZeile(k) = "-"
                Next
            End If

            Exit Sub
        Catch ex As Exception
            WriteError("Sub GetLimsRow", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares the next row for the timer-driven export. It picks the first ticked row of dt,
    ''' builds LimsZeile from it the same way as GetLimsRow (sample places are not replaced here),
    ''' and unticks the row. It returns False when nothing is left or on error.
    ''' </summary>
    Private Function GetLimsRow2() As Boolean
        Dim i As Integer
        Dim MyHeader() As String
        Dim LIMSWert As String
        Dim Bemerkung As String
        Dim StelleNeg As Integer
        Dim StellePos As Integer
        Dim j As Integer
        Dim myResult As String
        Dim MyResult2 As String
        Dim AktALT_NAME As String
        Dim AltNamesFilter As String
        Dim AktReihe As DataRow
        Dim aMyResult As String
        Dim aktRow As Integer
        Dim aktDataRow As DataRow
        Dim ex As Exception
        Dim k As Integer

        Try
            If dt.Rows.Count < 1 Then
                Return False
            End If

            aktRow = -1
            ' Scans for the first row whose tick is set. Because sent rows are unticked, each call
            ' moves on to the next selected row.
            For i = 0 To dt.Rows.Count
                If i <= dt.Rows.Count - 1 Then
                    If CBool(dt.Rows(i).Item(13)) Then
                        aktRow = i
                        Exit For
                    End If
                End If
            Next

            If aktRow < 0 Or aktRow > dt.Rows.Count - 1 Then
                ' No flagged row is left, so the export run ends although the last sent row was
                ' not the last table row.
                MyParent._LIS_Export_Runs = False
                Return False
            End If


            aktDataRow = dt.Rows(aktRow)
            LIMSWert = aktDataRow.Item(6).ToString
            Bemerkung = String.Empty

            If LIMSWert.IndexOf("<", StringComparison.Ordinal) > -1 Or LIMSWert.IndexOf(">", StringComparison.Ordinal) > -1 Then Bemerkung = LIMSWert : LIMSWert = "0"
            If LIMSWert.Trim = String.Empty Then LIMSWert = "0"

            myResult = aktDataRow.Item(8).ToString
            If myResult.Length > 0 Then
                If Bemerkung.Length > 0 Then
                    Bemerkung = Bemerkung & "  " & myResult
                Else
                    Bemerkung = myResult
                End If
                StelleNeg = Bemerkung.IndexOf(">", System.StringComparison.CurrentCulture)
                StellePos = Bemerkung.IndexOf("<", System.StringComparison.CurrentCulture)

                If LIMSWert = "0" And MyParent._LIMS.UseEstimetedMinValue And StellePos > -1 Then
                    aMyResult = GetLimsEstimatedValue(Bemerkung)
                    If aMyResult <> String.Empty Then LIMSWert = aMyResult
                End If

                If LIMSWert = "0" And MyParent._LIMS.UseEstimetedMaxValue And StelleNeg > -1 Then
                    MyResult2 = GetLimsEstimatedValue(Bemerkung)
                    If MyResult2 <> String.Empty Then LIMSWert = MyResult2
                End If

            End If

            For j = 0 To 27
                LimsZeile(j) = aktDataRow.Item(j).ToString
            Next
            LimsZeile(6) = SetDezimalSeparator(LIMSWert)
            LimsZeile(8) = Bemerkung
            LimsZeile(14) = SetDezimalSeparator(LimsZeile(14))
            LimsZeile(15) = SetDezimalSeparator(LimsZeile(15))
            LimsZeile(20) = SetDezimalSeparator(LimsZeile(20))

            ' The alternative names are read on first use here as well, because the timer path can
            ' run without the bulk path in cmdLIS_Click.
            If MyParent._LIMS.UseAlternativeNames Then
                If dsAltNames Is Nothing Then
                    dsAltNames = New DataSet
                    dsAltNames.Locale = CI
                    MyParent._Writer.Reset_XML_Counter()
                    MyParent._Writer.DS_Read_XML(MyParent.Alternative_Lims_Names_Path, dsAltNames, System.Text.Encoding.GetEncoding("windows-1252"))
                    dtAltNames = dsAltNames.Tables("MNTESTS")
                    dtAltNames.Locale = CI
                    dvAltNames = New DataView(dtAltNames)
                End If

                AltNamesFilter = "[TESTNO] = " & LimsZeile(0)
                dvAltNames.RowFilter = AltNamesFilter
                If dvAltNames.Count > 0 Then
                    AktReihe = dvAltNames.Item(0).Row
                    AktALT_NAME = AktReihe("ALT_NAME").ToString
                    If AktALT_NAME.Trim <> String.Empty Then
                        LimsZeile(1) = AktALT_NAME.Trim
                    End If
                End If
            End If

            If Not MyParent._LIMS.AllowZeroFields Then
                For k = 0 To LimsZeile.GetUpperBound(0)
                    If LimsZeile(k).Trim = String.Empty Then LimsZeile(k) = "-"
                Next
            End If

            ' Unticking marks the row as sent, so the next tick does not pick it again.
            dt.Rows(aktRow).Item(13) = False
            ' After the last table row the export run ends, so the timer is not started again.
            If aktRow = dt.Rows.Count - 1 Then MyParent._LIS_Export_Runs = False

            Return True
        Catch ex
            WriteError("Sub GetLimsRow2", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Takes the number between the first '~' and the first ')' and adapts its decimal separator.
    ''' From "&lt;0.5  (~0.32)" with separator "," it returns "0,32". It returns empty when either
    ''' character is missing, and also when ')' comes first, because Substring then throws and the
    ''' catch logs the error.
    ''' </summary>
    Private Function GetLimsEstimatedValue(ByVal Bemerkung As String) As String
        GetLimsEstimatedValue = String.Empty
        Dim StellePos As Integer
        Dim StelleEndE As Integer
        Dim Laenge As Integer
        Dim ex As Exception

        Try
            StellePos = Bemerkung.IndexOf("~", System.StringComparison.Ordinal)
            If StellePos <= -1 Then Return String.Empty
            StelleEndE = Bemerkung.IndexOf(")", System.StringComparison.Ordinal)
            If StelleEndE <= -1 Then Return String.Empty
            ' Example: '~' at index 7 and ')' at index 12 give length 4, which is the text from
            ' index 8 to 11.
            Laenge = StelleEndE - StellePos - 1
            GetLimsEstimatedValue = Bemerkung.Substring(StellePos + 1, Laenge)
            ' Both a dot and a comma are turned into the configured separator, whichever one the
            ' remark used.
            If GetLimsEstimatedValue.IndexOf(".", StringComparison.Ordinal) > -1 And MyParent._LIMS.Dezimaltrennzeichen <> "." Then GetLimsEstimatedValue = GetLimsEstimatedValue.Replace(".", MyParent._LIMS.Dezimaltrennzeichen)
            If GetLimsEstimatedValue.IndexOf(",", StringComparison.Ordinal) > -1 And MyParent._LIMS.Dezimaltrennzeichen <> "," Then GetLimsEstimatedValue = GetLimsEstimatedValue.Replace(",", MyParent._LIMS.Dezimaltrennzeichen)
            Return GetLimsEstimatedValue.Trim
        Catch ex
            WriteError("Function GetLimsEstimatedValue, Bemerkung = " & Bemerkung, ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the text with the configured decimal separator and trimmed: with "." set, "1,25"
    ''' becomes "1.25"; with any other setting, "1.25" becomes "1,25".
    ''' </summary>
    Private Function SetDezimalSeparator(ByVal InValue As String) As String
        If MyParent._LIMS.Dezimaltrennzeichen = "." Then
            Return InValue.Replace(",", ".").Trim
        Else
            Return InValue.Replace(".", ",").Trim
        End If
    End Function

    ''' <summary>
    ''' Fills the header record with the names of dt's columns. The array has 28 slots, so a table
    ''' with more columns ends in the catch after the first 28 names.
    ''' </summary>
    Private Sub GetLimsHeaderRow()
        Dim i As Integer
        Dim ex As Exception

        Try
            For i = 0 To dt.Columns.Count - 1
                LimsHeaderZeile(i) = dt.Columns.Item(i).ColumnName
            Next
            Exit Sub
        Catch ex
            WriteError("Sub GetLimsRow", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hands Messung to a clsMemorySeparator together with this form. Original data is parsed with
    ''' Seperate_Original and never as stick data. Memory data is parsed with the current stick
    ''' flag.
    ''' </summary>
    Private Sub SeperateMemory(ByVal CopyToClipboard As Boolean)
        Dim ex As Exception

        Try
            ' The Using block disposes the separator when parsing ends, even after an error.
            Using Fenster = New clsMemorySeparator(CopyToClipboard)
                With Fenster
                    .SetMyParent = MyParent
                    .SetMyParentForm = Me

                    If OriginalMessung Then
                        .Is_From_Stick = False
                        .Seperate_Original(Messung)
                    Else
                        .Is_From_Stick = IsFromStick
                        .Seperate_Memory(Messung)
                    End If
                End With
            End Using

        Catch ex
            WriteError("Sub SeperateMemory", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Colours each row. Dark orange means the measured turbidity is above its limit. Green means
    ''' the result lies within target ± half width, red means it lies outside, and red is also used
    ''' for results of zero or less. Afterwards the table is stored through CheckQuaririaData, so
    ''' each recolouring also stores the data.
    ''' </summary>
    Friend Sub SetDatagridColor()
        Dim i As Integer
        Dim Wert As String
        Dim SollwertGemessen As Double
        Dim Sollwert As Double
        Dim SollwertHalb As Double
        Dim SollwertMinus As Double
        Dim SollwertPlus As Double
        Dim RElement As DataGridViewRow
        Dim TruebungGemessen As Integer
        Dim TruebungSoll As Integer

        Dim ex As Exception

        Try
            If Grid1.Rows.Count < 1 Then Exit Sub

            SollwertGemessen = 0.0
            Sollwert = 0.0
            SollwertHalb = 0.0
            SollwertMinus = 0.0
            SollwertPlus = 0.0
            Wert = String.Empty

            For i = 0 To Grid1.Rows.Count - 1
                RElement = Grid1.Rows(i)


                ' Turbidity is checked only when the grid has more than 23 columns. Its colour is
                ' kept only when the range check below is skipped, because that check sets the row
                ' colour again.
                If Grid1.Columns.Count > 23 Then
                    TruebungGemessen = 0
                    TruebungSoll = 0
                    If RElement.Cells(22).Value IsNot System.DBNull.Value Then TruebungGemessen = CInt(RElement.Cells(22).Value)
                    If RElement.Cells(23).Value IsNot System.DBNull.Value Then TruebungSoll = CInt(RElement.Cells(23).Value)
                    If TruebungGemessen > TruebungSoll Then SetRowRed(i, Color.DarkOrange)
                End If

                Wert = RElement.Cells(16).Value.ToString.Trim
                ' Rows whose columns 16 or 17 are empty or "-99" have no range to check and keep
                ' their current colour.
                If Wert = String.Empty Or Wert = "-99" Then GoTo naechstesElement
                Wert = RElement.Cells(17).Value.ToString.Trim
                If Wert = String.Empty Or Wert = "-99" Then GoTo naechstesElement

                ' A missing result counts as 0.0 and is therefore coloured red below.
                If RElement.Cells(6).Value Is System.DBNull.Value Then
                    SollwertGemessen = 0.0
                Else
                    SollwertGemessen = CDbl(RElement.Cells(6).Value)
                End If

                ' Column 14 is the target and column 15 the half width. Target 2.0 with half width
                ' 0.5 gives 1.5 to 2.5, so a result of 2.3 is green and 2.7 is red.
                Sollwert = CDbl(RElement.Cells(14).Value)
                SollwertHalb = CDbl(RElement.Cells(15).Value)
                SollwertMinus = Sollwert - SollwertHalb
                SollwertPlus = Sollwert + SollwertHalb

                If SollwertGemessen >= SollwertMinus And SollwertGemessen <= SollwertPlus Then ' oder Werte sind gleich
                    SetRowGreen(i)
                Else
                    SetRowRed(i, Color.Red)
                End If

                ' Applied last, so a result of zero or less is red even when the range includes
                ' it.
                If SollwertGemessen <= 0 Then SetRowRed(i, Color.Red)
naechstesElement:
                RElement = Nothing
            Next
            ' Stores the table in the database after colouring, in the modes CheckQuaririaData
            ' handles.
            CheckQuaririaData()
        Catch ex
            WriteError("Sub SetDatagridColor", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Dark green in regular Arial 10 for rows within range.
    ''' </summary>
    Private Sub SetRowGreen(ByVal i As Integer)
        Try
            Grid1.Rows(i).DefaultCellStyle.ForeColor = Color.DarkGreen
            Grid1.Rows(i).DefaultCellStyle.Font = New Font("Arial", 10, FontStyle.Regular)
        Catch ex As Exception
            WriteError("Sub SetRowGreen, i = " & i.ToString(CI), ex)
        End Try

    End Sub
    ''' <summary>
    ''' The given colour in italic Arial 10, so these rows stand out beyond their colour.
    ''' </summary>
    Private Sub SetRowRed(ByVal i As Integer, ByVal Farbe As System.Drawing.Color)
        Try
            Grid1.Rows(i).DefaultCellStyle.ForeColor = Farbe
            Grid1.Rows(i).DefaultCellStyle.Font = New Font("Arial", 10, FontStyle.Italic)
        Catch ex As Exception
            WriteError("Sub SetRowRed, i = " & i.ToString(CI), ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sets the background of a single cell, for example to grey a missing mandatory field.
    ''' </summary>
    Private Sub SetCellRed(ByVal i As Integer, ByVal j As Integer, ByVal Farbe As System.Drawing.Color)
        Try
            Grid1.Rows(i).Cells(j).Style.BackColor = Farbe
        Catch ex As Exception
            WriteError("Sub SetCellRed, i = " & i.ToString(CI) & ", j = " & j.ToString(CI), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes every grid row as semicolon-separated text with a line break after each row. All
    ''' commas are then turned into dots, so a cell "1,5" is saved as "1.5", and commas inside text
    ''' change as well.
    ''' </summary>
    Private Function ConvertTableToString() As String
        ConvertTableToString = String.Empty
        Dim Linie As New System.Text.StringBuilder(5000)
        Dim i As Integer
        Dim j As Integer
        Dim ex As Exception

        Try
            For i = 0 To Grid1.Rows.Count - 1
                For j = 0 To Grid1.Columns.Count - 2
                    Linie.Append(Grid1.Rows(i).Cells(j).Value.ToString & ";")
                Next
                Linie.Append(Grid1.Rows(i).Cells(Grid1.Columns.Count - 1).Value.ToString & vbNewLine)
            Next
            ConvertTableToString = Linie.ToString.Replace(",", ".")
        Catch ex
            WriteError("Function ConvertTableToString", ex)
        End Try

        Return ConvertTableToString
    End Function

#End Region

#Region "ByClick Eventhandler"

#Region "Eventhandler cmdBeenden_Click"
    Private Sub cmdBeenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub
#End Region

#Region "Eventhandler cmdExcel_Click"
    ''' <summary>
    ''' Exports the ticked rows to a spreadsheet: the RALLAVIK workbook when its format is chosen, a
    ''' save dialog in the original format, or the office table export. When as many rows were
    ''' written as are ticked, it offers to delete the memory.
    ''' </summary>
    Private Sub cmdExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExcel.Click
        Dim DatenZeilen As Integer
        Dim CopyResult As Integer
        Dim ex As Exception

        Try
            If Grid1.Rows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            DatenZeilen = GetSelectedRows()
            If DatenZeilen = 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            CopyResult = 0
            ' With the template present and its format box ticked, only the RALLAVIK save runs.
            ' The other two branches are the same as without a template.
            If IsSpecialSheet Then
                If chkRallavikFormat.Checked And chkRallavikFormat.Visible Then
                    ' A successful RALLAVIK save deletes memory directly. CopyResult stays 0 on
                    ' this path, so the row-count check below does not trigger a second delete.
                    If SaveRallavik() Then
                        TableIsSaved = True
                        If OnlineMessung = 0 And Not OriginalMessung And Not OriginalFile Then
                            cmdDelete.Enabled = True
                            DeleteMemory()
                        End If
                    End If
                ElseIf MyParent._Office_Applications.SaveOriginalExcelFormat Then
                    CopyResult = OpenSaveDialog(0)
                Else
                    CopyResult = OpenSpreadSheetDialog(True)
                End If
            ElseIf MyParent._Office_Applications.SaveOriginalExcelFormat Then
                CopyResult = OpenSaveDialog(0)
            Else
                CopyResult = OpenSpreadSheetDialog(True)
            End If


            ' TryDelete is reached only when the export wrote exactly as many rows as are ticked.
            ' Three ticked rows and three written rows qualify; two written rows do not.
            If CopyResult = DatenZeilen Then TryDelete()

        Catch ex
            WriteError("Sub cmdExcel_Click", ex)
        End Try

        ' Reset after the Try, so the wait cursor and progress bar are cleared on every path.
        Application.UseWaitCursor = False
        MyParent.ToolStripProgressBar1.Visible = False
    End Sub
#End Region

#Region "Eventhandler cmdXML_Click"

    ''' <summary>
    ''' Saves to XML with the same checks as the other exports. Memory deletion is offered only when
    ''' every ticked row was written.
    ''' </summary>
    Private Sub cmdXML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdXML.Click
        Dim DatenZeilen As Integer
        Dim CopyResult As Integer


        If Grid1.Rows.Count < 1 Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If

        DatenZeilen = GetSelectedRows()
        If DatenZeilen = 0 Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If

        CopyResult = OpenSaveDialog(1)
        If CopyResult = DatenZeilen Then TryDelete()

    End Sub

#End Region

#Region "Eventhandler cmdText_Click"
    ''' <summary>
    ''' Saves as semicolon text. Memory deletion is offered only when every ticked row was written.
    ''' </summary>
    Private Sub cmdText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdText.Click
        Dim DatenZeilen As Integer
        Dim CopyResult As Integer

        If Grid1.Rows.Count < 1 Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If

        DatenZeilen = GetSelectedRows()
        If DatenZeilen = 0 Then
            System.Media.SystemSounds.Hand.Play()
            Exit Sub
        End If

        CopyResult = OpenSaveDialog(2)
        If CopyResult = DatenZeilen Then TryDelete()

    End Sub

#End Region

#Region "Eventhandler cmdAbbrechen_Click"

    ''' <summary>
    ''' Ends online measurement: it stops the COM timer, calls StartRemote on the COM layer, raises
    ''' the cancel flag, changes the title to offline, stores the rows and fills the user list. In
    ''' intermedia mode it switches to mode 12 and brings the changer window forward. Outside mode 1
    ''' it does nothing.
    ''' </summary>
    Private Sub cmdAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        Try
            If OnlineMessung = 1 Then
                MyParent._Com1.Timer_On = False
                cmdAbbrechen.Enabled = False
                MyParent._Com1.StartRemote()
                MyParent._Software.Abbrechen = True
                Me.Text = MyParent._lang.GetLangVal("frmOnline", "Me.Text") & " - OFFLINE"
                MeText = Me.Text
                CheckQuaririaData()
                If MyParent._Software.CanDelete Then
                    FillUserName()
                    lstFillUserName.Enabled = True
                End If
                ' Intermedia online mode continues as mode 12, which FormBeenden and
                ' CheckQuaririaData treat separately.
                If MyParent._Intermedia_OnlineMode Then
                    MyParent._Intermedia_OnlineMode = False
                    OnlineMessung = 12
                    If MyParent._Wechsler_Fenster IsNot Nothing AndAlso Not MyParent._Wechsler_Fenster.IsDisposed Then
                        MyParent._Wechsler_Fenster.BringToFront()
                    End If
                    Application.DoEvents()

                End If
                Dim mydt As DataTable = Nothing
                ' The grid can be bound to a DataTable (online) or to a DataView (other modes).
                ' The table is taken from whichever it is before ChangeDate runs.
                If Grid1.DataSource.GetType.Name <> "DataTable" Then
                    Dim myDv As DataView = Grid1.DataSource
                    mydt = myDv.Table
                Else
                    mydt = Grid1.DataSource
                End If

                MyParent.ChangeDate(mydt)

            End If
        Catch ex As Exception
            WriteError("Sub cmdAbbrechen_Click", ex)
        End Try
    End Sub

#End Region

#Region "Eventhandler cmdDelete_Click"
    ''' <summary>
    ''' Deleting is offered only after a successful save, and only when the grid has rows.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If TableIsSaved And Grid1.Rows.Count > 0 Then DeleteMemory()
    End Sub
#End Region

#Region "Eventhandler cmdOpenOffice_Click"
    ''' <summary>
    ''' Exports the ticked rows to an OpenDocument sheet, through a save dialog or through the
    ''' office table export. Memory deletion is offered only when every ticked row was written.
    ''' </summary>
    Private Sub cmdOpenOffice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpenOffice.Click
        Dim DatenZeilen As Integer
        Dim CopyResult As Integer
        Dim ex As Exception

        Try
            If Grid1.Rows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            DatenZeilen = GetSelectedRows()
            If DatenZeilen = 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            CopyResult = 0
            If MyParent._Office_Applications.SaveOriginalOOFormat Then
                CopyResult = OpenSaveDialog(3)
            Else
                CopyResult = OpenSpreadSheetDialog(False)
            End If


            If CopyResult = DatenZeilen Then TryDelete()
        Catch ex
            WriteError("Sub cmdOpenOffice_Click", ex)
        End Try
        Application.UseWaitCursor = False
        MyParent.ToolStripProgressBar1.Visible = False
    End Sub
#End Region

#Region "Eventhandler cmdLIS_Click"

    ''' <summary>
    ''' Sends the ticked rows to the LIMS. Mandatory fields are checked, a removable target disk is
    ''' waited for, and the configured channel is used: the Acron and database types send dt in one
    ''' call, single-row mode starts the timer, and otherwise the rows go out one by one and are
    ''' then flushed together.
    ''' </summary>
    Friend Sub cmdLIS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLIS.Click
        Dim DatenZeilen As Integer
        Dim IsSaved() As Boolean
        Dim MyMsg As String
        Dim MyMsg2 As String
        Dim MyResult As Integer
        Dim MyResultStr As String
        Dim myFields() As String
        Dim Exportdauer As Double
        Dim I As Integer
        Dim StopS As Integer
        Dim ex As Exception

        Try
            Application.UseWaitCursor = True
            Application.DoEvents()
            DatenZeilen = GetSelectedRows()

            If DatenZeilen = 0 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

            ' One flag per ticked row. TryDelete offers deletion only when none of them is set.
            ReDim IsSaved(DatenZeilen - 1)
            IsSaved.Initialize()

            'Check for required LIS fields
            If MyParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.Acron Then
                If Not CheckAcronDataset() Then
                    MyMsg = "Einige ACRON-Pflichtfelder wurden in der Tabelle nicht gesetzt! Die Daten können nicht exportiert werden." & vbNewLine
                    MyMsg &= "Die fehlenden Daten können manuell in die Tabelle eingetragen werden."
                    MessageBox.Show(MyMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            ElseIf MyParent._LIMS.Type <> GUI_PARA.clsGUILIMS.enumExport.database Then
                If Not MyParent._LIMS.AllowZeroFields Then
                    If Not CheckDataset() Then
                        MyMsg = "Einige LIMS-Pflichtfelder wurden in der Tabelle nicht gesetzt! Die Daten können nicht exportiert werden." & vbNewLine
                        MyMsg &= "Die fehlenden Daten können manuell in die Tabelle eingetragen werden."
                        MessageBox.Show(MyMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                End If
            End If

            MyParent.ToolStripProgressBar1.Minimum = 0
            MyParent.ToolStripProgressBar1.Maximum = 100
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True
            MyParent.StatusStrip1.Refresh()

            With MyParent
                If ._LIMS.IsRemovableDisk Then
                    ' A missing removable disk ends the export silently after CheckRemovableDisk
                    ' has shown its message and waited.
                    If Not CheckRemovableDisk(MyParent._LIMS.FilePath) Then Exit Sub
                End If
                ' Nothing is sent from here in online mode, where the timer sends the rows.
                If OnlineMessung <> 1 And ._LIMS.Type <> GUI_PARA.clsGUILIMS.enumExport.nothing Then
                    MyMsg = String.Empty
                    ' While the last export file is still present, nothing is sent and the event
                    ' is logged with that file's path.
                    If MyParent.CheckLimsFileChecker And ._LIMS.Type <> GUI_PARA.clsGUILIMS.enumExport.database Then
                        MyMsg = ._lang.GetLangVal("frmOnline", "SendMemNotToLIMS")
                        MessageBox.Show(MyMsg, ._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        MyParent._Writer.Save_Message = " --- no data were exported because the last file was not imported by the LIMS system, file name = " & MyParent._Lims_File_Checker.File_Path
                        Application.UseWaitCursor = False
                        Application.DoEvents()
                        Exit Sub
                    ElseIf ._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.Acron Then
                        ' The Acron and database types send dt in one call. After success, memory
                        ' deletion is offered for data read from memory in offline mode.
                        If ._LIMS_Writer.SendToAcron(dt) Then
                            If OnlineMessung = 0 And Not OriginalMessung And Not OriginalFile Then
                                cmdDelete.Enabled = True
                                DeleteMemory()
                            End If
                            System.Media.SystemSounds.Asterisk.Play()
                            MyMsg = MyParent._lang.GetLangVal("frmOnline", "SendMemToACRON")
                            MessageBox.Show(MyMsg, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            System.Media.SystemSounds.Exclamation.Play()
                            MyMsg = MyParent._lang.GetLangVal("frmOnline", "SendMemToACRONFailed")
                            MessageBox.Show(MyMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                        Application.UseWaitCursor = False
                        Application.DoEvents()
                        Exit Sub
                    ElseIf ._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.database Then
                        If ._LIMS_Writer.SendToDatabase(dt) Then
                            If OnlineMessung = 0 And Not OriginalMessung And Not OriginalFile Then
                                cmdDelete.Enabled = True
                                DeleteMemory()
                            End If
                        End If
                        Application.UseWaitCursor = False
                        Application.DoEvents()
                        Exit Sub
                    End If
                    ' When single rows are sent, the question also says that the export goes on in
                    ' the background.
                    MyMsg = ._lang.GetLangVal("frmOnline", "SendMemToLIMS")
                    If ._LIMS.SendSingleDataRows Then MyMsg = MyMsg & vbNewLine & ._lang.GetLangVal("frmOnline", "LIS_Export_Runs2")
                    MyResult = MessageBox.Show(MyMsg, ._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    ' The wait cursor set here is reset again by the Finally
                    ' block.
                    If MyResult = System.Windows.Forms.DialogResult.No Then
                        Application.UseWaitCursor = True
                        Application.DoEvents()
                        Exit Sub
                    End If
                    Try
                        ' Alternative names are read only once. A read failure is logged, and the
                        ' export goes on with the original names.
                        If ._LIMS.UseAlternativeNames Then
                            If dsAltNames Is Nothing Then
                                dsAltNames = New DataSet
                                dsAltNames.Locale = CI
                                MyParent._Writer.Reset_XML_Counter()
                                MyParent._Writer.DS_Read_XML(.Alternative_Lims_Names_Path, dsAltNames, System.Text.Encoding.GetEncoding("windows-1252"))
                                dtAltNames = dsAltNames.Tables("MNTESTS")
                                dvAltNames = New DataView(dtAltNames)
                            End If
                        End If
                    Catch ex
                        WriteError("Sub cmdLIS_Click(1)", ex)
                    End Try

                    Try
                        If ._LIMS.ChangeSamplePlace Then
                            If dsAltPlaces Is Nothing Then
                                dsAltPlaces = New DataSet
                                dsAltPlaces.Locale = CI
                                MyParent._Writer.Reset_XML_Counter()
                                MyParent._Writer.DS_Read_XML(.Alternative_Lims_Places_Path, dsAltPlaces, System.Text.Encoding.GetEncoding("windows-1252"))
                                dtAltPlaces = dsAltPlaces.Tables("CUSTOMER_PLACES")
                                dvAltPlaces = New DataView(dtAltPlaces)
                                ' The view hides deleted places right from the start.
                                dvAltPlaces.RowFilter = "[DELETED] = False"
                            End If
                        End If
                    Catch ex
                        WriteError("Sub cmdLIS_Click(2)", ex)
                    End Try

                    ' Raised before sending. The Finally block clears it again except in
                    ' single-row mode, where GetLimsRow2 clears it after the last row.
                    MyParent._LIS_Export_Runs = True

                    If ._LIMS.SendSingleDataRows Then
                        ' In single-row mode the timer sends one row per tick through Uhr_Elapsed
                        ' instead of this loop.
                        SetUhr()
                    Else
                        ' The header record and the names of the extra fields go to the writer
                        ' before any row.
                        ._LIMS_Writer.Get_Data_Set_Header = LimsHeaderZeile
                        myFields = MyParent._LIMS.AdditionalFieldName
                        ._LIMS_Writer.Get_Additional_Fields_Header = myFields

                        StopS = Environment.TickCount

                        ' The progress bar counts one step per table row and starts again at 0
                        ' after 100. With 150 rows it fills once and ends at 49.
                        For I = 0 To dt.Rows.Count - 1
                            If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum Then
                                MyParent.ToolStripProgressBar1.Value += 1
                            Else
                                MyParent.ToolStripProgressBar1.Value = 0
                            End If
                            MyParent.StatusStrip1.Refresh()
                            myReihe = dt.Rows(I)
                            Try
                                Grid1.ClearSelection()
                                Grid1.Rows(I).Selected = True
                            Catch ex
                                WriteError("Sub cmdLIS_Click(3)", ex)
                            End Try

                            ' Only ticked rows are built and sent; the others only move the
                            ' selection and the progress bar.
                            If CBool(myReihe.Item(13)) Then
                                GetLimsRow()
                                ._LIMS_Writer.Get_Data_Set = LimsZeile

                                If ._LIMS.AdditionalFieldsCount > 0 Then
                                    ReDim myFields(MyParent._LIMS.AdditionalFieldsCount - 1)
                                    myFields.Initialize()

                                    AddFenster = New frmAddFenster
                                    AddFenster.SetMyParent = MyParent
                                    AddFenster.ShowDialog()

                                Else
                                    ReDim myFields(0)
                                    myFields.Initialize()
                                End If
                                ' The extra-field values are read back from the LIMS
                                ' configuration, where the dialog left them.
                                myFields = MyParent._LIMS.AdditionalFieldValue
                                ._LIMS_Writer.Get_Additional_Fields = myFields
                                ._LIMS_Writer.SendData()
                                If ._LIMS.SendSingleDataRows Then frmUVIS.Sleep(500)
                                ' Unticking marks the row as sent, just as GetLimsRow2 does.
                                myReihe.Item(13) = False
                            End If
                        Next

                        StopS = Environment.TickCount - StopS
                        ' Milliseconds become seconds with four decimals, so 2345 ms is logged as
                        ' 2.345 s.
                        Exportdauer = Math.Round(CDbl(StopS) / 1000, 4)
                        ' The writer collected the rows and writes them out together here.
                        If Not ._LIMS.SendSingleDataRows Then ._LIMS_Writer.SendAllRecords()
                        If ._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.database Then
                            MyResultStr = " --- user " & MyParent._MN_User.User_Name & " saved QUARIRIA® data to SQL database system"
                        Else
                            MyResultStr = " --- user " & ._MN_User.User_Name & " saved QUARIRIA® data to LIS system"
                        End If
                        MyResultStr = " --- time for export = " & Exportdauer.ToString(CI) & " s"
                        ._Log_Writer.WriteLog(MyResultStr, 3, 2000)
                        ' The flags are still all False at this point, so TryDelete goes on to its
                        ' mode check.
                        TryDelete(IsSaved)
                    End If
                End If
            End With

        Catch ex
            WriteError("Sub cmdLIS_Click(4)", ex)
        Finally
            MyParent.ToolStripProgressBar1.Visible = False
            Application.UseWaitCursor = False
            Application.UseWaitCursor = False
            Application.DoEvents()
            ' In single-row mode the flag must stay set, because the timer is still sending rows.
            If Not MyParent._LIMS.SendSingleDataRows Then MyParent._LIS_Export_Runs = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows the LIMS success message. Uhr_Elapsed calls it once the export timer stops.
    ''' </summary>
    Private Sub ShowSuccess()
        Dim SendSingleDataRows As Boolean
        Dim Msg2 As String
        Dim ex As Exception

        Try
            Msg2 = MyParent._lang.GetLangVal("frmOnline", "SendMemToLIMSOK")
            MessageBox.Show(Msg2, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex
            WriteError("Sub ShowSuccess", ex)
        End Try
    End Sub

#End Region

#Region "Eventhandler cmdBericht_Click"
    ''' <summary>
    ''' In mode 15 the report window for the database data opens. Otherwise the daily protocol is
    ''' printed, and holding Ctrl passes True to Print_Protocol.
    ''' </summary>
    Private Sub cmdBericht_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBericht.Click
        If OnlineMessung = 15 Then
            MakeReport()
        Else
            Dim KeyControl As Boolean = False
            If Control.ModifierKeys = Keys.Control Then KeyControl = True
            MakeDailyReport(KeyControl)
        End If
    End Sub
#End Region

#End Region

#Region "Datagrid"
    ''' <summary>
    ''' Offers to delete the instrument memory after a complete export, but only for data read from
    ''' memory in offline mode and only when no entry of IsSaved is set. Without an array the count
    ''' stays 0.
    ''' </summary>
    Friend Sub TryDelete(Optional ByRef IsSaved() As Boolean = Nothing)
        Dim SavedEntries As Integer
        Dim I As Integer
        Dim ex As Exception

        Try
            SavedEntries = 0
            If IsSaved IsNot Nothing Then
                For I = 0 To IsSaved.GetUpperBound(0)
                    If IsSaved(I) Then SavedEntries += 1
                Next
            End If

            If SavedEntries = 0 Then
                If OnlineMessung = 0 And Not OriginalMessung And Not OriginalFile Then
                    cmdDelete.Enabled = True
                    DeleteMemory()
                End If
            End If
        Catch ex
            WriteError("Sub TryDelete", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Asks where to save and writes the ticked rows as a spreadsheet (0), XML (1), text (2) or
    ''' OpenDocument (3). For an existing file it offers appending, replacing with a .bak backup, or
    ''' cancelling. It returns the number of rows written and 0 when the user cancels.
    ''' </summary>
    Private Function OpenSaveDialog(ByVal Source As Integer) As Integer ' Excel = 0, xml = 1, text = 2
        Dim SaveFile As frmUVIS.OpenPathResult
        Dim Antwort As Integer
        Dim Meldung As String
        Dim ExcelApp() As System.Diagnostics.Process
        Dim Saver As System.Diagnostics.Process
        Dim IsOpen As Integer = -1
        ' Errpos records how far the function got. The error log reports it, so a failure can be
        ' placed in one of the numbered steps.
        Dim Errpos As Integer = -99

        Try
            OpenSaveDialog = 0

            Errpos = 0
            If Source = 0 Then
                ' For a spreadsheet, a running spreadsheet process is detected first. Answering No
                ' resets IsOpen to -1 so the save dialog runs; any other answer skips the dialog
                ' and goes to the appending branch.
                ExcelApp = Process.GetProcessesByName("Excel")
                IsOpen = ExcelApp.GetUpperBound(0)
                If IsOpen > -1 Then
                    Meldung = MyParent._lang.GetLangVal("frmOnline", "EXCELAPPOpen")
                    Antwort = MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Information)
                    If Antwort = System.Windows.Forms.DialogResult.No Then IsOpen = -1
                End If
            End If

            Errpos = 1

            If IsOpen = -1 Then
                Dim ITitle As String = String.Empty
                Dim IFilter As String = String.Empty
                Dim IDefaultExtension As String = String.Empty
                Dim IFilterIndex As Integer = 1

                Errpos = 2
                Select Case Source
                    Case 0 ' excel
                        ITitle = MyParent._lang.GetLangVal("frmOnline", "FileDialog EXCEL")
                        IFilter = MyParent._lang.GetLangVal("frmOnline", "FileDialog EXCELFilter")
                        IDefaultExtension = MyParent.GetEXCELExtension


                        ' When the default extension contains xlsx, the second entry of the
                        ' dialog's filter list is preselected.
                        If LCase(IDefaultExtension).IndexOf("xlsx", StringComparison.Ordinal) > -1 Then IFilterIndex = 2
                    Case 1 ' xml
                        ITitle = MyParent._lang.GetLangVal("frmOnline", "FileDialog XML")
                        IFilter = MyParent._lang.GetLangVal("frmOnline", "FileDialog XMLFilter")
                        IDefaultExtension = "xml"
                    Case 2 ' txt
                        ITitle = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog ASCII")
                        IFilter = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog Filter TXT")
                        IDefaultExtension = "txt"
                    Case 3 ' ods
                        ITitle = MyParent._lang.GetLangVal("frmOnline", "FileDialog OpenOffice")
                        IFilter = MyParent._lang.GetLangVal("frmOnline", "FileDialog OpenOfficeFilter")
                        IDefaultExtension = "ods"
                End Select

                Errpos = 3
                SaveFile = MyParent._Writer.GetSavePath(ITitle, IFilter, IDefaultExtension, MyParent.Export_Data_Path, "", IFilterIndex, True)
                Errpos = 4
                ' An empty path or any result other than OK counts as cancelled and returns 0.
                If SaveFile.Path.Trim = String.Empty Or SaveFile.Result <> System.Windows.Forms.DialogResult.OK Then
                    System.Media.SystemSounds.Hand.Play()
                    Return 0
                Else
                    Errpos = 5
                    ' The chosen folder and name become the parent's defaults for the next export.
                    MyParent.Export_Data_Path = MyParent._Writer.Last_Path
                    MyParent.Last_File_Name = MyParent._Writer.Last_File
                    MyParent.Last_File_Path = MyParent._Writer.Last_Path
                End If
            End If
            Errpos = 6
            Select Case Source
                Case 0
                    Errpos = 7
                    If IsOpen = -1 Then

                        ' The path keeps its name when it ends in ".xls" or ".xlsx" ("a.xlsx"
                        ' passes the five-character check); otherwise the configured extension is
                        ' appended. A path shorter than five characters throws here and is logged
                        ' with Errpos 7.
                        If SaveFile.Path.Substring(SaveFile.Path.Length - 4) <> ".xls" And SaveFile.Path.Substring(SaveFile.Path.Length - 5) <> ".xlsx" Then
                            SaveFile.Path = SaveFile.Path & MyParent.GetEXCELExtension
                        End If

                        ' Yes appends to the file. No copies it to "<name>.bak", deletes it and
                        ' writes it fresh. Cancel returns 0 without writing.
                        If System.IO.File.Exists(SaveFile.Path) Then
                            Meldung = MyParent._lang.GetLangVal("frmOnline", "MessageBox XLSFileExists")
                            Antwort = MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Exclamation)
                            If Antwort = System.Windows.Forms.DialogResult.Cancel Then
                                Return 0
                            ElseIf Antwort = System.Windows.Forms.DialogResult.Yes Then
                                OpenSaveDialog = Save(SaveFile.Path, True, True)
                            Else
                                Dim BackupName As String = SaveFile.Path & ".bak"
                                System.IO.File.Copy(SaveFile.Path, BackupName, True)
                                System.IO.File.Delete(SaveFile.Path)
                                OpenSaveDialog = Save(SaveFile.Path, False, True) ' excel = True, appendieren = false
                            End If
                        Else
                            OpenSaveDialog = Save(SaveFile.Path, False, True) ' excel = True, appendieren = false
                        End If
                    Else
                        OpenSaveDialog = Save(SaveFile.Path, True, True)

                    End If
                Case 1
                    Errpos = 8
                    ' An existing XML file is never overwritten or extended; the user is told and
                    ' 0 is returned.
                    If SaveFile.Path.Substring(SaveFile.Path.Length - 4) <> ".xml" Then
                        SaveFile.Path = SaveFile.Path & ".xml"
                    End If
                    If System.IO.File.Exists(SaveFile.Path) Then
                        Meldung = MyParent._lang.GetLangVal("frmOnline", "MessageBox XMLFileExists")
                        MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        Return 0
                    End If
                    OpenSaveDialog = SaveXML(SaveFile.Path)
                Case 2
                    Errpos = 9
                    ' Yes appends to the text file. No keeps a .bak copy and writes it fresh.
                    If SaveFile.Path.Substring(SaveFile.Path.Length - 4) <> ".txt" Then SaveFile.Path = SaveFile.Path & ".txt"
                    If System.IO.File.Exists(SaveFile.Path) Then
                        Meldung = MyParent._lang.GetLangVal("frmOnline", "MessageBox TXTFileExists")
                        Antwort = MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        If Antwort = System.Windows.Forms.DialogResult.Cancel Then
                            Return 0
                        ElseIf Antwort = System.Windows.Forms.DialogResult.Yes Then
                            OpenSaveDialog = SaveText(SaveFile.Path, True)
                        Else
                            Dim BackupName As String = SaveFile.Path & ".bak"
                            System.IO.File.Copy(SaveFile.Path, BackupName, True)
                            System.IO.File.Delete(SaveFile.Path)
                            OpenSaveDialog = SaveText(SaveFile.Path, False)
                        End If

                    Else
                        OpenSaveDialog = SaveText(SaveFile.Path, False)
                    End If
                Case 3
                    Errpos = 10
                    ' Without an office suite that can write OpenDocument, nothing is saved.
                    If Not MyParent._Office_Applications.HasOpenOffice And Not MyParent._Office_Applications.HasLibreOffice Then
                        System.Media.SystemSounds.Hand.Play()
                        Return 0
                    End If
                    If SaveFile.Path.Substring(SaveFile.Path.Length - 4) <> ".ods" Then SaveFile.Path = SaveFile.Path & ".ods"
                    If System.IO.File.Exists(SaveFile.Path) Then
                        Meldung = MyParent._lang.GetLangVal("frmOnline", "MessageBox OPENFileExists")
                        Antwort = MessageBox.Show(Meldung, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        If Antwort = System.Windows.Forms.DialogResult.Cancel Then
                            Return 0
                        ElseIf Antwort = System.Windows.Forms.DialogResult.Yes Then
                            ' For an existing OpenDocument file only Yes writes (by appending). No
                            ' leaves the result at 0.
                            OpenSaveDialog = Save(SaveFile.Path, True, False)
                        End If
                    Else
                        OpenSaveDialog = Save(SaveFile.Path, False, False)

                    End If
            End Select
            Errpos = 11
            ' Set only when the writer reports as many rows as are ticked.
            If OpenSaveDialog = GetSelectedRows() Then
                TableIsSaved = True
                If OnlineMessung = 0 And Not OriginalMessung And Not OriginalFile Then cmdDelete.Enabled = True
            End If
            Errpos = 12

        Catch ex As Exception
            WriteError("Function OpenSaveDialog, Source = " & Source.ToString(CI) & ", ErrPos = " & Errpos.ToString(CI), ex)
        End Try
        Exit Function
    End Function

    ''' <summary>
    ''' Builds an export data set from dt with the chosen sort columns and order, and lets the
    ''' parent write it as an office table into the export folder. It returns the number of rows
    ''' saved, or 0 after an error.
    ''' </summary>
    Private Function OpenSpreadSheetDialog(ByVal IsExcel As Boolean) As Integer
        Dim MySaveResult As Integer
        Dim MyExportDataset As DataSet
        Dim MyDatenZeilen As Integer
        Dim MySortColumns() As Integer

        OpenSpreadSheetDialog = 0
        Try

            MyDatenZeilen = GetSelectedRows()
            MySortColumns = GetSortColumns()
            MyExportDataset = MyParent.MakeExportDataset(dt, MySortColumns, chkInverse.Checked, XMLnames(13))
            MySaveResult = MyParent.SaveOfficeTable(MyExportDataset, IsExcel, MyParent.Export_Data_Path, True)
            If MySaveResult = MyDatenZeilen Then TableIsSaved = True
            Return MySaveResult
        Catch ex As Exception
            WriteError("Function OpenSpreadSheetDialog, IsExcel = " & IsExcel.ToString, ex)
        End Try


    End Function

    ''' <summary>
    ''' Returns three column indexes in the order Probenort, Testnummer, Anwender, Datum, with -99
    ''' in unused slots. Probenort and Datum ticked give {2, 3, -99}. Three slots are enough because
    ''' CheckCheckboxen rejects a fourth ticked box.
    ''' </summary>
    Private Function GetSortColumns() As Integer()
        Dim Sortfelder() As Integer
        Dim SortIndex As Integer = 0
        ReDim Sortfelder(2)
        Sortfelder(0) = -99
        Sortfelder(1) = -99
        Sortfelder(2) = -99

        Try
            If chkProbenort.Checked Then
                Sortfelder(SortIndex) = 2
                SortIndex += 1
            End If
            If chkTestnummer.Checked Then
                Sortfelder(SortIndex) = 0
                SortIndex += 1
            End If
            If chkAnwender.Checked Then
                Sortfelder(SortIndex) = 10
                SortIndex += 1
            End If
            If chkDatum.Checked Then
                Sortfelder(SortIndex) = 3
            End If
        Catch ex As Exception
            WriteError("Function GetSortColumns", ex)
        End Try

        Return Sortfelder
    End Function

    ''' <summary>
    ''' Writes dt as semicolon text through clsCopySemikolon and returns the number of rows written.
    ''' GetFirstTrue returning -99 (no row found) returns 0 without writing. Busy flag, cursor and
    ''' progress bar are reset on every path.
    ''' </summary>
    Private Function SaveText(ByVal Pfad As String, ByVal Append As Boolean) As Integer
        SaveText = 0
        Dim myindex As Integer

        Try
            myindex = MyParent.GetFirstTrue(chkInverse.Checked, Grid1)

            If myindex = -99 Then Return SaveText

            Using mySemi = New clsCopySemikolon
                With mySemi
                    .SetMyParent = MyParent
                    If chkInverse.Checked Then .Inverse_Rows = True
                    If Append Then .Append_Text = True
                    .Save_To_File = Pfad
                    SaveText = .Set_Export_Table(dt)
                End With
            End Using

        Catch ex As Exception
            WriteError("Function SaveText, Append = " & Append.ToString & ", Pfad = " & Pfad, ex)
        End Try

        MyParent._Software.IsBusy = False
        Application.UseWaitCursor = False

        MyParent.ToolStripProgressBar1.Visible = False

    End Function

    ''' <summary>
    ''' With "do not split" ticked, the whole data set is written and the ticked count is reported.
    ''' Otherwise clsCopyXML copies the grid with the chosen sort order. The encoding declaration is
    ''' added to the file afterwards in both cases.
    ''' </summary>
    Private Function SaveXML(ByVal Pfad As String) As Integer
        Dim myResult As Integer = 0
        Dim Feldliste() As Integer = Nothing

        Try
            If chkNichtTrennen.Checked Then
                MyParent._Writer.DS_Save_XML(Pfad, ds, System.Text.Encoding.GetEncoding("windows-1252"))
                ' The whole data set is written on this path, but the ticked count is reported, so
                ' OpenSaveDialog can mark the table as saved.
                myResult = GetSelectedRows()
            Else
                Using CopyingObject = New clsCopyXML
                    With CopyingObject
                        .SetMyParent = MyParent
                        Feldliste = GetSortColumns()
                        .Get_Ref_Table_Definition = dt.Clone
                        .Get_Online_Data_Grid(Feldliste, chkInverse.Checked) = Grid1
                        myResult = .CopyGridToXML(Pfad)
                    End With
                End Using
            End If

            MyParent._Writer.XML_Insert_Encoding(Pfad, System.Text.Encoding.GetEncoding("windows-1252"))

        Catch ex As Exception
            WriteError("Function SaveXML, Pfad = " & Pfad, ex)
            myResult = 0
        Finally
            Erase Feldliste
            Feldliste = Nothing
        End Try

        MyParent._Software.IsBusy = False
        Application.UseWaitCursor = False
        MyParent.ToolStripProgressBar1.Visible = False
        Return myResult

    End Function

    ''' <summary>
    ''' Copies the grid with the current sort columns and order into a spreadsheet or OpenDocument
    ''' file, appending when asked. It returns the number of rows copied and marks the table as
    ''' saved when that equals the ticked count.
    ''' </summary>
    Private Function Save(ByVal Path As String, ByVal Append As Boolean, ByVal IsExcel As Boolean) As Integer
        Dim ActSortfeld() As Integer
        Dim RowsCount As Integer
        Dim CopyResult As Integer
        CopyResult = 0
        ActSortfeld = GetSortColumns()
        RowsCount = GetSelectedRows()
        Try
            If IsExcel Then
                Using CopyingObject = New clsCopyExcel(False)

                    With CopyingObject
                        .SetMyParent = MyParent
                        .Get_Online_Data_Grid(ActSortfeld, chkInverse.Checked) = Grid1
                        CopyResult = .CopyGridToEXCEL(Path, Append)
                    End With
                End Using

            Else
                Using CopyingObject = New clsCopyOpenOffice
                    With CopyingObject
                        .SetMyParent = MyParent
                        .Get_Online_Data_Grid(ActSortfeld, chkInverse.Checked) = Grid1
                        CopyResult = .CopyGridToOpenOffice(Path, Append)
                    End With
                End Using
            End If
            If CopyResult = RowsCount Then TableIsSaved = True

            Application.DoEvents()

            Return CopyResult
        Catch ex As Exception
            WriteError("Function Save, IsExcel = " & IsExcel.ToString & ", Append = " & Append.ToString & ", Path = " & Path, ex)

        Finally
            Erase ActSortfeld
            ActSortfeld = Nothing

        End Try

        Return CopyResult
    End Function

    ''' <summary>
    ''' Copies the grid into the RALLAVIK workbook. It returns True unless an exception was thrown;
    ''' the row count of the copy is not checked.
    ''' </summary>
    Private Function SaveRallavik() As Boolean
        Try
            Using rallavik = New clsCopyExcel(False)
                With rallavik
                    .SetMyParent = MyParent
                    .SetMyParentForm = Me
                    .Get_Rallavik_Data_Grid = Grid1
                    .CopyGridToRallavik(RALLAVIK_Path, IsNewRallavik)
                End With
            End Using
            ' Running the check again after saving sets IsNewRallavik to False, so later saves add
            ' to the existing workbook.
            CheckRALLAVIK()
            Return True
        Catch ex As Exception
            WriteError("Function SaveRallavik", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Counts the rows whose tick in column 13 is set. A cell that cannot be read as Boolean
    ''' throws, and the count stops there.
    ''' </summary>
    Private Function GetSelectedRows() As Integer
        GetSelectedRows = 0
        Dim i As Integer
        Dim ex As Exception

        Try
            For i = 0 To Grid1.Rows.Count - 1
                If CBool(Grid1.Rows(i).Cells(13).Value) Then GetSelectedRows += 1
            Next
        Catch ex
            WriteError("Function GetSelectedRows", ex)
        End Try

    End Function


#End Region

#Region "ONLINE"

    ''' <summary>
    ''' Adds one parsed row to dt and formats its result cell with the decimals given in column 12.
    ''' The grid row index is taken to equal the table row index, which holds while the grid shows
    ''' dt unsorted.
    ''' </summary>
    Friend Function Set_Test_Table(ByRef dr As DataRow) As Boolean
        Dim newRow As DataRow
        Dim ex As Exception

        Try
            newRow = dt.NewRow
            newRow.ItemArray = dr.ItemArray
            dt.Rows.Add(newRow)

            ' frmUVIS.GetDecimalFormat turns the decimal count from column 12 into the format
            ' suffix for the result.
            Grid1.Rows(dt.Rows.Count - 1).Cells(6).Style.Format = "##" & frmUVIS.GetDecimalFormat(CInt(newRow.Item(12)))

            Me.Text = MeText & " ,  " & MyParent._lang.GetLangVal("frmOnline", "Zeile") & " : " & dt.Rows.Count.ToString(CI)
            Return True

        Catch ex
            WriteError("Function Set_Test_Table, dr = " & dr.ToString, ex)
            Return False
        End Try

    End Function

#Region "Anzeige der Farbmessung"

    ''' <summary>
    ''' Marks the ticked rows whose configured standard fields are empty: such a row turns red, the
    ''' cell turns grey and the count goes up. Filled cells are reset to black on white. It returns
    ''' False when at least one field is missing.
    ''' </summary>
    Private Function CheckDataset() As Boolean
        Dim StopError As Integer
        Dim I As Integer
        Dim c As Integer
        Dim IndexArray() As Integer
        Dim j As Integer
        Dim AktZeile As DataGridViewRow
        Dim k As Integer

        Dim ex As Exception
        Try
            StopError = 0
            c = -1
            ' The flags are turned into column indexes: {True, False, True} gives IndexArray {0,
            ' 2}. With no flag set the array is empty, nothing is checked and True is returned.
            For I = 0 To MyParent._LIMS.StandardFieldsSendTo.GetUpperBound(0)
                If MyParent._LIMS.StandardFieldsSendTo(I) Then c += 1
            Next
            ReDim IndexArray(c)
            IndexArray.Initialize()
            c = -1
            For I = 0 To MyParent._LIMS.StandardFieldsSendTo.GetUpperBound(0)
                If MyParent._LIMS.StandardFieldsSendTo(I) Then
                    c += 1
                    IndexArray(c) = I
                End If
            Next

            For j = 0 To Me.Grid1.Rows.Count - 1
                AktZeile = Grid1.Rows(j)
                If CBool(AktZeile.Cells(13).Value) Then
                    For k = 0 To IndexArray.GetUpperBound(0)
                        If AktZeile.Cells(IndexArray(k)).Value Is System.DBNull.Value Then
                            SetCell(j, IndexArray(k), False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                        ElseIf AktZeile.Cells(IndexArray(k)).Value.ToString = String.Empty Then
                            SetCell(j, IndexArray(k), False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                        Else
                            SetCell(j, IndexArray(k), False, -99, Color.Black, Color.FromArgb(255, 255, 255))
                        End If

                    Next
                End If
            Next
            Grid1.EndEdit()
            Grid1.Invalidate()
            Grid1.Refresh()


            If StopError > 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex
            WriteError("Function CheckDataset", ex)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Checks the Acron sampling columns 24 to 27 (date, time, sampler, sample type) of each ticked
    ''' row, each only when its option is on. Empty cells are marked and counted. Filled cells
    ''' become read-only.
    ''' </summary>
    Private Function CheckAcronDataset() As Boolean
        Dim StopError As Integer
        Dim AktZeile As DataGridViewRow
        Dim j As Integer

        Dim ex As Exception

        Try
            StopError = 0
            With MyParent
                For j = 0 To Grid1.Rows.Count - 1
                    AktZeile = Grid1.Rows(j)
                    If CBool(AktZeile.Cells(13).Value) Then
                        'Probenahme Datum
                        If ._LIMS.ProbenahmeDatum Then
                            If AktZeile.Cells(24).Value Is System.DBNull.Value Then
                                SetCell(j, 24, False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                            ElseIf AktZeile.Cells(24).Value.ToString = String.Empty Then
                                SetCell(j, 24, False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                            Else
                                SetCell(j, 24, True, -99, Color.Black, Color.FromArgb(255, 255, 255))
                            End If
                        End If
                        'ProbenahmeZeit 
                        If ._LIMS.ProbenahmeZeit Then
                            If AktZeile.Cells(25).Value Is System.DBNull.Value Then
                                SetCell(j, 25, False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                            ElseIf AktZeile.Cells(25).Value.ToString = String.Empty Then
                                SetCell(j, 25, False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                            Else
                                SetCell(j, 25, True, -99, Color.Black, Color.FromArgb(255, 255, 255))
                            End If
                        End If
                        'Sampler
                        If ._LIMS.Probenehmer Then
                            If AktZeile.Cells(26).Value Is System.DBNull.Value Then
                                SetCell(j, 26, False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                            ElseIf AktZeile.Cells(26).Value.ToString = String.Empty Then
                                SetCell(j, 26, False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                            Else
                                SetCell(j, 26, True, -99, Color.Black, Color.FromArgb(255, 255, 255))
                            End If
                        End If
                        'kind of sample
                        If ._LIMS.Probetyp Then
                            If AktZeile.Cells(27).Value Is System.DBNull.Value Then
                                SetCell(j, 27, False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                            ElseIf AktZeile.Cells(27).Value.ToString = String.Empty Then
                                SetCell(j, 27, False, StopError, Color.Red, Color.FromArgb(180, 180, 180))
                            Else
                                SetCell(j, 27, True, -99, Color.Black, Color.FromArgb(255, 255, 255))
                            End If
                        End If
                    End If
                Next
            End With
            Grid1.EndEdit()
            Grid1.Invalidate()
            Grid1.Refresh()

            If StopError > 0 Then
                Return False
            Else
                ' ChangeDate2 is applied to dt only when every mandatory field is filled.
                MyParent.ChangeDate2(dt)
                Return True
            End If

        Catch ex
            WriteError("Function CheckAcronDataset", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Colours row i and cell j, writes value into the tick column and into the cell's ReadOnly
    ''' flag, and increases the ByRef counter n unless it is -99. That is why callers pass -99 for
    ''' cells that are not errors.
    ''' </summary>
    Private Sub SetCell(ByVal i As Integer, ByVal j As Integer, ByVal value As Boolean, ByRef n As Integer, ByVal Color1 As Color, ByVal Color2 As Color)
        Try
            SetRowRed(i, Color1)
            SetCellRed(i, j, Color2)
            If n > -99 Then n += 1
            Grid1.Rows(i).Cells(13).Value = value
            Grid1.Rows(i).Cells(j).ReadOnly = value
        Catch ex As Exception
            WriteError("Sub SetCell, i = " & i.ToString(CI) & ", j = " & j.ToString(CI) & ", value = " & value.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Tests whether the export folder exists. If not, it shows a message, waits 10 seconds once so
    ''' a disk can be inserted, and then tests again.
    ''' </summary>
    Private Function CheckRemovableDisk(ByVal Pfad As String) As Boolean

        Dim IsPresent As Boolean
        Dim MyMsg As String
        Dim ex As Exception

        Try
            IsPresent = System.IO.Directory.Exists(Pfad)
            If Not IsPresent Then
                MyMsg = "Der Wechseldatenträger " & Pfad & " für den Export wurde nicht gefunden! Bitte legen Sie den Wechseldatenträger " & Pfad & " ein."
                MessageBox.Show(MyMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.DoEvents()
                frmUVIS.Sleep(10000)
                Application.DoEvents()
                If Not System.IO.Directory.Exists(Pfad) Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If

        Catch ex
            WriteError("Function CheckRemovableDisk, Pfad = " & Pfad, ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Looks up the range, decimals and unit of a test in the method table, skipping deleted
    ''' entries. When nothing is found it shows an error and returns -99 bounds. After an exception
    ''' it returns the defaults 0 to 0 with one decimal.
    ''' </summary>
    Private Function Get_Sollwert(ByVal MethodenNummer As String) As Sollwert1
        Dim MyMsg As String
        Dim dr As DataRow
        Get_Sollwert = Nothing
        Get_Sollwert.bis = 0.0
        Get_Sollwert.von = 0.0
        Get_Sollwert.Stellen = 1
        Get_Sollwert.Einheit = String.Empty

        Try
            ' Quotes in the test number are doubled for the filter, the same as for sample places.
            dv_MN_Teste.RowFilter = "[Test] = '" & MethodenNummer.Trim.Replace("'", "''") & "' AND [DELETED] = False"
            If dv_MN_Teste.Count > 0 Then
                dr = dv_MN_Teste.Item(0).Row
                Get_Sollwert.von = CDbl(dr.Item("von"))
                Get_Sollwert.bis = CDbl(dr.Item("bis"))
                Get_Sollwert.Stellen = CInt(dr.Item("Dezimale"))
                Get_Sollwert.Einheit = dr.Item("Einheit").ToString
                Exit Function
            Else
                MyMsg = MyParent._lang.GetLangVal("frmIQK", "MethodeNotFound")
                MyMsg = MyMsg.Replace("XXXXX", MethodenNummer)
                MessageBox.Show(MyMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Get_Sollwert.von = -99.0
                Get_Sollwert.bis = -99.0
                Get_Sollwert.Stellen = -99
                Get_Sollwert.Einheit = String.Empty
                Exit Function
            End If

        Catch ex As Exception
            WriteError("Function GetSollwert, MethodenNummer = " & MethodenNummer, ex)
        End Try

    End Function

    ''' <summary>
    ''' Opens the report window for the current data set. An empty grid only plays an error sound.
    ''' </summary>
    Private Sub MakeReport()
        Try
            If Grid1.Rows.Count < 1 Then
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If
            MyParent.CreateIQK_Window(ds, False)
            Exit Sub
        Catch ex As Exception
            WriteError("Sub MakeReport", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and prints the daily protocol. Each row gets a status: "R" for results of zero or
    ''' less or out of range, "T" for turbidity above its limit, "20" for results in the outer fifth
    ''' of the range, and "ok" otherwise. The method file is decrypted into a temporary copy first
    ''' so the ranges can be read.
    ''' </summary>
    Private Sub MakeDailyReport(ByVal KeyControl As Boolean)
        Dim AktSollwert As Sollwert1
        Dim Zeile() As String
        Dim Wert As String
        Dim WertZ As Double
        Dim RElement As DataGridViewRow
        Dim AktItems()() As String
        Dim ProtokollTitle() As String
        Dim Tableheader As String

        Dim TruebungGemessen As Integer
        Dim TruebungSoll As Integer
        Dim Testnummer As Integer
        Dim i As Integer
        Dim CheckTestno As Boolean
        Dim ex As Exception

        Try
            ds_MethodenFile = New DataSet
            ds_MethodenFile.Locale = CI
            ' An old temporary copy is deleted so that DecryptLog writes a fresh one.
            If System.IO.File.Exists(MethodenFilePath2) Then System.IO.File.Delete(MethodenFilePath2)
            MyParent._Writer.DecryptLog(MethodenFilePath, MethodenFilePath2, False)
            MyParent._Writer.Reset_XML_Counter()
            MyParent._Writer.DS_Read_XML(MethodenFilePath2, ds_MethodenFile, System.Text.Encoding.GetEncoding("windows-1252"))

            dt_MN_Teste = ds_MethodenFile.Tables("MN_Teste")
            dv_MN_Teste = New DataView(dt_MN_Teste)
            ' kopf
            Tableheader = MyParent._lang.GetLangVal("General", "Datum") & "  :  " & SuchDatum & vbNewLine
            ' The serial number is taken from the first row, so an empty grid ends in the catch.
            Tableheader = Tableheader & MyParent._lang.GetLangVal("Photometer", "SN") & "  :  " & Grid1.Rows(0).Cells(XMLnames(11)).Value.ToString & vbNewLine
            Tableheader = Tableheader & MyParent._lang.GetLangVal("frmOnline", "Legende") & " " & MyParent._lang.GetLangVal("frmIQK", "Orange") & ", "
            Tableheader = Tableheader & MyParent._lang.GetLangVal("frmIQK", "OutOfRange1") & ", " & MyParent._lang.GetLangVal("frmIQK", "OutOfRange2") & vbNewLine

            ' Seven column titles, matching the seven entries each row gets below.
            ReDim ProtokollTitle(6)
            ProtokollTitle(0) = MyParent._lang.GetLangVal("frmStatistik", "Spalte1")
            ProtokollTitle(1) = MyParent._lang.GetLangVal("frmIQK", "Kenngroeße")
            ProtokollTitle(2) = MyParent._lang.GetLangVal("Photometer", "Ort")
            ProtokollTitle(3) = MyParent._lang.GetLangVal("XML_Photometer", "Anwender")
            ProtokollTitle(4) = MyParent._lang.GetLangVal("XML_Photometer", "Wert")
            ProtokollTitle(5) = MyParent._lang.GetLangVal("Photometer", "Bemerkung")
            ProtokollTitle(6) = MyParent._lang.GetLangVal("frmProbenwechsler", "Status")

            ReDim AktItems(Grid1.RowCount - 1)

            For i = 0 To Grid1.RowCount - 1
                AktItems(i) = New String(6) {}
            Next
            AktItems.Initialize()

            ' Holds test numbers already known to have no usable range, so Get_Sollwert (and its
            ' error message) is not called again for them.
            Dim MyTestnos As New Hashtable

            For i = 0 To Grid1.RowCount - 1
                RElement = Grid1.Rows(i)
                AktItems(i)(0) = RElement.Cells(XMLnames(0)).Value.ToString 'Testnummer
                AktItems(i)(1) = RElement.Cells(XMLnames(1)).Value.ToString 'Versuchsname
                AktItems(i)(2) = RElement.Cells(XMLnames(2)).Value.ToString 'Probenort
                AktItems(i)(3) = RElement.Cells(XMLnames(10)).Value.ToString 'Anwender
                AktItems(i)(4) = RElement.Cells(XMLnames(6)).Value.ToString & " " & RElement.Cells(XMLnames(7)).Value.ToString 'Ergebnis + Einheit
                AktItems(i)(5) = RElement.Cells(XMLnames(8)).Value.ToString 'Bemerkung
                ' The result is read as a number for the status checks, while the displayed text
                ' keeps its unit.
                WertZ = CDbl(RElement.Cells(XMLnames(6)).Value)
                Wert = String.Empty
                If WertZ <= 0 Then Wert = "R"
                ' Empty turbidity cells are set to 0 in the grid itself, so that they count as not
                ' exceeded.
                If RElement.Cells(XMLnames(22)).Value Is System.DBNull.Value Then RElement.Cells(XMLnames(22)).Value = 0
                If RElement.Cells(XMLnames(23)).Value Is System.DBNull.Value Then RElement.Cells(XMLnames(23)).Value = 0
                AktSollwert = Nothing
                AktSollwert.von = -99.0
                AktSollwert.bis = -99.0
                TruebungGemessen = CInt(RElement.Cells(XMLnames(22)).Value)
                TruebungSoll = CInt(RElement.Cells(XMLnames(23)).Value)
                If TruebungGemessen > TruebungSoll Then
                    Wert = Wert & "T"
                End If


                ' Only test numbers 1 to 198 and 800 to 899 are looked up. Val reads the leading
                ' number, so "12 A" counts as 12.
                Testnummer = CInt(Val(AktItems(i)(0)))
                CheckTestno = False
                If Testnummer > 0 And Testnummer < 199 Then
                    CheckTestno = True
                ElseIf Testnummer > 799 And Testnummer < 900 Then
                    CheckTestno = True
                End If

                If Not MyTestnos.ContainsKey(AktItems(i)(0)) And CheckTestno Then
                    AktSollwert = Get_Sollwert(AktItems(i)(0))
                End If
                ' Example with range 2 to 6: the middle is 4 and Diff is (4 × 0.8 + 2) − 4 = 1.2.
                ' A result of 5.5 lies outside 2.8 to 5.2 and gets "20", while 6.5 is out of range
                ' and gets "R" only.
                If AktSollwert.von > 0.0 And AktSollwert.bis > 0.0 Then
                    If WertZ < AktSollwert.von Or WertZ > AktSollwert.bis Then
                        If Wert.IndexOf("R", StringComparison.Ordinal) < 0 Then Wert = Wert & "R"
                    End If

                    Dim AktSollMitte As Double = ((AktSollwert.bis - AktSollwert.von) / 2) + AktSollwert.von
                    Dim Diff As Double = (((AktSollwert.bis - AktSollwert.von) * 0.8) + AktSollwert.von) - AktSollMitte
                    If WertZ < AktSollMitte - Diff Or WertZ > AktSollMitte + Diff Then
                        If Wert.IndexOf("R", StringComparison.Ordinal) < 0 Then Wert = Wert & "20"
                    End If

                Else
                    ' Test numbers without a usable range are remembered here. Numbers with a
                    ' valid range are never added, so they are looked up again for each of their
                    ' rows.
                    If Not MyTestnos.ContainsKey(AktItems(i)(0)) Then MyTestnos.Add(AktItems(i)(0), i)
                End If
                If Wert = String.Empty Then Wert = "ok"
                AktItems(i)(6) = Wert
            Next

            ' The Ctrl state from cmdBericht_Click goes to Print_Protocol as its last argument.
            If KeyControl Then
                MyParent.Print_Protocol(Tableheader, ProtokollTitle, AktItems, Me.Text, True)
            Else
                MyParent.Print_Protocol(Tableheader, ProtokollTitle, AktItems, Me.Text, False)
            End If
        Catch ex
            WriteError("Sub MakeDailyReport", ex)
        End Try
    End Sub

#End Region

#Region "Quariria DAtenbank"
    ''' <summary>
    ''' Adds dt to the database in the listed modes whenever it has rows. Modes 15 and 16 are not
    ''' listed, so data shown from the database is not stored again.
    ''' </summary>
    Friend Sub CheckQuaririaData()
        Dim ex As Exception
        Try
            If Is_Online = 0 Or Is_Online = 1 Or Is_Online = 13 Or Is_Online = 8 Or Is_Online = 5 Or Is_Online = 12 Or Is_Online = 11 Or Is_Online = 2 Or Is_Online = 10 Then

                If dt Is Nothing Then ' 25.03.2015
                    MyParent._Writer.Save_Message = " --- frmOnline, Sub CheckQuaririaData, table dt is nothing!"
                    Exit Sub
                End If
                Application.UseWaitCursor = True
                If dt.Rows.Count > 0 Then MyParent._Quariria_DB_Manager.Add_To_Quariria_Database(dt)
                Application.UseWaitCursor = False
            End If

        Catch ex
            WriteError("Sub CheckQuaririaData", ex)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Fills the list with each distinct, non-empty user name of the grid, so that deleting or
    ''' keeping data can be limited to one user.
    ''' </summary>
    Private Sub FillUserName()
        Dim DefinedUserList As Hashtable = Nothing
        Dim Anwenderspalte As String
        Dim I As Integer
        Dim User As String
        Dim myLang As String
        Dim ex As Exception

        Try
            If Grid1.Rows.Count <= 0 Then Exit Sub
            DefinedUserList = New Hashtable
            lstFillUserName.Items.Clear()

            Anwenderspalte = XMLnames(10)
            ' When the grid has no column with the current name, the user column name in the
            ' database's language is tried.
            If Not Grid1.Columns.Contains(Anwenderspalte) Then
                myLang = MyParent._Quariria_DB_Manager.Get_Database_Language
                Anwenderspalte = MyParent._lang.GetLangVal("XML_Photometer", "Anwender", myLang)
            End If

            For I = 0 To Grid1.Rows.Count - 1
                Try
                    User = Grid1.Rows(I).Cells(Anwenderspalte).Value.ToString.Trim
                    ' The hashtable is used only for its values: a name is listed the first time
                    ' it appears, keyed by its row.
                    If User <> String.Empty AndAlso Not DefinedUserList.ContainsValue(User) Then
                        DefinedUserList.Add(I, User)
                        lstFillUserName.Items.Add(User)
                    End If
                Catch ex
                    WriteError("Sub FillUserName(I)", ex)
                End Try
            Next

        Catch ex
            WriteError("Sub FillUserName(II)", ex)
        Finally
            If DefinedUserList IsNot Nothing Then
                DefinedUserList.Clear()
                DefinedUserList = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Asks for confirmation and deletes either the whole memory or one user's measurements,
    ''' depending on the list selection. It returns True only when the instrument replied and
    ''' reports its status as good. Every outcome is shown to the user and logged.
    ''' </summary>
    Private Function DeleteMemory() As Boolean
        Dim Nachricht As String = String.Empty
        Dim MyResult As Integer = -11
        Dim ex As Exception

        Try

            If lstFillUserName.SelectedIndex = -1 Then
                Nachricht = MyParent._lang.GetLangVal("frmOnline", "MessageBox Loeschen")
            Else
                Nachricht = MyParent._lang.GetLangVal("frmOnline", "MessageBox Loeschen2")
                Nachricht = Nachricht.Replace("XXXXX", lstFillUserName.Text.Trim)
            End If

            MyResult = MessageBox.Show(Nachricht, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Hand)
            ' Answering No returns False without contacting the instrument.
            If MyResult = System.Windows.Forms.DialogResult.Yes Then
                If lstFillUserName.SelectedIndex = -1 Then
                    Nachricht = MyParent._Com1.DelMem
                Else
                    Nachricht = MyParent._Com1.DelMessungUser(lstFillUserName.Text.Trim)
                End If
                ' The deletion counts as done only with a non-empty reply and a good COM status.
                ' Anything else is reported as a photometer error.
                If Nachricht <> String.Empty And MyParent._Com1.Status Then
                    If lstFillUserName.SelectedIndex = -1 Then
                        Nachricht = MyParent._lang.GetLangVal("frmOnline", "MessageBox Geloescht")
                    Else
                        Nachricht = MyParent._lang.GetLangVal("frmOnline", "MessageBox Geloescht2")
                        Nachricht = Nachricht.Replace("XXXXX", lstFillUserName.Text.Trim)
                    End If
                    MyResult = MessageBox.Show(Nachricht, MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    MyParent._Writer.Save_Message = "   --- photometer memory deleted"
                    Nachricht = " --- photometer memory deleted by user " & MyParent._MN_User.User_Name
                    MyParent._Log_Writer.WriteLog(Nachricht, 3, 1020)
                    Return True
                Else
                    Nachricht = MyParent._lang.GetLangVal("General", "PhotometerError")
                    MyResult = MessageBox.Show(Nachricht, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    MyParent._Log_Writer.WriteLog(" --- photometer error occured", 0, 1080)
                    Return False
                End If
            End If
        Catch ex
            WriteError("Function DeleteMemory", ex)
            Return False
        End Try
        Return False
    End Function
#End Region

#Region "Eventhandler DataGrid"
    ''' <summary>
    ''' When one row is added, its header shows the running number, so the fifth row reads "5".
    ''' </summary>
    Private Sub Grid1_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles Grid1.RowsAdded
        Dim Ex As Exception
        Try
            If e.RowCount = 1 Then
                Grid1.Rows(Grid1.Rows.Count - 1).HeaderCell.Value = Grid1.Rows.Count.ToString(CI)
            End If
            Exit Sub
        Catch Ex
            WriteError("Sub DataGrid_RowsAdded", Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking the tick header toggles all ticks. Any other header sorts the grid by that
    ''' column, ascending.
    ''' </summary>
    Private Sub Grid1_ColumnHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Grid1.ColumnHeaderMouseDoubleClick
        Dim I As Integer
        Dim ex As Exception
        Try
            If e.ColumnIndex <> 13 Then
                SortDatagrid(e.ColumnIndex)
                Exit Sub
            End If

            If IsSelectAll Then
                IsSelectAll = False
            Else
                IsSelectAll = True
            End If

            For I = 0 To Grid1.Rows.Count - 1
                Grid1.Rows(I).Cells(13).Value = IsSelectAll
            Next

            Exit Sub
        Catch ex
            WriteError("Sub DataGrid_ColumnHeaderMouseDoubleClick", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sorts ascending by the given column and colours the rows again, because the row order has
    ''' changed.
    ''' </summary>
    Private Sub SortDatagrid(ByVal Col As Integer)
        Try
            Grid1.Sort(Grid1.Columns(Col), System.ComponentModel.ListSortDirection.Ascending)
            SetDatagridColor()
        Catch ex As Exception
            WriteError("Sub SortDatagrid, Col = " & Col.ToString(CI), ex)

        End Try

    End Sub

    ''' <summary>
    ''' Ticking "do not split" clears the sort boxes. IsSystem and IsActivated keep the code's own
    ''' changes and the settings made during Load from doing this.
    ''' </summary>
    Private Sub chkNichtTrennen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNichtTrennen.CheckedChanged
        If IsSystem Then Exit Sub
        If Not IsActivated Then Exit Sub
        If chkNichtTrennen.Checked Then ClearCheckBoxen()
    End Sub

    ''' <summary>
    ''' Ticking a sort box clears "do not split" and sorts by that column, here the sample place.
    ''' When CheckCheckboxen refuses, the box is unticked under IsSystem so this handler does not
    ''' run again.
    ''' </summary>
    Private Sub chkProbenort_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProbenort.CheckedChanged
        Try
            If IsSystem Then Exit Sub
            If Not IsActivated Then Exit Sub
            If chkProbenort.Checked Then
                If chkNichtTrennen.Checked Then chkNichtTrennen.Checked = False
                If CheckCheckboxen() Then
                    SortDatagrid(2)
                Else
                    IsSystem = True
                    chkProbenort.Checked = False
                    IsSystem = False
                End If
            End If

        Catch ex As Exception
            WriteError("Sub chkProbenort_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as chkProbenort_CheckedChanged, sorting by test number (column 0).
    ''' </summary>
    Private Sub chkTestnummer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTestnummer.CheckedChanged
        Try

            If IsSystem Then Exit Sub
            If Not IsActivated Then Exit Sub
            If chkTestnummer.Checked Then
                If chkNichtTrennen.Checked Then chkNichtTrennen.Checked = False
                If CheckCheckboxen() Then
                    SortDatagrid(0)
                Else
                    IsSystem = True
                    chkTestnummer.Checked = False
                    IsSystem = False
                End If
            End If

        Catch ex As Exception
            WriteError("Sub chkTestnummer_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as chkProbenort_CheckedChanged, sorting by date (column 3).
    ''' </summary>
    Private Sub chkDatum_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDatum.CheckedChanged
        Try

            If IsSystem Then Exit Sub
            If Not IsActivated Then Exit Sub
            If chkDatum.Checked Then
                If chkNichtTrennen.Checked Then chkNichtTrennen.Checked = False
                If CheckCheckboxen() Then
                    SortDatagrid(3)
                Else
                    IsSystem = True
                    chkDatum.Checked = False
                    IsSystem = False
                End If
            End If

        Catch ex As Exception
            WriteError("Sub chkDatum_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as chkProbenort_CheckedChanged, sorting by user (column 10).
    ''' </summary>
    Private Sub chkAnwender_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAnwender.CheckedChanged
        Try

            If IsSystem Then Exit Sub
            If Not IsActivated Then Exit Sub
            If chkAnwender.Checked Then
                If chkNichtTrennen.Checked Then chkNichtTrennen.Checked = False
                If CheckCheckboxen() Then
                    SortDatagrid(10)
                Else
                    IsSystem = True
                    chkAnwender.Checked = False
                    IsSystem = False
                End If
            End If

        Catch ex As Exception
            WriteError("Sub chkAnwender_CheckedChanged", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Allows at most three sort boxes, because GetSortColumns has three slots. A fourth box clears
    ''' all of them, sets "do not split" and returns False.
    ''' </summary>
    Private Function CheckCheckboxen() As Boolean
        Dim I As Integer = 0
        If chkProbenort.Checked Then I += 1
        If chkAnwender.Checked Then I += 1
        If chkDatum.Checked Then I += 1
        If chkTestnummer.Checked Then I += 1

        If I > 3 Then
            ClearCheckBoxen()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs under IsSystem, so changing the boxes here triggers no sorting in their handlers.
    ''' </summary>
    Private Sub ClearCheckBoxen()
        IsSystem = True
        chkProbenort.Checked = False
        chkTestnummer.Checked = False
        chkDatum.Checked = False
        chkAnwender.Checked = False
        chkNichtTrennen.Checked = True
        IsSystem = False
    End Sub

    ''' <summary>
    ''' Formats the result cells again after sorting, using each row's decimal count from column 12.
    ''' </summary>
    Private Sub Grid1_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.Sorted
        Dim i As Integer
        Dim ex As Exception

        Try
            For i = 0 To Grid1.Rows.Count - 1
                Grid1.Rows(i).Cells(6).Style.Format = "##" & frmUVIS.GetDecimalFormat(CInt(Grid1.Rows(i).Cells(12).Value))
            Next
            Exit Sub
        Catch ex
            WriteError("Sub DataGrid_Sorted", ex)
        End Try

    End Sub
#End Region

#Region "Eventhandler Focus"
    ''' <summary>
    ''' After confirmation, removes from dt every row that belongs to another user, then disables
    ''' the list so that the choice is made once.
    ''' </summary>
    Private Sub lstFillUserName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFillUserName.SelectedIndexChanged
        Try
            If Not IsActivated Then Exit Sub
            Dim MyMsg As String
            MyMsg = MyParent._lang.GetLangVal("frmOnline", "DeleteUserData")
            MyMsg = MyMsg.Replace("XXXXXX", lstFillUserName.SelectedItem.ToString)
            Dim Answer As Integer = MessageBox.Show(MyMsg, MyParent._lang.GetLangVal("General", "MessageBox Warnung"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If Answer = System.Windows.Forms.DialogResult.Yes Then
                Dim dtr As DataRow
                Dim MyResult As String
                ' Rows are removed from the end toward the start, so the indexes still to be
                ' visited stay valid.
                For i As Integer = dt.Rows.Count - 1 To 0 Step -1
                    dtr = dt.Rows.Item(i)
                    If lstFillUserName.SelectedItem.ToString.Trim <> dtr.Item(XMLnames(10)).ToString.Trim Then
                        dt.Rows.Remove(dtr)
                    End If
                Next
                MyResult = " --- user " & MyParent._MN_User.User_Name & " selected QUARIRIA® data for user " & lstFillUserName.SelectedItem.ToString
                MyParent._Log_Writer.WriteLog(MyResult, 3, 2000)
                Grid1.Refresh()
                lstFillUserName.Enabled = False
            End If
        Catch ex As Exception
            WriteError("Sub lstFillUserName_SelectedIndexChanged", ex)
        End Try

    End Sub

#End Region

End Class
