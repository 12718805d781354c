' Sending results to a LIMS: the LIMS window (System > Settings > LIMS, frmDBLIMS) filled in as an
' administrator does it, then results of the stand-in photometer's memory (Measure > Read memory) sent
' with the LIS button of the result table (frmOnline -> clsSendToLIMS, clsDB, clsLimsFileChecker).
<Collection("Programm")>
Public Class LimsTests
    Implements IDisposable

    ''' <summary>
    ''' Root folder for the exported files. Each test works in its own subfolder, which Leer
    ''' recreates empty, so files left by an earlier test or run never reach an assertion.
    ''' </summary>
    Private Shared ReadOnly Ordner As String = Path.Combine(Application.StartupPath, "lims")
    ''' <summary>The records of Einstellen for the results of Ergebnisse at places P1 and P2.</summary>
    Private Shared ReadOnly Satz1 As String = Chr(2) & "0121;P1;1;mg/l NH4-N" & Chr(3) & vbCrLf
    Private Shared ReadOnly Satz2 As String = Chr(2) & "0121;P2;1;mg/l NH4-N" & Chr(3) & vbCrLf

    <Fact>
    Public Sub WindowShowsTheSavedSettingsAgainAndClosesWithoutQuestion()
        Dim f As frmUVIS = Main()
        ' Saves a file export with baud index 3, then reopens the window to check that every saved
        ' value comes back.
        Einstellen(f, Sub(d)
                          d.chkUseFile.Checked = True
                          d.txtDateipfad.Text = Ordner
                          d.txtDateiname.Text = "window.txt"
                          d.lstBaudrate.SelectedIndex = 3
                      End Sub)
        ' Collects the text of every message box shown while the window is open; the final
        ' Assert.Empty requires that closing an unchanged window asks nothing.
        Dim Texte As New List(Of String)
        Auf(Sub()
                f.mnLIMS2.PerformClick()
                Dim d As frmDBLIMS = f.MdiChildren.OfType(Of frmDBLIMS).Single
                ' Started before any assertion, so a message box raised by the window is answered
                ' and recorded instead of blocking the UI thread.
                Dim t As Windows.Forms.Timer = Antworte(Texte)
                Try
                    Assert.True(d.chkUseFile.Checked)
                    Assert.False(d.chkUseTCPIP.Checked)
                    Assert.Equal("window.txt", d.txtDateiname.Text)
                    Assert.Equal("9600", d.lstBaudrate.Text)
                    Assert.Equal(";", d.lstTrennzeichen.Text)
                    ' The expected flags follow from Einstellen: it deselects all rows, then ticks
                    ' rows 0, 2, 6 and 7, so rows 1 and 8 must read False.
                    d.TabControl1.SelectedTab = d.TabPage2
                    Assert.Equal({True, False, True, True, True, False}, {0, 1, 2, 6, 7, 8}.Select(Function(i) CBool(d.GridLIMS1.Rows(i).Cells(1).Value)))
                Finally
                    ' Runs in Finally so that the window closes and the timer stops even when an
                    ' assertion fails; the next Einstellen needs exactly one frmDBLIMS for its
                    ' Single lookup.
                    d.cmdBeenden.PerformClick()
                    t.Stop()
                End Try
                ' IsDisposed shows that Beenden closed the window at once rather than waiting on a
                ' question.
                Assert.True(d.IsDisposed)
            End Sub)
        Assert.Empty(Texte)
    End Sub

    <Fact>
    Public Sub FileModeWritesTheRecordsAndHoldsTheNextExportUntilTheLimsTakesTheFile()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = Leer("file")
        Einstellen(f, Sub(d)
                          d.chkUseFile.Checked = True
                          d.txtDateipfad.Text = Pfad
                          d.txtDateiname.Text = "results.txt"
                      End Sub)
        ' Einstellen turns chkSingleData off, so both places end up as two records in one file.
        Senden(Ergebnisse(f, "P1", "P2"))
        Dim Datei As String = Path.Combine(Pfad, "results.txt")
        Assert.Equal(Satz1 & Satz2, File.ReadAllText(Datei))
        ' The label stays visible while the written file is still present; Warte polls for about
        ' 15 seconds.
        Assert.True(Warte(Function() Auf(Function() f.ToolStripStatusLabel19.Visible)), "no E while the file waits")
        Dim Texte As List(Of String) = Senden(Ergebnisse(f, "P3"))
        Assert.Contains(Auf(Function() f._lang.GetLangVal("frmOnline", "SendMemNotToLIMS")), Texte)
        Assert.Equal(Satz1 & Satz2, File.ReadAllText(Datei))
        ' Deletes the file as a LIMS would and waits for the watch timer to stop; only then must
        ' the label be hidden.
        Uebernehmen(f, Datei)
        Assert.False(Auf(Function() f.ToolStripStatusLabel19.Visible))
    End Sub

    ''' <summary>
    ''' Online measuring with single rows: each measurement goes out at the next tick of the result
    ''' window's timer. The ticks are given here on the window's thread while its timer runs (its
    ''' interval is long, so no other tick comes: the timer's pool thread is not served in the long
    ''' shared test run).
    ''' </summary>
    <Fact>
    Public Sub OnlineMeasurementsGoOutSinglyAtTheNextTick()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = Leer("online")
        Einstellen(f, Sub(d)
                          d.chkUseFile.Checked = True
                          d.txtDateipfad.Text = Pfad
                          d.txtDateiname.Text = "results.txt"
                          d.chkSingleData.Checked = True
                          d.txtTimerInterval.Text = "3600"
                      End Sub)
        ' Connects the photometer and clears its memory without measuring; the loop below measures
        ' one place at a time.
        Messplatz(f)
        Dim Datei As String = Path.Combine(Pfad, "results.txt")
        ' One entry per tick after a measurement; its count also says how many rows Grid1 has
        ' already shown.
        Dim Inhalt As New List(Of String)
        ' Created through Auf, so the Windows Forms timer ticks on the window thread, where
        ' message boxes appear.
        Dim t As Windows.Forms.Timer = Auf(Function() Antworte(New List(Of String)))
        Dim o As frmOnline = Auf(Function()
                                     f.mnOnline.PerformClick()
                                     Return f.MdiChildren.OfType(Of frmOnline).Single
                                 End Function)
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' Reads the private _Uhr timer and calls Uhr_Elapsed by reflection. It does so only while
        ' that timer is enabled, so a call does what a real tick would, but on the UI thread.
        Dim Ticken As Action = Sub() Auf(Sub()
                                              If CType(GetType(frmOnline).GetField("_Uhr", Flags).GetValue(o), Timers.Timer).Enabled Then
                                                  GetType(frmOnline).GetMethod("Uhr_Elapsed", Flags).Invoke(o, {Nothing, Nothing})
                                              End If
                                          End Sub)
        Try
            ' A tick before any measurement; nothing is recorded from it, so Inhalt holds only the
            ' ticks that follow a measurement.
            Ticken()
            For Each Ort As String In {"P1", "P2"}
                Tastatur(Ort)
                ' Waits until the table has one row more than the records collected so far. The
                ' result is ignored: a row that never arrives shows up as wrong content at the
                ' end.
                Warte(Function() Auf(Function() o.Grid1.Rows.Count) > Inhalt.Count)
                Ticken()
                ' A missing file is recorded as an empty string, so the final Equal reports the
                ' difference instead of throwing here.
                Inhalt.Add(If(File.Exists(Datei), File.ReadAllText(Datei), String.Empty))
                ' Deleting the file stands for the LIMS taking it; otherwise the waiting file
                ' would hold back the next single record, as in the file-mode test.
                If File.Exists(Datei) Then File.Delete(Datei)
            Next
        Finally
            ' Stops the run, then closes the table. Both happen in Finally, so no frmOnline is
            ' left for a later Single lookup.
            Auf(Sub() o.cmdAbbrechen.PerformClick())
            Auf(Sub() o.Close())
            Auf(Sub() t.Stop())
        End Try
        ' The file is already gone, but the watch timer must still stop before the next test.
        Uebernehmen(f, Datei)
        ' Each entry holding exactly one record shows that the measurements left one by one.
        Assert.Equal({Satz1, Satz2}, Inhalt)
    End Sub

    <Fact>
    Public Sub SerialModeSendsTheRecordsOnTheLine()
        Dim f As frmUVIS = Main()
        Dim Empfangen As String = Path.Combine(Leer("com"), "received.bin")
        Dim Link As String = Path.Combine(Application.StartupPath, "COM9")
        ' The LIMS end of the line: a pseudo-terminal linked as COM9 that socat copies into a file.
        Using Leitung As Process = Process.Start(New ProcessStartInfo("socat", "-u PTY,link=" & Link & ",raw,echo=0,ignoreeof OPEN:" & Empfangen & ",creat,trunc") With {.UseShellExecute = False})
            Try
                ' The link must exist before the settings window opens the port.
                Assert.True(Warte(Function() File.Exists(Link)), "no COM9")
                ' A pseudo-terminal keeps no parity: Mono's second Open of it with parity fails.
                Einstellen(f, Sub(d)
                                  d.chkUseCOM.Checked = True
                                  ' The records reach the file only if this index selects the port
                                  ' linked as COM9.
                                  d.lstCOMPort.SelectedIndex = 8
                                  d.lstBaudrate.SelectedIndex = 5
                                  d.lstParitaet.SelectedIndex = 2
                              End Sub)
                Senden(Ergebnisse(f, "P1", "P2"))
                ' Waits for at least as many bytes as both records; the exact Equal then also
                ' fails on any extra bytes.
                Assert.True(Warte(Function() File.ReadAllText(Empfangen).Length >= (Satz1 & Satz2).Length))
                Assert.Equal(Satz1 & Satz2, File.ReadAllText(Empfangen))
            Finally
                ' Ends socat even when an assertion fails; Using then disposes the Process object.
                Leitung.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TcpModeSendsTheRecordsToTheServer()
        Dim f As frmUVIS = Main()
        ' Port 0 lets the system pick a free port, which is read back into txtTCP_Port.
        Dim Server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Dim Daten As New Text.StringBuilder
        Server.Start()
        ' The LIMS server: every connection's bytes into Daten (the window and the table connect).
        Dim Lauscher As New Thread(Sub()
                                       Try
                                           Do
                                               Dim Client As Net.Sockets.TcpClient = Server.AcceptTcpClient()
                                               ' One reader per connection, so a connection that
                                               ' stays open does not keep later ones from being
                                               ' read.
                                               Dim Leser As New Thread(Sub()
                                                                           Dim Puffer(1023) As Byte
                                                                           Dim n As Integer
                                                                           Try
                                                                               Do
                                                                                   ' Read returns 0 when the peer closes; that empty
                                                                                   ' chunk is appended harmlessly and ends the loop.
                                                                                   n = Client.GetStream.Read(Puffer, 0, Puffer.Length)
                                                                                   ' The readers append concurrently, and the test
                                                                                   ' thread reads Daten under the same lock.
                                                                                   SyncLock Daten
                                                                                       Daten.Append(Text.Encoding.ASCII.GetString(Puffer, 0, n))
                                                                                   End SyncLock
                                                                               Loop While n > 0
                                                                           Catch
                                                                           End Try
                                                                       End Sub) With {.IsBackground = True}
                                               Leser.Start()
                                           Loop
                                       Catch
                                       End Try
                                   End Sub) With {.IsBackground = True}
        Lauscher.Start()
        Try
            Einstellen(f, Sub(d)
                              d.chkUseTCPIP.Checked = True
                              d.txtServer.Text = "localhost"
                              d.txtTCP_Port.Text = CType(Server.LocalEndpoint, Net.IPEndPoint).Port.ToString
                          End Sub)
            Senden(Ergebnisse(f, "P1", "P2"))
            Assert.True(Warte(Function() Daten.Length >= (Satz1 & Satz2).Length))
            SyncLock Daten
                Assert.Equal(Satz1 & Satz2, Daten.ToString)
            End SyncLock
        Finally
            ' Stopping the listener ends the accept loop, as its background thread does not keep
            ' the process alive.
            Server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseModeInsertsTheMappedColumns()
        Dim f As frmUVIS = Main()
        ' TickCount makes the place unique to this run, so the query finds only this test's row
        ' and the DELETE removes only it.
        Dim Ort As String = "db" & Environment.TickCount.ToString
        ' The local MariaDB of .ci/run, chosen on the database page as a user does it.
        Einstellen(f, Sub(d)
                          d.chkUseDataBase.Checked = True
                          d.TabControl1.SelectedTab = d.TabPage6
                          d.rbtODBC.Checked = True
                          d.lstConnection.SelectedIndex = 2
                          d.txtServerName.Text = "localhost"
                          ' Each value is entered and then confirmed with its own button, in the
                          ' order a user follows.
                          d.cmdServer_Name.PerformClick()
                          d.txtDatabase.Text = "quariria_uvvis"
                          d.cmdDB_Name.PerformClick()
                          d.txtUser.Text = "garravio"
                          d.cmdUser_Name.PerformClick()
                          d.txtPassword.Text = "garravio"
                          d.cmdPassword.PerformClick()
                          d.cmdConnect.PerformClick()
                          ' The test goes on to the table and mapping only with the connect
                          ' indicator LimeGreen.
                          Assert.Equal(Drawing.Color.LimeGreen, d.PictureBox1.BackColor)
                          d.txtTable.Text = "measurements"
                          d.cmdTable_Name.PerformClick()
                          Zuordnen(d, "Nummer", 0)
                          Zuordnen(d, "Ort", 2)
                          Zuordnen(d, "Wert", 6)
                      End Sub)
        Senden(Ergebnisse(f, Ort))
        ' Uses the connection string the program built, so the check reads the very database that
        ' was written to.
        Using c As New Odbc.OdbcConnection(Auf(Function() f._DB_Connection.ConnectionString)),
              q As New Odbc.OdbcCommand("SELECT Nummer, Wert, Name FROM measurements WHERE Ort = ?", c),
              l As New Odbc.OdbcCommand("DELETE FROM measurements WHERE Ort = ?", c)
            ' ODBC binds the ? placeholders by position, not by the name passed to AddWithValue.
            q.Parameters.AddWithValue("Ort", Ort)
            l.Parameters.AddWithValue("Ort", Ort)
            c.Open()
            Using r As Odbc.OdbcDataReader = q.ExecuteReader
                Assert.True(r.Read)
                ' The number stays the string "0121" with its leading zero; Wert is 1.0, that is 2
                ' × 0.5.
                Assert.Equal("0121", r.GetString(0))
                Assert.Equal(1.0, r.GetDouble(1))
                Assert.True(r.IsDBNull(2))
                ' A second Read returning False shows that exactly one row was inserted.
                Assert.False(r.Read)
            End Using
            ' Removes the test row so the table does not grow between runs.
            l.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Results the database does not take (here it refuses the password) stay in the photometer's memory.</summary>
    <Fact>
    Public Sub DatabaseModeKeepsTheMemoryWhenTheDatabaseRefusesTheResults()
        Dim f As frmUVIS = Main()
        Dim Ort As String = "dbx" & Environment.TickCount.ToString
        Einstellen(f, Sub(d)
                          d.chkUseDataBase.Checked = True
                          d.TabControl1.SelectedTab = d.TabPage6
                          d.rbtODBC.Checked = True
                          d.lstConnection.SelectedIndex = 2
                          d.txtServerName.Text = "localhost"
                          d.cmdServer_Name.PerformClick()
                          d.txtDatabase.Text = "quariria_uvvis"
                          d.cmdDB_Name.PerformClick()
                          d.txtUser.Text = "garravio"
                          d.cmdUser_Name.PerformClick()
                          d.txtPassword.Text = "garravio"
                          d.cmdPassword.PerformClick()
                          d.txtTable.Text = "measurements"
                          d.cmdTable_Name.PerformClick()
                          Zuordnen(d, "Ort", 2)
                          ' Changing the password after mapping means the saved settings carry the
                          ' refused password, so the send fails.
                          d.txtPassword.Text = "changed"
                          d.cmdPassword.PerformClick()
                      End Sub)
        ' Messplatz cleared the memory before this place was measured, so only Ort's result can
        ' remain.
        Senden(Ergebnisse(f, Ort))
        Dim t As Windows.Forms.Timer = Auf(Function() Antworte(New List(Of String)))
        Dim o As frmOnline = Auf(Function()
                                     ' Reads the memory again into a new table; Messplatz is not
                                     ' called here, so nothing clears it.
                                     f.mnOffline.PerformClick()
                                     Return f.MdiChildren.OfType(Of frmOnline).Single
                                 End Function)
        Try
            ' Exactly one row, with Ort in column 2: the refused result was kept.
            Assert.Equal({Ort}, Auf(Function() o.Grid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).ToArray))
        Finally
            Auf(Sub() o.Close())
            Auf(Sub() t.Stop())
        End Try
    End Sub

    <Fact>
    Public Sub AcronModeWritesTheVariablesOfEachResult()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = Leer("acron")
        Einstellen(f, Sub(d)
                          d.chkUseAcron.Checked = True
                          d.TabControl1.SelectedTab = d.TabPage8
                          d.txtDateiPfad2.Text = Pfad
                          d.chkACRON_Place.Checked = True
                          d.chkACRON_Type.Checked = False
                      End Sub)
        Senden(Ergebnisse(f, "P1"))
        ' Single requires exactly one file in the freshly emptied folder.
        Dim Datei As String = Directory.GetFiles(Pfad).Single
        Assert.Matches("^NUV0400_\d{4}_\d\d_\d\d_\d\d_\d\d_\d\d\.csv$", Path.GetFileName(Datei))
        Dim Zeilen As String() = File.ReadAllLines(Datei)
        ' Each line is time;variable;value. Only the first (value), second (method number) and
        ' eighth (serial number) lines are checked.
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:30;P1_AMMONIUM\.Value;1000$", Zeilen(0))
        Assert.EndsWith(";P1_AMMONIUM.MethodNumber;0121", Zeilen(1))
        Assert.EndsWith(";P1_AMMONIUM.SerialNumber;NUV0400", Zeilen(7))
    End Sub

    <Fact>
    Public Sub AdditionalFieldIsAskedForEachResultAndSent()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = Leer("additional")
        Einstellen(f, Sub(d)
                          d.chkUseFile.Checked = True
                          d.txtDateipfad.Text = Pfad
                          d.txtDateiname.Text = "results.txt"
                          d.TabControl1.SelectedTab = d.TabPage7
                          ' One additional field, named Batch in the first row of GridLIMS2.
                          d.lstAnzahl.SelectedIndex = 1
                          d.GridLIMS2.Rows(0).Cells(1).Value = "Batch"
                      End Sub)
        Dim o As frmOnline = Ergebnisse(f, "P1")
        ' Prepared before Senden, because the field is asked for during the LIS click; the answer
        ' B-17 becomes the fifth field.
        Auf(Sub() Beantworte(Of frmAddFenster)(Sub(a)
                                                   a.txtField.Text = "B-17"
                                                   a.cmdOK.PerformClick()
                                               End Sub))
        Senden(o)
        Dim Datei As String = Path.Combine(Pfad, "results.txt")
        ' Read before Uebernehmen deletes the file.
        Dim Inhalt As String = File.ReadAllText(Datei)
        Uebernehmen(f, Datei)
        Assert.Equal(Chr(2) & "0121;P1;1;mg/l NH4-N;B-17" & Chr(3) & vbCrLf, Inhalt)
    End Sub

    <Fact>
    Public Sub AlternativePlaceFromTheWindowReplacesThePlace()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = Leer("places")
        Einstellen(f, Sub(d)
                          d.chkUseFile.Checked = True
                          d.txtDateipfad.Text = Pfad
                          d.txtDateiname.Text = "results.txt"
                          d.TabControl1.SelectedTab = d.TabPage1
                          d.chkAltPlace.Checked = True
                          ' Handler for the places window that cmdAltPlaces opens: it replaces
                          ' P1's row with P1 → "Becken 1" (flag False) and closes the window, so
                          ' the click below returns.
                          Beantworte(Of Form)(Sub(e)
                                                  Dim Orte As DataTable = CType(e.Controls.OfType(Of DataGridView).Single.DataSource, DataTable)
                                                  For Each r As DataRow In Orte.Select("PLACE_NAME = 'P1'")
                                                      r.Delete()
                                                  Next
                                                  Orte.Rows.Add("P1", "Becken 1", False)
                                                  e.Close()
                                              End Sub, "Form")
                          d.cmdAltPlaces.PerformClick()
                      End Sub)
        Senden(Ergebnisse(f, "P1"))
        Dim Datei As String = Path.Combine(Pfad, "results.txt")
        Dim Inhalt As String = File.ReadAllText(Datei)
        Uebernehmen(f, Datei)
        ' Dispose only selects chkUseNothing, so the alternative place is switched off here to
        ' keep it from reaching later tests.
        Einstellen(f, Sub(d) d.chkAltPlace.Checked = False)
        Assert.Equal(Chr(2) & "0121;Becken 1;1;mg/l NH4-N" & Chr(3) & vbCrLf, Inhalt)
    End Sub

    ''' <summary>
    ''' The record is as long as the count of fields sent: a first start sends every field with
    ''' FieldCount one short of them (Initialize_LIMS), and a click on the header of the send column
    ''' sets every row; choosing four fields anew must still give records of four.
    ''' </summary>
    <Fact>
    Public Sub RecordKeepsItsFieldsWhenTheyAreChosenAnew()
        Dim f As frmUVIS = Main()
        Dim Pfad As String = Leer("fields")
        Auf(Sub()
                ' With N fields, FieldCount ends as N - 1, the state the summary describes.
                For i As Integer = 0 To f._LIMS.StandardFieldsSendTo.GetUpperBound(0)
                    f._LIMS.StandardFieldsSendTo(i) = True
                Next
                f._LIMS.FieldCount = f._LIMS.StandardFieldsSendTo.GetUpperBound(0)
            End Sub)
        Einstellen(f, Sub(d)
                          d.chkUseFile.Checked = True
                          d.txtDateipfad.Text = Pfad
                          d.txtDateiname.Text = "results.txt"
                          ' OnColumnHeaderMouseClick is protected, so it is invoked by reflection;
                          ' row index -1 marks the header of column 1.
                          GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                              Invoke(d.GridLIMS1, {New DataGridViewCellMouseEventArgs(1, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))})
                          ' Ticks the four rows after the header click; the record must still be
                          ' exactly Satz1.
                          For Each i As Integer In {0, 2, 6, 7}
                              d.GridLIMS1.Rows(i).Cells(1).Value = True
                          Next
                      End Sub)
        Senden(Ergebnisse(f, "P1"))
        Dim Datei As String = Path.Combine(Pfad, "results.txt")
        ' A missing file becomes an empty string so that the Equal reports the difference.
        Dim Inhalt As String = If(File.Exists(Datei), File.ReadAllText(Datei), String.Empty)
        Uebernehmen(f, Datei)
        Assert.Equal(Satz1, Inhalt)
    End Sub

    ''' <summary>After each test the other windows' tests find no LIMS export set.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls Dispose after each test on its own instance.
        Einstellen(Main(), Sub(d) d.chkUseNothing.Checked = True)
    End Sub

    ''' <summary>The external column Spalte gets the internal field Feld (a double-click on it).</summary>
    Private Shared Sub Zuordnen(ByVal d As frmDBLIMS, ByVal Spalte As String, ByVal Feld As Integer)
        ' Single requires the external column to be listed exactly once.
        Dim Zeile As DataGridViewRow = d.GridDB2.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("EXT_NAME").Value) = Spalte)
        d.GridDB2.ClearSelection()
        ' The current cell on the column's row marks it as the target of the double-click that
        ' follows.
        d.GridDB2.CurrentCell = Zeile.Cells(0)
        ' OnCellDoubleClick is protected, hence reflection; the arguments are column 0 of
        ' GridDB1's row Feld.
        GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(d.GridDB1, {New DataGridViewCellEventArgs(0, Feld)})
    End Sub

    ''' <summary>
    ''' Opens the LIMS window from its menu item, sets a record of four fields (number, place,
    ''' value, unit; STX ; ETX CR LF, rows collected), lets Setzen do the rest, saves with OK and
    ''' closes the window.
    ''' </summary>
    Private Sub Einstellen(ByVal f As frmUVIS, ByVal Setzen As Action(Of frmDBLIMS))
        Dim Texte As New List(Of String)
        Auf(Sub()
                f.mnLIMS2.PerformClick()
                Dim d As frmDBLIMS = f.MdiChildren.OfType(Of frmDBLIMS).Single
                Dim t As Windows.Forms.Timer = Antworte(Texte)
                Try
                    d.lstStartzeichen.SelectedIndex = 3
                    d.lstTrennzeichen.SelectedIndex = 23
                    d.lstEndezeichen.SelectedIndex = 4
                    d.lstZeilenende.SelectedIndex = 21
                    d.lstDezimaltrenner.SelectedIndex = 0
                    ' Single data, header and counter are off, so a record holds only the chosen
                    ' fields and rows are collected into one file.
                    d.chkLeereFelder.Checked = True
                    d.chkSingleData.Checked = False
                    d.chkIncludeHeader.Checked = False
                    d.chkZähler.Checked = False
                    ' Index 0 adds no additional field, which matches the four fields of Satz1.
                    d.lstAnzahl.SelectedIndex = 0
                    d.TabControl1.SelectedTab = d.TabPage2
                    ' Clears all rows first, so rows ticked by an earlier test, for example by the
                    ' header click, do not stay selected.
                    d.cmdDeselectAll.PerformClick()
                    For Each i As Integer In {0, 2, 6, 7}
                        d.GridLIMS1.Rows(i).Cells(1).Value = True
                    Next
                    ' Runs before OK so that the test's own changes are saved too.
                    Setzen(d)
                    d.cmdOK.PerformClick()
                Finally
                    ' Closes even when Setzen or OK throws; a window left open would break the
                    ' next Single lookup.
                    d.cmdBeenden.PerformClick()
                    t.Stop()
                End Try
            End Sub)
        ' The SettingsSaved text, in the program's language, must have been shown, which proves
        ' that OK saved.
        Assert.Contains(Auf(Function() f._lang.GetLangVal("frmLIMS", "SettingsSaved")), Texte)
    End Sub

    ''' <summary>
    ''' Measures a sample per place at the stand-in photometer's keypad with method 0121 (result
    ''' 2 x absorbance 0.5 = 1) and reads the memory into a new result table.
    ''' </summary>
    Private Function Ergebnisse(ByVal f As frmUVIS, ByVal ParamArray Orte() As String) As frmOnline
        ' Clears the memory first, so the table holds only the places measured here.
        Messplatz(f)
        Tastatur(Orte)
        Return Auf(Function()
                       f.mnOffline.PerformClick()
                       Return f.MdiChildren.OfType(Of frmOnline).Single
                   End Function)
    End Function

    ''' <summary>The photometer connected, with method 0121 and an empty memory.</summary>
    Private Sub Messplatz(ByVal f As frmUVIS)
        Probe("cell=10", "absorbance=0.5")
        Dim M As New frmUVIS.MethodParameter With {.MethodNumber = "0121", .MethodName = "Ammonium", .MethodType = "0",
            .CalculationType = "0", .Unit = "mg/l", .Form = "NH4-N", .Decimals = "2", .Cuvette = "10", .Correction = "0",
            .Direction = "0", .Wavelength1 = "690", .Wavelength2 = "0", .Wavelength3 = "0", .Wavelength4 = "0", .F0 = "0",
            .F1 = "2", .F2 = "0", .F3 = "0", .F4 = "0", .Range1 = "0", .Range2 = "3", .Time1 = "0", .Time2 = "0"}
        Auf(Sub()
                ' Messages raised by CheckConnection are answered while it runs; the timer then
                ' stops.
                Dim t As Windows.Forms.Timer = Antworte(New List(Of String))
                f.CheckConnection(Nothing, EventArgs.Empty)
                t.Stop()
                ' The method is set before the memory is cleared, and the keypad measurements that
                ' follow use it.
                f._Com1.SetMet(M)
                f._Com1.DelMem()
            End Sub)
    End Sub

    ''' <summary>A sample per place measured at the keypad.</summary>
    Private Sub Tastatur(ByVal ParamArray Orte() As String)
        Dim Keypad As String = Path.Combine(Geraeteordner, "keypad.txt")
        ' One keypad line per place, all with method 0121.
        File.WriteAllLines(Keypad, Orte.Select(Function(o) "measure 0121 " & o & " Tester").ToArray)
        ' Waits until the file has been taken away; the fixed pause after that gives the
        ' measurements time before the caller reads the memory.
        Warte(Function() Not File.Exists(Keypad))
        Thread.Sleep(300)
    End Sub

    ''' <summary>
    ''' Clicks the LIS button of the result table, answering Yes, runs Waehrenddessen (with the
    ''' messages so far) while the table is open, and closes the table. Returns the messages shown.
    ''' </summary>
    Private Function Senden(ByVal o As frmOnline, Optional ByVal Waehrenddessen As Action(Of List(Of String)) = Nothing) As List(Of String)
        Dim Texte As New List(Of String)
        ' Started before the click, because LIS asks a question that must be answered with Yes.
        Dim t As Windows.Forms.Timer = Auf(Function() Antworte(Texte))
        Try
            Auf(Sub() o.cmdLIS.PerformClick())
            If Waehrenddessen IsNot Nothing Then Waehrenddessen(Texte)
        Finally
            ' Close and Stop are in Finally, so a failing action leaves neither the table nor the
            ' timer behind.
            Auf(Sub() o.Close())
            Auf(Sub() t.Stop())
        End Try
        Return Texte
    End Function

    ''' <summary>The LIMS takes the file: the watch lets go of it at its next tick.</summary>
    Private Sub Uebernehmen(ByVal f As frmUVIS, ByVal Datei As String)
        If File.Exists(Datei) Then File.Delete(Datei)
        Dim t As Windows.Forms.Timer = Auf(Function() Antworte(New List(Of String)))
        ' Waits until the watch timer _Timer2 has stopped; the result is ignored, and the short
        ' pause that follows lets its last tick finish.
        Warte(Function() Not Auf(Function() f._Timer2.Enabled))
        Thread.Sleep(300)
        Auf(Sub() t.Stop())
    End Sub

    Private Shared Function Warte(ByVal Bedingung As Func(Of Boolean)) As Boolean
        ' 150 polls of 100 ms, about 15 seconds, followed by one last check; returns True as soon
        ' as the condition holds.
        For i As Integer = 1 To 150
            If Bedingung() Then Return True
            Thread.Sleep(100)
        Next
        Return Bedingung()
    End Function

    Private Shared Function Leer(ByVal Name As String) As String
        Dim Pfad As String = Path.Combine(Ordner, Name)
        ' Deletes recursively, so each test starts with an empty folder.
        If Directory.Exists(Pfad) Then Directory.Delete(Pfad, True)
        Directory.CreateDirectory(Pfad)
        Return Pfad
    End Function

    ''' <summary>Answers every message box with Yes (or its first button) and records its text, until Stop.</summary>
    Private Shared Function Antworte(ByVal Texte As List(Of String)) As Windows.Forms.Timer
        ' Ticks every 200 ms on the thread that creates the timer. A modal message box keeps
        ' pumping messages, so the ticks still come while it is open.
        Dim t As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' ToList copies the forms first, because clicking a button closes a
                               ' form and changes OpenForms during the loop.
                               For Each d As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If d.GetType.Name <> "MessageBoxForm" OrElse Not d.Visible Then Continue For
                                   Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                                   ' The text and buttons are read from the message box form's
                                   ' private fields by reflection.
                                   Texte.Add(CStr(d.GetType.GetField("msgbox_text", Flags).GetValue(d)))
                                   Dim Knoepfe As Button() = CType(d.GetType.GetField("buttons", Flags).GetValue(d), Button())
                                   Dim Ja As Button = Knoepfe.FirstOrDefault(Function(b) b IsNot Nothing AndAlso b.DialogResult = DialogResult.Yes)
                                   ' Without a Yes button, the first non-null button is clicked.
                                   If Ja Is Nothing Then Ja = Knoepfe.First(Function(b) b IsNot Nothing)
                                   Ja.PerformClick()
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

End Class
