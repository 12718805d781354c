' Tracks which serial ports the running copies of the program have claimed, using an XML
' reservation file under the data path that all copies share. Setting SetMyParent builds an empty
' table and counts the running copies. The first copy deletes any stale file, while later copies
' load it. Register_COM reloads the file, adds a row and rewrites the file, and Is_COM_Free
' answers from an in-memory map of port name to process ID. A five-second timer reloads the file
' whenever more than one copy runs, and CleanUp removes the file when this is the last copy.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.IO.Ports
Imports System.Data.OleDb
Imports System.Data.OracleClient

Friend Class clsCOM_Checker
    Implements IDisposable

    Private MyParent As frmUVIS = Nothing
    Private disposed As Boolean = False
    Private CI As System.Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Filled by CountMe with the IDs of the matching processes found on its latest run; index n
    ''' holds the n-th match.
    ''' </summary>
    Private ProzessIDs() As Integer
    Private ReservationPath As String = String.Empty
    Private dsCOM As DataSet = Nothing
    Private dtCOM As DataTable = Nothing
    Private MyProcessID As Integer = Nothing
    Private MyProcessName As String = String.Empty
    ''' <summary>
    ''' Maps port name to owning process ID and is rebuilt from the table by FillDictionary;
    ''' Is_COM_Free and Register_COM consult only this map, not the table.
    ''' </summary>
    Private dicCOM As Dictionary(Of String, Integer) = Nothing
    Private WithEvents Uhr As System.Timers.Timer = Nothing
    ''' <summary>
    ''' Guards dsCOM, dtCOM and dicCOM: the timer reloads them on a thread pool thread while the UI
    ''' thread checks and registers ports.
    ''' </summary>
    Private ReadOnly COMSperre As New Object

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            IsDisposed = disposed
        End Get
    End Property

    Friend ReadOnly Property Get_My_Process_ID() As Integer
        Get
            Get_My_Process_ID = MyProcessID
        End Get
    End Property

    ''' <summary>
    ''' Marks the object disposed whether or not disposing is set, but releases the timer, file and
    ''' table only when disposing is True, so a second Dispose does nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try

            If Not Me.disposed Then
                If disposing Then
                    CleanUp()
                    Me.disposed = True
                End If
            End If

            Me.disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    Private Sub CleanUp()
        Try

            ' The timer is stopped first so no reload can run on a pool thread while the tables
            ' are disposed below.
            Uhr.Enabled = False
            Uhr.Dispose()
            Uhr = Nothing

            Dim Anzahl As Integer = CountMe()


            ' CountMe includes this process, so a count of 1 means no other copy is running and
            ' the reservations are deleted; while other copies are alive the file stays, including
            ' this process's own rows.
            If Anzahl = 1 AndAlso IO.File.Exists(ReservationPath) Then IO.File.Delete(ReservationPath)

            ProzessIDs = Nothing

            ProzessIDs = Nothing
            ReservationPath = String.Empty

            SyncLock COMSperre
                If dtCOM IsNot Nothing Then
                    dtCOM.Dispose()

                End If
                dtCOM = Nothing

                If dsCOM IsNot Nothing Then
                    dsCOM.Dispose()


                End If

                dsCOM = Nothing
                dicCOM.Clear()
                dicCOM = Nothing
            End SyncLock

        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the class and caller names and passes the text to the parent's error log; any
    ''' failure here, for example while MyParent is still Nothing during New, is swallowed so
    ''' logging never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)

        Try

            Dim S As String = "Class clsCOM_Checker, " & Caller & vbNewLine & e.ToString

            MyParent.WriteErrorM(S, e)

        Catch

        End Try

    End Sub

    Friend Sub New()
        MyBase.New()

        Try

            MyProcessID = Process.GetCurrentProcess.Id
            MyProcessName = LCase(Process.GetCurrentProcess.ProcessName)
            dicCOM = New Dictionary(Of String, Integer)
            Uhr = New System.Timers.Timer()
            ' The file ends up at Data_Path\COM\reserved_coms.xml; the COM folder is created here
            ' so later writes need not check for it.
            ReservationPath = frmUVIS.Data_Path & "\COM"

            If IO.Directory.Exists(ReservationPath) = False Then
                IO.Directory.CreateDirectory(ReservationPath)
            End If

            ReservationPath &= "\reserved_coms.xml"


        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try

    End Sub

    Friend Property SetMyParent() As frmUVIS
        Get
            SetMyParent = MyParent
        End Get

        Set(ByVal Value As frmUVIS)
            ' MyParent must be set before CountMe or OpenDataset can log or use the parent's
            ' reader, and CreateDataset runs first so an absent file still leaves an empty COMS
            ' table to work on.
            MyParent = Value
            CreateDataset()

            Using NewStatusLabel As New ToolStripStatusLabel

                With NewStatusLabel

                    .BorderSides = ToolStripStatusLabelBorderSides.All
                    .BorderStyle = Border3DStyle.Flat

                End With


                MyParent.StatusStrip1.Items.Add(NewStatusLabel)

                ' StartAppNo is the number of running copies including this one, e.g. 2 if one
                ' copy was already open; the first copy deletes a file left by earlier runs, later
                ' copies load the others' reservations.
                StartAppNo = CountMe()

                If StartAppNo = 1 Then

                    If IO.File.Exists(ReservationPath) Then IO.File.Delete(ReservationPath)

                Else

                    OpenDataset()
                End If

                NewStatusLabel.Text = "App " & StartAppNo.ToString(CI)

                ' Every 5000 ms the Elapsed handler runs CheckPortList.
                Uhr.Interval = 5000
                Uhr.Enabled = True

            End Using
        End Set
    End Property

    Private StartAppNo As Integer = 1

    Friend ReadOnly Property Start_App_No() As Integer
        Get
            Start_App_No = StartAppNo
        End Get
    End Property

    Friend ReadOnly Property Current_App_Nos() As Integer
        Get
            Return CountMe()
        End Get
    End Property


    ''' <summary>
    ''' Counts running processes named garravio, comparing case-insensitively through LCase, and
    ''' records their IDs in ProzessIDs. If enumeration fails the error is logged and 1 is returned,
    ''' so callers then act as if this were the only copy.
    ''' </summary>
    Private Function CountMe() As Integer
        Dim Zähler As Integer = 0
        Try


            Dim Prozesse() As Process = Process.GetProcesses()

            For Each Prozess In Prozesse

                ' When this process's own name contains uvis.vshost, processes named
                ' garravio.vshost are counted as well.
                If MyProcessName.IndexOf("uvis.vshost", StringComparison.CurrentCulture) > 0 Then

                    If LCase(Prozess.ProcessName) = "garravio" Or LCase(Prozess.ProcessName) = "garravio.vshost" Then

                        ' The array grows by one per match; since Zähler restarts at 0, each call
                        ' overwrites from the start and the final size equals the count.
                        ReDim Preserve ProzessIDs(Zähler)

                        ProzessIDs(Zähler) = Prozess.Id

                        Zähler += 1

                    End If

                Else

                    If LCase(Prozess.ProcessName) = "garravio" Then

                        ReDim Preserve ProzessIDs(Zähler)

                        ProzessIDs(Zähler) = Prozess.Id

                        Zähler += 1

                    End If
                End If
            Next

            Return Zähler

        Catch ex As Exception
            WriteError("Function CountMe", ex)
        End Try

        Return 1
    End Function

    ''' <summary>
    ''' Builds an empty COMS table with invariant locale; its column names must match the file
    ''' SaveDataset writes, because OpenDataset replaces this table with the one read from disk.
    ''' </summary>
    Friend Sub CreateDataset()

        Try
            dsCOM = New DataSet
            dsCOM.Locale = CI
            dtCOM = New DataTable("COMS")
            dtCOM.Locale = CI
            dtCOM.Columns.Add("PORT_NAME", Type.GetType("System.String"))
            dtCOM.Columns.Add("USER", Type.GetType("System.String"))
            dtCOM.Columns.Add("USED_FOR", Type.GetType("System.String"))
            dtCOM.Columns.Add("PROCESS_ID", Type.GetType("System.Int32"))
            dtCOM.Columns.Add("APP_NO", Type.GetType("System.Int32"))
            dsCOM.Tables.Add(dtCOM)

        Catch ex As Exception
            WriteError("Sub CreateDataset", ex)
        End Try

    End Sub

    Private Sub OpenDataset()

        Try

            ' When the file is absent the current tables are kept and only the map is rebuilt from
            ' them.
            If IO.File.Exists(ReservationPath) Then

                dsCOM = New DataSet
                dsCOM.Locale = CI

                MyParent._Writer.Reset_XML_Counter()

                ' The file is read as windows-1252 through the parent's writer object, and its
                ' COMS table replaces dtCOM.
                MyParent._Writer.DS_Read_XML(ReservationPath, dsCOM, System.Text.Encoding.GetEncoding("windows-1252"))

                dtCOM = dsCOM.Tables("COMS")
                dtCOM.Locale = CI

            End If

            FillDictionary()

        Catch ex As Exception
            WriteError("Sub OpenDataset", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds dicCOM from every row; if a port appears in several rows, the first row's process
    ''' ID wins.
    ''' </summary>
    Private Sub FillDictionary()

        Try

            If dicCOM.Count > 0 Then dicCOM.Clear()

            Dim Row As DataRow


            Dim PortName As String

            For i As Integer = 0 To dsCOM.Tables("COMS").Rows.Count - 1

                Row = dsCOM.Tables("COMS").Rows(i)

                PortName = Row("PORT_NAME").ToString

                If dicCOM.ContainsKey(PortName) = False Then dicCOM.Add(PortName, CInt(Row("PROCESS_ID")))

            Next


        Catch ex As Exception
            WriteError("Sub FillDictionary", ex)
        End Try

    End Sub

    ''' <summary>
    ''' A port is free when no copy lists it or when this process is its listed owner. Example: with
    ''' COM3 mapped to 4120, a call from process 4120 gets True and one from process 5000 gets
    ''' False.
    ''' </summary>
    Friend Function Is_COM_Free(ByVal PortName As String) As Boolean

        SyncLock COMSperre
            If dicCOM.ContainsKey(PortName) = True Then

                Dim PID As Integer = dicCOM(PortName)

                If PID = MyProcessID Then
                    Return True
                Else
                    Return False
                End If

            End If
        End SyncLock

        Return True

    End Function

    Friend Sub Register_COM(ByVal PortName As String, ByVal User As String, ByVal UsedFor As String)
        Try

            Dim r As DataRow

            ' The shared file is read first, so ports other copies registered since the last
            ' reload stay in it. A port that is already listed is neither re-registered nor
            ' written to the file again.
            SyncLock COMSperre
                OpenDataset()
                If dicCOM.ContainsKey(PortName) = False Then

                    dicCOM.Add(PortName, MyProcessID)
                    r = dtCOM.NewRow
                    r("PORT_NAME") = PortName
                    r("USER") = User
                    r("USED_FOR") = UsedFor
                    r("PROCESS_ID") = Me.MyProcessID
                    r("APP_NO") = StartAppNo

                    dtCOM.Rows.Add(r)

                    SaveDataset()

                End If
            End SyncLock

        Catch ex As Exception
            WriteError("Sub Register_COM, PortName = " & PortName, ex)
        End Try
    End Sub

    Private Sub SaveDataset()


        Try

            ' Overwrites the file with the whole dataset and its schema, so every copy's
            ' registrations must be in dsCOM at this point, which Register_COM ensures by
            ' reloading first.
            dsCOM.WriteXml(ReservationPath, XmlWriteMode.WriteSchema)
        Catch ex As Exception
            WriteError("Sub SaveDataset", ex)
        End Try


    End Sub

    Private Sub CheckPortList()
        Try

            ' With a single copy running nothing else changes the file, so the reload is skipped.
            If CountMe() > 1 Then
                SyncLock COMSperre
                    ClearTable()
                End SyncLock
            End If

        Catch ex As Exception
            WriteError("Sub CheckPortList", ex)
        End Try


    End Sub

    ''' <summary>
    ''' Drops the tables and reloads them from the file only when the file exists; otherwise the
    ''' in-memory tables and map stay as they are.
    ''' </summary>
    Private Sub ClearTable()

        Try

            If IO.File.Exists(ReservationPath) Then

                If dtCOM IsNot Nothing Then
                    dtCOM.Dispose()
                End If

                dtCOM = Nothing

                If dsCOM IsNot Nothing Then
                    dsCOM.Dispose()
                End If

                dsCOM = Nothing

                Application.DoEvents()

                OpenDataset()

            End If

        Catch ex As Exception
            WriteError("Sub ClearTable", ex)
        End Try

    End Sub

    Private Sub Uhr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Uhr.Elapsed
        CheckPortList()
    End Sub

End Class
