' Formats measurement rows into delimited records and delivers them to a laboratory information
' system over a serial port, a TCP socket or a file, and writes database rows and ACRON-style CSV
' exports. The caller first assigns the parent form, which opens the configured transport. It then
' passes a data array and calls SendData. CreateRecord trims and truncates the fields, FillRow
' lays them out by configured position, and the finished line is either sent at once through
' SendRecord or buffered in AllData until SendAllRecords sends the whole batch. In TCP mode a
' background thread started at connection time keeps storing the last reply in LastReceived.
' Disposing closes the socket, the serial port and that thread.
Imports System.Threading
Imports System.Net.Sockets
Imports System.Net
Imports System.IO
Imports System.IO.Ports
Imports System.Globalization
Imports System.Data.OleDb
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.Odbc

''' <summary>
''' Callers must assign SetMyParent before anything else, because every formatting and sending step
''' reads its configuration from MyParent._LIMS.
''' </summary>
Friend Class clsSendToLIMS
    Implements IDisposable

    Private disposed As Boolean
    ''' <summary>
    ''' Suffix number for output file names when AddCounter is on. It starts at 1 in the constructor
    ''' and rises by one per written file for the life of the instance.
    ''' </summary>
    Private FileCounter As Integer

#Region "Deklarations"
    Private MyParent As frmUVIS
    Private CI As CultureInfo
    ''' <summary>
    ''' Batch buffer for the collect-then-send mode. It is created only when SendSingleDataRows is
    ''' off, and it is emptied after each SendAllRecords.
    ''' </summary>
    Private AllData As StringBuilder
    Private DBWorker As clsDB
    ''' <summary>
    ''' Current measurement row. CreateRecord and FillRow trim, truncate and temporarily rewrite its
    ''' elements in place, so the caller's array sees those changes.
    ''' </summary>
    Private Datenzeile() As String
    Private Addzeile() As String
    ''' <summary>
    ''' Column-name arrays. Only SendAllRecords reads them, and only to build an optional header
    ''' line.
    ''' </summary>
    Private DatenzeileHeader() As String
    Private AddzeileHeader() As String
    ''' <summary>
    ''' Holds the finished record between CreateRecord and SendRecord. SendRecord resets it to empty
    ''' in its Finally block.
    ''' </summary>
    Private Ausgabezeile As String
    Private WithEvents LIMSCom As SerialPort
    Private Com1Stream As System.IO.Stream
    Private Server As Socket
    Private TStart As ThreadStart
    Private ReceiveThread As Thread
    ''' <summary>
    ''' Set only after the receive thread is started, so CleanUP aborts the thread only when one
    ''' exists.
    ''' </summary>
    Private Thread_Gestartet As Boolean
    ''' <summary>
    ''' Loop flag of GetServerData. It becomes True when the peer closes the connection (zero bytes
    ''' received) or when Receive throws.
    ''' </summary>
    Private Ende As Boolean
    ''' <summary>
    ''' Last text block received on the TCP socket. SendToTCP clears it before each send, so any
    ''' non-empty value afterwards arrived after that send.
    ''' </summary>
    Private LastReceived As String
    ''' <summary>
    ''' Field separator chosen by CreateRecord from SepChar. FillRow uses it both between fields and
    ''' before a trailing checksum.
    ''' </summary>
    Private Trennzeichen As String
#End Region

#Region "Properties"

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            Try
                MyParent = Value
                Select Case MyParent._LIMS.Type
                    Case GUI_PARA.clsGUILIMS.enumExport.COM
                        Call InitializeSerialPort()
                    Case GUI_PARA.clsGUILIMS.enumExport.TCP_IP
                        Call InitializeTCPConnection()
                    Case GUI_PARA.clsGUILIMS.enumExport.database
                        DBWorker = New clsDB
                        DBWorker.SetMyParent = MyParent
                End Select
                ' In batch mode the buffer is created here, so CollectRecords and SendAllRecords
                ' depend on this setter having run with SendSingleDataRows off.
                If Not MyParent._LIMS.SendSingleDataRows Then
                    AllData = New StringBuilder(50000)
                End If
            Catch e As Exception
                WriteError("Property SetMyParent", e)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Written by the receive thread and by SendToTCP, and read by outside code that waits for the
    ''' LIMS reply.
    ''' </summary>
    Friend Property Last_Received() As String
        Get
            Return LastReceived

        End Get
        Set(ByVal value As String)
            LastReceived = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the array reference itself, not a copy.
    ''' </summary>
    Friend WriteOnly Property Get_Data_Set() As String()
        Set(ByVal Value As String())
            Datenzeile = Value
        End Set
    End Property

    Friend WriteOnly Property Get_Data_Set_Header() As String()
        Set(ByVal Value As String())
            DatenzeileHeader = Value
        End Set
    End Property

    Friend WriteOnly Property Get_Additional_Fields() As String()
        Set(ByVal Value As String())
            Addzeile = Value
        End Set
    End Property

    Friend WriteOnly Property Get_Additional_Fields_Header() As String()
        Set(ByVal Value As String())
            AddzeileHeader = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by Dispose. It stays True even if cleanup throws, because Dispose(Boolean) sets the flag
    ''' after its inner check as well.
    ''' </summary>
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' Managed resources are released only when disposing is True. Either way the object is marked
    ''' disposed, so a second call does nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    Call CleanUP()
                    Me.disposed = True
                End If
            End If
            disposed = True
        Catch ex As Exception
            Call WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the cleanup path and suppresses finalization. Any exception is logged instead of being
    ''' thrown to the caller.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            Call WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

#End Region

#Region "Functions/Subs"
    ''' <summary>
    ''' The socket is closed first, which ends any blocking Receive in the receive thread. The data,
    ''' the batch buffer, the DB helper and the serial port are then released, and the thread is
    ''' aborted if one was started.
    ''' </summary>
    Private Sub CleanUP()
        Try
            Call TerminateTCPConnection()
        Catch : End Try
        Try
            Datenzeile = Nothing
            Addzeile = Nothing
            DatenzeileHeader = Nothing
            AddzeileHeader = Nothing
            Datenzeile = Nothing
            Addzeile = Nothing
            DatenzeileHeader = Nothing
            AddzeileHeader = Nothing
            If AllData IsNot Nothing Then
                AllData.Length = 0
            End If
            AllData = Nothing
            If DBWorker IsNot Nothing Then
                DBWorker.Dispose()
                DBWorker = Nothing
            End If
            If LIMSCom IsNot Nothing Then
                If LIMSCom.IsOpen Then
                    ' The base stream can only be fetched while the port is open. Its close error
                    ' is swallowed so that the port itself is still closed and disposed.
                    Com1Stream = LIMSCom.BaseStream
                    Try
                        Com1Stream.Close()
                    Catch ex As Exception
                    End Try
                    LIMSCom.Close()
                End If
                LIMSCom.Dispose()
                LIMSCom = Nothing
            End If
            If Thread_Gestartet Then
                ReceiveThread.Abort()
            End If
            If Com1Stream IsNot Nothing Then
                Com1Stream.Dispose()
                Com1Stream = Nothing
            End If
            TStart = Nothing
            ReceiveThread = Nothing
        Catch ex As Exception
            Call WriteError("Sub CleanUP", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shutdown is attempted only on a connected socket. Close and clearing the reference happen in
    ''' either case, so a later CleanUP call finds nothing to do.
    ''' </summary>
    Private Sub TerminateTCPConnection()
        Try
            If Server IsNot Nothing Then
                If Server.Connected Then
                    Server.Shutdown(SocketShutdown.Both)
                End If
                Server.Close()
                Server = Nothing
            End If
        Catch ex As Exception
            Call WriteError("Sub TerminateTCPConnection", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the class name and appends the full exception text before passing it to the
    ''' parent's error writer. With a null exception only the caller text is passed. If the parent
    ''' is not set yet, the resulting exception is swallowed.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Caller = "Class clsSendToLIMS, " & Caller
            If e Is Nothing Then
                MyParent.WriteErrorM(Caller, Nothing)
                Return
            End If
            Caller = Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(Caller, e)
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Sets every field to a known empty state. Number formatting uses the invariant culture, so
    ''' counters and checksums never pick up local digit or separator rules.
    ''' </summary>
    Friend Sub New()
        disposed = False
        FileCounter = 1
        MyParent = Nothing
        CI = CultureInfo.InvariantCulture
        AllData = Nothing
        DBWorker = Nothing
        Datenzeile = Nothing
        Addzeile = Nothing
        DatenzeileHeader = Nothing
        AddzeileHeader = Nothing
        Ausgabezeile = String.Empty
        LIMSCom = Nothing
        Com1Stream = Nothing
        Server = Nothing
        TStart = Nothing
        ReceiveThread = Nothing
        Thread_Gestartet = False
        Ende = False
        LastReceived = String.Empty
        Trennzeichen = String.Empty
        disposed = False
    End Sub

    ''' <summary>
    ''' Only rows with 12 or 28 elements (upper bound 11 or 27) are formatted; rows of any other
    ''' length are dropped without a message. A 28-element row also carries the sampling date and
    ''' time at indexes 24 and 25, which FillRow handles.
    ''' </summary>
    Friend Sub SendData()
        If Datenzeile.GetUpperBound(0) = 11 Or Datenzeile.GetUpperBound(0) = 27 Then
            Call CreateRecord()
        End If
    End Sub

    ''' <summary>
    ''' Turns the stored option indexes into SerialPort settings. An index outside the listed values
    ''' leaves that property at its SerialPort default. The port is opened only when a record is
    ''' sent.
    ''' </summary>
    Private Sub InitializeSerialPort()
        Try
            LIMSCom = New SerialPort
            With LIMSCom
                ' Baud index 0 to 5 maps to 1200, 2400, 4800, 9600, 14400 and 19200. For example,
                ' index 3 gives 9600.
                If MyParent._LIMS.Baud = 0 Then .BaudRate = 1200
                If MyParent._LIMS.Baud = 1 Then .BaudRate = 2400
                If MyParent._LIMS.Baud = 2 Then .BaudRate = 4800
                If MyParent._LIMS.Baud = 3 Then .BaudRate = 9600
                If MyParent._LIMS.Baud = 4 Then .BaudRate = 14400
                If MyParent._LIMS.Baud = 5 Then .BaudRate = 19200
                ' Index 0 selects 7 data bits; any other value selects 8.
                If MyParent._LIMS.DBits = 0 Then
                    .DataBits = 7
                Else
                    .DataBits = 8
                End If
                ' Stop-bit indexes 0 and 1 both give one stop bit.
                If MyParent._LIMS.SBits = 0 Then .StopBits = StopBits.One
                If MyParent._LIMS.SBits = 1 Then .StopBits = StopBits.One
                If MyParent._LIMS.SBits = 2 Then .StopBits = StopBits.OnePointFive
                If MyParent._LIMS.SBits = 3 Then .StopBits = StopBits.Two
                If MyParent._LIMS.HandShake = 0 Then .Handshake = Handshake.None
                If MyParent._LIMS.HandShake = 1 Then .Handshake = Handshake.RequestToSend
                If MyParent._LIMS.HandShake = 2 Then .Handshake = Handshake.RequestToSendXOnXOff
                If MyParent._LIMS.HandShake = 3 Then .Handshake = Handshake.XOnXOff
                ' Parity index order is Even, Mark, None, Odd, Space for values 0 to 4.
                If MyParent._LIMS.Parity = 0 Then .Parity = Parity.Even
                If MyParent._LIMS.Parity = 1 Then .Parity = Parity.Mark
                If MyParent._LIMS.Parity = 2 Then .Parity = Parity.None
                If MyParent._LIMS.Parity = 3 Then .Parity = Parity.Odd
                If MyParent._LIMS.Parity = 4 Then .Parity = Parity.Space
                ' The stored port number is zero-based, so index 0 gives "COM1" and index 2 gives
                ' "COM3".
                .PortName = "COM" & (MyParent._LIMS.COMPort + 1).ToString(CI).Trim
                If MyParent._LIMS.EnableDTR Then
                    .DtrEnable = True
                Else
                    .DtrEnable = False
                End If
                If MyParent._LIMS.EnableRTS Then
                    .RtsEnable = True
                Else
                    .RtsEnable = False
                End If
                .ReadBufferSize = 1024
                .WriteBufferSize = 4096
                .ParityReplace = &H7E
            End With
        Catch ex As Exception
            Call WriteError("Sub InitializeSerialPort", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the configured server name, connects to its first IPv4 address on the configured
    ''' port, logs the remote endpoint and starts GetServerData on a new thread. Errors are logged
    ''' and leave the class without a receive thread.
    ''' </summary>
    Private Sub InitializeTCPConnection()
        Dim Host As IPHostEntry = Nothing
        Dim IP As IPAddress = Nothing
        Try
            Try
                Dim IPData As String
                Dim Port As Integer
                TStart = New System.Threading.ThreadStart(AddressOf GetServerData)
                ' The socket is created for IPv4 only, which is why GetCorrectIP skips IPv6
                ' entries.
                Server = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.IP)
                Host = Dns.GetHostEntry(MyParent._LIMS.Server)
                IP = GetCorrectIP(Host)
                ' With no IPv4 address the method beeps, logs and returns. The socket stays
                ' created but unconnected, so a later SendToTCP fails and returns False.
                If IP Is Nothing Then
                    System.Media.SystemSounds.Hand.Play()
                    WriteError("Sub InitializeTCPConnection, no valid IP addres detected, connection to LIS via TCP/IP is not  possible!", Nothing)
                    Return
                End If
                Dim ep As New IPEndPoint(IP, MyParent._LIMS.TCP_Port)
                Server.Connect(ep)

                Port = CType(Server.RemoteEndPoint, IPEndPoint).Port
                IPData = CType(Server.RemoteEndPoint, IPEndPoint).Address.ToString

                ' The log shows the address actually connected to, read back from the socket, next
                ' to the configured host name.
                MyParent._Writer.Save_Message = " connected to LIMS at " & MyParent._LIMS.Server & " , IP = " & IPData & ", port = " & Port.ToString(CI)

                ReceiveThread = New Thread(TStart)
                ReceiveThread.Start()
                ' Set after Start succeeds, so CleanUP only aborts a thread that was really
                ' started.
                Thread_Gestartet = True
            Catch ex As Exception
                Call WriteError("Sub InitializeTCPConnection", ex)
            End Try
        Finally
            IP = Nothing
            Host = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first address whose text has no colon, meaning the first IPv4 entry. For
    ''' example, with a list of one IPv6 address followed by one IPv4 address, the loop leaves at a
    ''' = 1 and returns the second entry.
    ''' </summary>
    Private Function GetCorrectIP(ByRef Host As IPHostEntry) As IPAddress
        Dim a As Integer = 0
        Dim IPNumber As String = String.Empty
        Try
            For a = 0 To Host.AddressList.GetUpperBound(0)
                IPNumber = Host.AddressList(a).ToString.Trim
                If IPNumber.IndexOf(":", StringComparison.Ordinal) = -1 Then
                    Exit For
                End If
            Next

        Catch ex As Exception
            Call WriteError("Function GetCorrectIP, Host = " & Host.ToString, ex)
        End Try
        ' When no IPv4 entry exists the loop runs to completion and leaves a equal to the list
        ' length, which selects the Nothing branch.
        If a < Host.AddressList.Length Then
            Return Host.AddressList(a)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Prepares one record: picks the separator, trims each field and truncates it to its
    ''' configured size, lets FillRow assemble the line, then either sends it or appends it to the
    ''' batch.
    ''' </summary>
    Private Sub CreateRecord()
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Try

            'Leere die Ausgabezeile
            Ausgabezeile = String.Empty
            'Feldtrennung
            a = MyParent._LIMS.SepChar
            ' Settings 19 to 23 select the characters @ ~ # , ; and any other value selects the
            ' character whose code is one higher. For example, a setting of 8 gives Chr(9).
            Select Case a
                Case 19
                    Trennzeichen = "@"
                Case 20
                    Trennzeichen = "~"
                Case 21
                    Trennzeichen = "#"
                Case 22
                    Trennzeichen = ","
                Case 23
                    Trennzeichen = ";"
                Case Else
                    Trennzeichen = Chr(a + 1)
            End Select

            ' A size of 0 means no length limit. For example, a value of "ABCDEFG" with size 4
            ' becomes "ABCD".
            For b = 0 To Datenzeile.GetUpperBound(0)
                Datenzeile(b) = Datenzeile(b).Trim
                If MyParent._LIMS.StandardFieldSize(b) > 0 Then
                    If Datenzeile(b).Length > MyParent._LIMS.StandardFieldSize(b) Then
                        Datenzeile(b) = Datenzeile(b).Substring(0, MyParent._LIMS.StandardFieldSize(b))
                    End If
                End If
            Next
            a = MyParent._LIMS.AdditionalFieldsCount
            If a > 0 Then
                ' Additional fields are trimmed and truncated only when their count equals
                ' AdditionalFieldsCount. Otherwise they pass through unchanged, and FillRow
                ' ignores them for the same reason.
                If a = Addzeile.GetUpperBound(0) + 1 Then
                    For c = 0 To Addzeile.GetUpperBound(0)
                        Addzeile(c) = Addzeile(c).Trim
                        If MyParent._LIMS.AdditionalFieldSize(c) > 0 Then
                            If Addzeile(c).Length > MyParent._LIMS.AdditionalFieldSize(c) Then
                                Addzeile(c) = Addzeile(c).Substring(0, MyParent._LIMS.AdditionalFieldSize(c))
                            End If
                        End If
                    Next
                End If
            End If
            ' FillRow returns an empty string for a rejected row. Both SendRecord and
            ' CollectRecords skip empty lines.
            Ausgabezeile = FillRow(Datenzeile, Addzeile)
            If MyParent._LIMS.SendSingleDataRows Then
                Call SendRecord()
            Else
                Call CollectRecords()
            End If
        Catch ex As Exception
            Call WriteError("Sub CreateRecord", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one output line. Each standard field goes to its configured 1-based slot in an array
    ''' sized FieldCount, additional fields fill their own slots, and unused slots are dropped. The
    ''' non-empty values are joined with the separator and wrapped in the optional start character,
    ''' end character, checksum and line end. D is restored to its original date and time values
    ''' before the method returns.
    ''' </summary>
    Private Function FillRow(ByRef D() As String, ByVal A() As String) As String
        Dim S(MyParent._LIMS.FieldCount - 1) As String
        Dim AnzahlFelder As Integer
        Dim ReturnString As StringBuilder = New StringBuilder(800)
        Dim DataString As StringBuilder = New StringBuilder(500)

        ' ACRON rows whose remark (index 8) marks the value as below range, above range or
        ' estimated are rejected here, before any formatting is done.
        If Not CheckMesswert(D(8)) Then Return String.Empty

        ' Keeps the original date and time strings, because the combined-date option below
        ' overwrites them in the caller's array.
        Dim datumszeit(3) As String
        datumszeit(0) = D(3)
        datumszeit(1) = D(4)
        If D.GetUpperBound(0) >= 25 Then
            datumszeit(2) = D(24)
            datumszeit(3) = D(25)
        End If
        Try
            Dim Element As Integer
            Dim EndZeichen As String
            Dim TempString As String
            Dim idx As Integer
            Dim c As Integer
            Dim g As Integer
            Dim CheckSum As String
            If MyParent._LIMS.DatumIstEinFeld Then
                ' When date and time form one field, the time slot becomes "@@" and is dropped in
                ' the assembly loop below. This happens for indexes 3/4 and, when present,
                ' 24/25.
                D(3) = D(3) & " " & D(4)
                D(4) = "@@"
                If D.GetUpperBound(0) >= 25 Then
                    D(24) = D(24) & " " & D(25)
                    D(25) = "@@"
                End If
            End If
            AnzahlFelder = MyParent._LIMS.FieldCount
            AnzahlFelder = AnzahlFelder - MyParent._LIMS.AdditionalFieldsCount
            Element = 0
            ' A position of 0 leaves a standard field out of the record. For example, position 5
            ' places the field in S(4).
            For idx = 0 To D.GetUpperBound(0)
                Element = MyParent._LIMS.StandardFieldPosition(idx)
                If Element > 0 Then
                    S(Element - 1) = D(idx)
                End If
            Next
            AnzahlFelder = MyParent._LIMS.AdditionalFieldsCount
            If AnzahlFelder > 0 Then
                ' Additional fields are placed only when their count matches the configuration.
                ' Each one takes the slot named by its 1-based AdditionalFieldPosition.
                If AnzahlFelder = A.GetUpperBound(0) + 1 Then
                    For c = 0 To A.GetUpperBound(0)
                        AnzahlFelder = MyParent._LIMS.AdditionalFieldPosition(c)
                        S(AnzahlFelder - 1) = A(c)
                    Next
                End If
            End If
            'Replace empty field by "@"
            For g = 0 To S.GetUpperBound(0)
                ' Unset slots are marked "@" so that the assembly loop can skip them together with
                ' the "@@" time slots. A field whose real value is "@" is skipped the same way.
                If S(g) = Nothing Then S(g) = "@"
            Next
            'Add all values to a string
            For c = 0 To S.GetUpperBound(0)
                If Not S(c) = "@" Then
                    If S(c) <> "@@" Then
                        ' Every kept value is followed by a separator, so the joined string ends
                        ' with one that is trimmed below.
                        DataString.Append(S(c) & Trennzeichen)
                    End If
                End If
            Next
            'Start sign
            AnzahlFelder = MyParent._LIMS.StartChar
            ' Codes 21 to 23 select @ ~ #. Any other positive value selects the character one
            ' below it; for example, 3 gives Chr(2). Zero means no start character.
            If AnzahlFelder > 0 Then
                Select Case AnzahlFelder
                    Case 21
                        ReturnString.Append("@")
                    Case 22
                        ReturnString.Append("~")
                    Case 23
                        ReturnString.Append("#")
                    Case Else
                        ReturnString.Append(Chr(AnzahlFelder - 1))
                End Select
            End If
            TempString = DataString.ToString.Trim
            ' Removes the trailing separator and, after trimming, one more if present. This covers
            ' a separator that was itself a space-like character or a last value that was empty
            ' after trimming.
            If TempString.Substring(TempString.Length - 1, 1) = Trennzeichen Then
                TempString = TempString.Substring(0, TempString.Length - 1)
                TempString = TempString.Trim
                If TempString.Substring(TempString.Length - 1, 1) = Trennzeichen Then
                    TempString = TempString.Substring(0, TempString.Length - 1)
                    TempString = TempString.Trim
                End If
            End If
            ReturnString.Append(TempString.Trim)
            EndZeichen = String.Empty
            'End sign
            AnzahlFelder = MyParent._LIMS.EndChar
            ' Same code mapping as the start character. Code 24 appends CR LF directly and leaves
            ' EndZeichen empty, so a checksum is then placed after the CR LF.
            If AnzahlFelder > 0 Then
                Select Case MyParent._LIMS.EndChar
                    Case 21
                        EndZeichen = "@"
                    Case 22
                        EndZeichen = "~"
                    Case 23
                        EndZeichen = "#"
                    Case 24
                        ReturnString.Append(ControlChars.Cr & ControlChars.Lf)
                    Case Else
                        EndZeichen = Chr(AnzahlFelder - 1)
                End Select
            End If
            'CheckSum haben wir bisher übersprungen, einfügen, jetzt.
            If MyParent._LIMS.CheckSum Then
                ' The checksum covers DataString, which still includes its trailing separator, not
                ' the trimmed text that was appended. With CheckSumPos 0 it is written as
                ' separator, checksum, end character; otherwise as end character, checksum.
                CheckSum = GetCheckSum(DataString.ToString)
                If MyParent._LIMS.CheckSumPos = 0 Then
                    ReturnString.Append(Trennzeichen & CheckSum & EndZeichen)
                Else
                    ReturnString.Append(EndZeichen & CheckSum)
                End If
            Else
                ReturnString.Append(EndZeichen)
            End If
            ' Puts back the original date and time, so the caller's array again holds separate
            ' values for the next use.
            D(3) = datumszeit(0)
            D(4) = datumszeit(1)
            If D.GetUpperBound(0) >= 25 Then
                D(24) = datumszeit(2)
                D(25) = datumszeit(3)
            End If
            'Jetzt die Line End einfügen
            AnzahlFelder = MyParent._LIMS.LineEnd
            ' Code 21 gives CR LF. Any other positive value gives the character one below it; for
            ' example, 11 gives Chr(10).
            If AnzahlFelder > 0 Then
                Select Case AnzahlFelder
                    Case 21
                        ReturnString.Append(Chr(13) & Chr(10))
                    Case Else
                        ReturnString.Append(Chr(AnzahlFelder - 1))
                End Select
            End If


        Catch ex As Exception
            Call WriteError("Function FillRow", ex)
        End Try
        Return ReturnString.ToString
    End Function

    ''' <summary>
    ''' Reorders a three-part date. In ACRON mode it splits on dots and joins with dashes, turning
    ''' dd.MM.yyyy into yyyy-MM-dd and keeping year-first input in its order. Otherwise it splits on
    ''' dashes and joins with dots, turning yyyy-MM-dd into dd.MM.yyyy. A first part longer than
    ''' three characters is taken as the year. Input that does not split into exactly three parts is
    ''' returned unchanged.
    ''' </summary>
    Private Function GetNewDate(ByVal Datum As String, ByVal IsAccronProvider As Boolean) As String
        Dim TmpString() As String
        Try
            If IsAccronProvider Then
                TmpString = Datum.Split(New Char() {CChar(".")})
                If TmpString.GetUpperBound(0) = 2 Then
                    Dim ACRON_Date As String = String.Empty
                    If TmpString(0).Length > 3 Then
                        'Jahr zuerst
                        ACRON_Date = TmpString(0) & "-" & TmpString(1) & "-" & TmpString(2)
                    Else
                        'Tag zuerst
                        ACRON_Date = TmpString(2) & "-" & TmpString(1) & "-" & TmpString(0)
                    End If
                    Return ACRON_Date
                End If
            Else
                TmpString = Datum.Split(New Char() {CChar("-")})
                If TmpString.GetUpperBound(0) = 2 Then
                    Dim ACRON_Date As String = String.Empty
                    If TmpString(0).Length > 3 Then
                        'Jahr zuerst
                        ACRON_Date = TmpString(2) & "." & TmpString(1) & "." & TmpString(0)
                    Else
                        'Tag zuerst
                        ACRON_Date = TmpString(0) & "." & TmpString(1) & "." & TmpString(2)
                    End If
                    Return ACRON_Date
                End If
            End If
        Catch ex As Exception
            Call WriteError("Function GetNewDate, Datum = " & Datum, ex)
        End Try
        Return Datum
    End Function

    ''' <summary>
    ''' Only the ACRON export filters rows. A remark containing &lt;, &gt; or ~ rejects the row, an
    ''' empty or missing remark accepts it, and every other export type accepts all rows. An
    ''' exception also rejects the row.
    ''' </summary>
    Private Function CheckMesswert(ByVal Bemerkung As String) As Boolean
        Try
            If MyParent._LIMS.Type = GUI_PARA.clsGUILIMS.enumExport.Acron Then
                If Bemerkung Is Nothing Then Return True
                If Bemerkung.Trim.Length < 1 Then Return True
                Dim IndexBemerkung As Integer
                Dim IndexBemerkung1 As Integer
                Dim IndexBemerkung2 As Integer
                'Unterschreitung im Test
                IndexBemerkung = Bemerkung.IndexOf("<", StringComparison.Ordinal)
                'Überschreitung im Test
                IndexBemerkung1 = Bemerkung.IndexOf(">", StringComparison.Ordinal)
                'Geschätzter Wert
                IndexBemerkung2 = Bemerkung.IndexOf("~", StringComparison.Ordinal)
                'Wenn ungültige Bemerkung dann Datensatz auslassen
                If IndexBemerkung > -1 Or IndexBemerkung1 > -1 Or IndexBemerkung2 > -1 Then Return False
                Return True
            Else
                'alles andere senden
                Return True
            End If
        Catch ex As Exception
            Call WriteError("Function CheckMesswert, Bemerkung = " & Bemerkung, ex)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Sends the current line over the configured channel and returns the result. Database and
    ''' ACRON types return False here because they have their own methods. The Finally block clears
    ''' the line and re-enables the parent's Timer2, even when the line was empty or the send
    ''' failed.
    ''' </summary>
    Private Function SendRecord() As Boolean
        Try
            If Ausgabezeile.Trim.Length > 0 Then
                Select Case MyParent._LIMS.Type
                    Case GUI_PARA.clsGUILIMS.enumExport.file
                        Return SendToFile(Ausgabezeile, MyParent._LIMS.FilePath, MyParent._LIMS.FileName)
                    Case GUI_PARA.clsGUILIMS.enumExport.COM
                        Return SendToCom(Ausgabezeile)
                    Case GUI_PARA.clsGUILIMS.enumExport.TCP_IP
                        Return SendToTCP(Ausgabezeile)
                    Case Else
                        Return False
                End Select
            End If
        Catch ex As Exception
            Call WriteError("Sub SendRecord", ex)
        Finally
            Ausgabezeile = String.Empty
            MyParent._Timer2.Enabled = True
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Appends a non-empty line to the batch buffer. Lines are joined without any separator of
    ''' their own, so each line's configured end and line-end characters divide the records.
    ''' </summary>
    Private Sub CollectRecords()

        Try
            If Ausgabezeile.Trim.Length > 0 Then
                AllData.Append(Ausgabezeile)
            End If

        Catch ex As Exception
            Call WriteError("Sub CollectRecords", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the whole batch as one transmission, with an optional header line first. The header is
    ''' built by FillRow from the header arrays, so it gets the same positions, separators and
    ''' framing. The buffer is cleared after the send attempt whether or not it succeeded.
    ''' </summary>
    Friend Sub SendAllRecords()
        Dim AllDataWithHeader As StringBuilder = New StringBuilder(50000)
        Try

            If MyParent._LIMS.IncludeColumnName Then
                AllDataWithHeader.Append(FillRow(DatenzeileHeader, AddzeileHeader))
            End If
            AllDataWithHeader.Append(AllData.ToString)
            Ausgabezeile = AllDataWithHeader.ToString
            Call SendRecord()
            AllData.Remove(0, AllData.Length)
        Catch ex As Exception
            Call WriteError("Sub SendAllRecords", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the character codes of the string and keeps the remainder modulo 7, so the result is
    ''' always one digit from 0 to 6. For example, "AB" gives 65 + 66 = 131, and 131 mod 7 = 5, so
    ''' the result is "5".
    ''' </summary>
    Private Function GetCheckSum(ByVal Z As String) As String
        Dim CS As Integer = 0
        Dim Position As Integer
        Try

            For Position = 0 To Z.Length - 1
                CS += Asc(Z.Substring(Position, 1))
            Next
            CS = CS Mod 7
        Catch ex As Exception
            Call WriteError("Function GetCheckSum, Z = " & Z, ex)
        End Try
        Return CS.ToString(CI).Trim
    End Function

    ''' <summary>
    ''' Waits until the parent's CheckLimsFileChecker returns False, or until the configured maximum
    ''' wait in minutes is exceeded. It then writes the line to a new file (overwriting any existing
    ''' one), optionally numbered, and registers the path through CreateLimsFileChecker.
    ''' </summary>
    Private Function SendToFile(ByVal Zeile As String, ByVal Pfad As String, ByVal Name As String) As Boolean
        Dim Start As Integer
        Dim Verstrichen As Integer
        Dim Fertig As Boolean
        Dim Endung As Integer
        Dim PartOne As String
        Dim PartTwo As String
        Dim Send2LimsPath As String
        Try
            Start = Environment.TickCount
            Verstrichen = 0
            Fertig = False
            Do
                ' Polls every 100 ms. Elapsed milliseconds are converted to whole minutes with
                ' CInt rounding, so 90000 ms counts as 2 minutes and 30000 ms as 0.
                frmUVIS.Sleep(100)
                If Not MyParent.CheckLimsFileChecker Then Exit Do
                Verstrichen = Environment.TickCount - Start
                Verstrichen = CInt((Verstrichen / 60000))
                If Verstrichen > MyParent._LIMS.MaximumWaitTime Then Fertig = True
            Loop Until Verstrichen > MyParent._LIMS.MaximumWaitTime

            ' On timeout the user gets a log entry and a modal error box, and nothing is written.
            If Fertig Then
                Dim ErrorMsg As String = MyParent._lang.GetLangVal("clsSendToLIMS", "NoResponse")
                MyParent._Writer.Save_Message = ErrorMsg
                MyParent._Log_Writer.WriteLog(ErrorMsg, 0, 2005)
                System.Windows.Forms.MessageBox.Show(ErrorMsg, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return False
            End If
            ' The counter goes before the first dot of the name. For example, with counter 3,
            ' "data.txt" becomes "data_3.txt", "a.b.txt" becomes "a_3.b.txt" and "data" becomes
            ' "data_3".
            If MyParent._LIMS.AddCounter Then
                Endung = Name.IndexOf(".", StringComparison.Ordinal)
                If Endung < 0 Then
                    Name &= "_" & FileCounter.ToString(CI).Trim
                Else
                    PartOne = Name.Substring(0, Endung)
                    PartOne &= "_" & FileCounter.ToString(CI).Trim
                    PartTwo = Name.Substring(Endung)
                    Name = PartOne & PartTwo
                End If
                FileCounter = FileCounter + 1
            End If
            'Now set up full path plus filename 
            Send2LimsPath = String.Empty
            ' Adds a backslash only when the folder does not already end with one. An empty folder
            ' makes Substring throw, which is logged and returns False.
            If Pfad.Substring(Pfad.Length - 1, 1) = "\" Then
                Send2LimsPath = Pfad & Name
            Else
                Send2LimsPath = Pfad & "\" & Name
            End If
            'Write data to file
            MyParent._Writer.SaveText(Zeile, Send2LimsPath, FileMode.Create, System.Text.Encoding.GetEncoding(MyParent._LIMS.Encoding))
            'Write path and file to ignore list
            MyParent.CreateLimsFileChecker(Send2LimsPath)
            ' Lets the UI process pending messages before returning, because the wait loop above
            ' may have blocked the UI thread.
            Application.DoEvents()
            Return True
        Catch ex As Exception
            Call WriteError("Function SendToFile, Zeile = " & Zeile & ", Pfad = " & Pfad & ", Name = " & Name, ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Opens the port only for this write and closes its stream and the port afterwards, so the
    ''' port is not held between records.
    ''' </summary>
    Private Function SendToCom(ByVal Zeile As String) As Boolean
        Try
            If Not LIMSCom.IsOpen Then LIMSCom.Open()
            Com1Stream = LIMSCom.BaseStream
            LIMSCom.Write(Zeile)
            Try
                Com1Stream.Close()
            Catch ex As Exception
            End Try
            LIMSCom.Close()
            Return True
        Catch ex As Exception
            Call WriteError("Function SendToCom, Zeile = " & Zeile, ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Saves one row through the DB helper method that matches the parent's connection type. The
    ''' helper exists only when the export type was database when the parent was set; otherwise the
    ''' call throws and returns False.
    ''' </summary>
    Friend Function SendToDatabase(ByRef dr As DataRow) As Boolean
        Try

            With DBWorker
                Select Case MyParent._DB_Connection.ConnectionType
                    Case ConnectionType.SQLServer
                        Return .Save_SQL_Server_DataRow(dr)
                    Case ConnectionType.MSAccess
                        Return .Save_OLE_DataRow(dr)
                    Case ConnectionType.Oracle
                        Return .Save_Oracle_DataRow(dr)
                    Case ConnectionType.ODBC
                        Return .Save_ODBC_DataRow(dr)
                    Case Else
                        Return False
                End Select
            End With
        Catch ex As Exception
            Call WriteError("Sub SendToDatabase", ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same dispatch as the row overload, for a whole table.
    ''' </summary>
    Friend Function SendToDatabase(ByRef dt As DataTable) As Boolean
        Try

            With DBWorker
                Select Case MyParent._DB_Connection.ConnectionType
                    Case ConnectionType.SQLServer
                        Return .Save_SQL_Server_DataTable(dt)
                    Case ConnectionType.MSAccess
                        Return .Save_OLE_DataTable(dt)
                    Case ConnectionType.Oracle
                        Return .Save_Oracle_DataTable(dt)
                    Case ConnectionType.ODBC
                        Return .Save_ODBC_DataTable(dt)
                    Case Else
                        Return False
                End Select
            End With
        Catch ex As Exception
            Call WriteError("Sub SendToDatabase", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Clears the last reply and sends the line as ASCII bytes, so characters outside ASCII are
    ''' sent as question marks. The reply, if any, is picked up by the receive thread.
    ''' </summary>
    Private Function SendToTCP(ByVal Zeile As String) As Boolean
        Dim Buffer() As Byte = Nothing
        Try
            Last_Received = String.Empty
            Ende = False
            Buffer = System.Text.Encoding.ASCII.GetBytes(Zeile)
            Server.Send(Buffer)
            Return True
        Catch ex As Exception
            Call WriteError("Sub SendToTCP, Zeile = " & Zeile, ex)
            Return False
        Finally
            Buffer = Nothing
            Buffer = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the device serial number for UV_VIS or VIS connections. Otherwise it returns the
    ''' sample name in column 11 of the first row with an underscore appended, and a fixed fallback
    ''' text if that read fails.
    ''' </summary>
    Private Function GetSerialNumber(ByRef dtValues As DataTable) As String
        Try

            With MyParent

                If ._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Or ._Geraet.ConnectionType = CONNECTION_TYPE.VIS Then
                    Return ._Geraet.Seriennummer
                End If
                Return dtValues.Rows(0).Item(11).ToString.Trim & "_"

            End With
        Catch ex As Exception
            Call WriteError("Function GetSerialNumber", ex)
            Return "QUARIRIA_"
        End Try

    End Function

    ''' <summary>
    ''' Writes all rows flagged in column 13 to one CSV file in the configured folder, named after
    ''' the first row's sample name plus the current date and time. Each row becomes a block of
    ''' "timestamp;variable;value" lines followed by a blank line. A null or empty table returns
    ''' False without writing.
    ''' </summary>
    Friend Function SendToAcron(ByRef dtValues As DataTable) As Boolean
        Dim Probenbezeichnung As String
        Dim Datum As String
        Dim LetztesDatum As String
        Dim DateiName As String
        Dim sb As StringBuilder
        Dim Zähler As Integer
        Dim Index As Integer
        Dim TempString As String
        Dim Gespeichert As Boolean
        Dim dr As DataRow
        Try

            If dtValues Is Nothing Then Return False
            If dtValues.Rows.Count < 1 Then Return False
            Probenbezeichnung = dtValues.Rows(0).Item(11).ToString.Trim
            LetztesDatum = String.Empty
            ' Seconds counter appended to each timestamp so that rows sharing a date and time get
            ' distinct keys. With the sampling date it runs from 00 to 29, otherwise from 30 to
            ' 59.
            Zähler = 30
            If MyParent._LIMS.ProbenahmeDatum Then Zähler = 0
            MyParent._Writer.Save_Message = " - user " & MyParent._MN_User.User_Name & " started ACRON export for " & dtValues.Rows.Count.ToString(CI) & " data rows"
            ' The "hh" pattern is the 12-hour hour, and the file is written under FilePath with a
            ' plain backslash join.
            TempString = Probenbezeichnung & "_" & Format(Date.Now, "yyyy_MM_dd") & "_" & Format(Date.Now, "hh_mm_ss") & ".csv"
            Probenbezeichnung = TempString
            'Dieser Pfad gilt für alle Fälle
            TempString = MyParent._LIMS.FilePath & "\" & Probenbezeichnung

            DateiName = TempString

            sb = New StringBuilder(4000)

            For Index = 0 To dtValues.Rows.Count - 1
                dr = dtValues.Rows(Index)
                'Prüfe ob ACRON-Feld true ist
                If CBool(dr(13)) Then
                    ' Column 0 is the test number, 6 the value and 8 the remark. A non-numeric
                    ' value in column 6 makes CDbl throw and aborts the whole export.
                    Dim TestNo As String = dr(0).ToString.Trim
                    Dim TestValue As Double = CDbl(dr(6))
                    Dim Bemerkung As String = dr(8).ToString.Trim
                    'Estimated value
                    Dim IndexBemerkung As Integer = Bemerkung.IndexOf(">")
                    ' A zero result whose remark shows a below-range or above-range marker can be
                    ' replaced by the number after "~" in the remark, each case under its own
                    ' option.
                    Dim IndexBemerkung1 As Integer = Bemerkung.IndexOf("<")

                    If TestValue = 0.0# And MyParent._LIMS.UseEstimetedMinValue And IndexBemerkung1 > -1 Then
                        TestValue = GetEstimatedValue(Bemerkung)
                    End If
                    If TestValue = 0.0# And MyParent._LIMS.UseEstimetedMaxValue And IndexBemerkung > -1 Then
                        TestValue = GetEstimatedValue(Bemerkung)
                    End If

                    'Special for acron
                    If TestNo = "0121" Then TestValue *= 1000
                    ' These three test numbers have their values multiplied by 1000 before export.
                    If TestNo = "0231" Then TestValue *= 1000
                    If TestNo = "0281" Then TestValue *= 1000

                    Dim AcronVariableTestName As String = GetAcronTestName(TestNo, dr(1).ToString.Trim)
                    Dim UserValueName As String = dr(5).ToString.Trim()
                    Dim Seriennummer As String = dr(11).ToString.Trim
                    Dim Anwender As String = dr(10).ToString.Trim
                    Dim Absorption As String = dr(20).ToString.Trim
                    ' A missing value in column 22 is written back into the row as 0, which
                    ' changes the caller's table.
                    If dr(22) Is DBNull.Value Then dr(22) = 0
                    Dim NTU As String = dr(22).ToString.Trim
                    Dim Auftraggeber As String = dr(26).ToString.Trim
                    Dim SampleType As String = dr(27).ToString.Trim


                    ' Decimal commas in the absorption text are changed to dots. The result value
                    ' is already formatted with the invariant culture.
                    Absorption = Absorption.Replace(",", ".")
                    TempString = TestValue.ToString(CI)
                    TempString = TempString.Replace(",", ".")
                    Datum = String.Empty

                    If MyParent._LIMS.ProbenahmeDatum Then
                        ' The counter keeps running across rows and is not reset for a new
                        ' timestamp. For example, two rows with the same date and time get ":30"
                        ' and then ":31", and the next row with a different time starts at ":31".
                        If Zähler > 28 Then Zähler = 0
                        Datum = dr(24).ToString.Trim & " " & dr(25).ToString.Trim & ":" & Format(Zähler, "00")
                        If Datum = LetztesDatum Then
                            Zähler = Zähler + 1
                            Datum = dr(24).ToString.Trim & " " & dr(25).ToString.Trim & ":" & Format(Zähler, "00")
                        End If
                    Else
                        If Zähler > 58 Then Zähler = 30
                        Datum = dr(3).ToString.Trim & " " & dr(4).ToString.Trim & ":" & Format(Zähler, "00")
                        If Datum = LetztesDatum Then
                            Zähler = Zähler + 1
                            Datum = dr(3).ToString.Trim & " " & dr(4).ToString.Trim & ":" & Format(Zähler, "00")
                        End If
                    End If

                    ' An operator or author entry shorter than two characters, or equal to
                    ' "Anwender" or "User", is replaced by the logged-in user name with " (win)"
                    ' appended.
                    If Anwender.Trim.Length < 2 Or Anwender = "Anwender" Or Anwender = "User" Then
                        Anwender = MyParent._MN_User.User_Name & " (win)"
                    End If
                    If Auftraggeber.Trim.Length < 2 Or Auftraggeber = "Anwender" Or Auftraggeber = "User" Then
                        Auftraggeber = MyParent._MN_User.User_Name & " (win)"
                    End If

                    sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "Value") & ";" & TempString & ControlChars.CrLf)
                    sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "MethodNumber") & ";" & TestNo & ControlChars.CrLf)
                    sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "Absorbtion") & ";" & Absorption & ControlChars.CrLf)
                    sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "Operator") & ";" & Anwender & ControlChars.CrLf)
                    sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "Author") & ";" & Auftraggeber & ControlChars.CrLf)
                    sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "SampleID") & ";" & UserValueName & ControlChars.CrLf)
                    ' The SampleType line is left out when the sample type is already part of
                    ' every variable name through GetVarName.
                    If Not MyParent._LIMS.UseAcronValriableType Then
                        sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "SampleType") & ";" & SampleType & ControlChars.CrLf)
                    End If

                    sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "SerialNumber") & ";" & Seriennummer & ControlChars.CrLf)
                    sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "NTU") & ";" & NTU & ControlChars.CrLf)
                    sb.Append(Datum & ";" & GetVarName(dr, AcronVariableTestName, "Remark") & ";" & Bemerkung & ControlChars.CrLf)
                    sb.Append(ControlChars.CrLf)
                    LetztesDatum = Datum
                End If

            Next
            ' The file is written as ASCII, replacing any existing file of the same name. The
            ' success message counts all table rows, including those not flagged for export.
            Gespeichert = MyParent._Writer.SaveText(sb.ToString, DateiName, FileMode.Create, Encoding.ASCII)

            If Gespeichert Then
                MyParent._Writer.Save_Message = " - user " & MyParent._MN_User.User_Name & " exported " & dtValues.Rows.Count.ToString(CI) & " data rows to ACRON file " & DateiName
                Return True
            End If
            MyParent._Writer.Save_Message = " - user " & MyParent._MN_User.User_Name & " tried to exported " & dtValues.Rows.Count.ToString(CI) & " data rows to ACRON file, EXPORT FAILED, not possible to write file " & DateiName
            Return False

        Catch ex As Exception
            Call WriteError("Function SendToAcron, dt.TableName = " & dtValues.TableName, ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds the variable key from an optional sample-type prefix (column 27), an optional place
    ''' prefix (column 2), the test name and the variable name. For example, type "W", place "P1",
    ''' test "NH" and variable "Value" give "W_P1_NH.Value".
    ''' </summary>
    Private Function GetVarName(ByRef dr As DataRow, ByVal TestName As String, ByVal VarName As String) As String
        Try
            Dim sb As StringBuilder = New StringBuilder(100)
            Dim tmpString As String

            If MyParent._LIMS.UseAcronValriableType Then
                tmpString = dr(27).ToString.Trim
                sb.Append(tmpString & "_")
            End If

            If MyParent._LIMS.UseAcronValriablePlace Then
                tmpString = dr(2).ToString.Trim
                sb.Append(tmpString & "_")
            End If

            sb.Append(TestName & ".")
            sb.Append(VarName)
            Return sb.ToString.Trim
        Catch ex As Exception
            Call WriteError("Function GetVarName, TestName = " & TestName & ", VarName = " & VarName, ex)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Derives a short export name. Fixed test numbers are first mapped to shared names, then text
    ''' fragments are removed, then three-digit test number prefixes override the name. Finally the
    ''' name is cut at its first character with a code below 65.
    ''' </summary>
    Private Function GetAcronTestName(ByVal TestNo As String, ByVal TestName As String) As String
        Dim za As Integer
        Dim TestPrefix As String
        Dim Zeichen As String
        Try

            If TestNo = "0921" Then TestName = "TOTAL_N"
            If TestNo = "0881" Then TestName = "TOTAL_N"
            If TestNo = "0831" Then TestName = "TOTAL_N"
            If TestNo = "0811" Then TestName = "TOTAL_P"
            If TestNo = "0812" Then TestName = "TOTAL_P"
            If TestNo = "0801" Then TestName = "TOTAL_P"
            If TestNo = "0802" Then TestName = "TOTAL_P"
            If TestNo = "0803" Then TestName = "TOTAL_P"
            If TestNo = "0551" Then TestName = "TOTAL_P"
            If TestNo = "0552" Then TestName = "TOTAL_P"
            If TestNo = "0553" Then TestName = "TOTAL_P"
            If TestNo = "0791" Then TestName = "TOTAL_P"
            If TestNo = "0792" Then TestName = "TOTAL_P"
            If TestNo = "0793" Then TestName = "TOTAL_P"
            If TestNo = "0761" Then TestName = "TOTAL_P"
            If TestNo = "0762" Then TestName = "TOTAL_P"
            If TestNo = "0171" Then TestName = "CHLOR"
            If TestNo = "0172" Then TestName = "CHLOR"
            If TestNo = "0173" Then TestName = "OZON"
            If TestNo = "0174" Then TestName = "CHLORDIOXID"

            ' Replace is case-sensitive, so the upper-case names assigned above are not altered by
            ' these removals.
            TestName = TestName.Replace("org.", String.Empty)
            TestName = TestName.Replace("total-", String.Empty)
            TestName = TestName.Replace("total", String.Empty)
            TestName = TestName.Replace("total", String.Empty)
            TestName = TestName.Replace("o-P", "P")
            'Special Delphin
            If TestNo.Length > 2 Then
                ' The prefix checks run after the number mapping and the text removals, so they
                ' win over both.
                TestPrefix = TestNo.Substring(0, 3)
                If TestPrefix = "032" Then TestName = "AN_TENSID"
                If TestPrefix = "015" Then TestName = "CARB_HAERTE"
                If TestPrefix = "043" Then TestName = "HAERTE"
                If TestPrefix = "034" Then TestName = "KAT_TENSID"
                If TestPrefix = "047" Then TestName = "NICHT_TENSID"
                If TestPrefix = "052" Then TestName = "KOMPLEX"
                If TestPrefix = "056" Then TestName = "MOLYBDAEN"
                If TestPrefix = "050" Then TestName = "ORG_SAEUREN"
                If TestPrefix = "074" Then TestName = "PHENOL"
                If TestPrefix = "082" Then TestName = "RESTHAERTE"
                If TestPrefix = "085" Then TestName = "STAERKE"
                If TestPrefix = "070" Then TestName = "POLYCARBON"
            End If
            'Erstes Zeichen unterhalb von "A" suchen

            For za = 0 To TestName.Length - 1
                ' Spaces, digits and most punctuation have codes below 65. For example, "NH4-N" is
                ' cut at "4" and returns "NH". A name cut this way keeps its original case; only a
                ' name with no such character is upper-cased.
                Zeichen = TestName.Substring(za, 1)
                If AscW(Zeichen) < 65 Then
                    'Dann Teil ausschneiden und fertig
                    Return TestName.Substring(0, za).Trim()
                End If
            Next za
            'Kein solches Zeichen gefunden, Gesamtstring in Großbuchstaben und fertig
            TestName = UCase(TestName)
        Catch ex As Exception
            Call WriteError("Function GetAcronTestName, TestName = " & TestName, ex)
        End Try
        Return TestName
    End Function

    ''' <summary>
    ''' Reads the number after the first "~" and drops its last character. For example, "&lt;~0,25x"
    ''' splits into "&lt;" and "0,25x", which becomes "0,25", then "0.25", and Val returns 0.25.
    ''' Without a "~" the result is 0.
    ''' </summary>
    Private Function GetEstimatedValue(ByVal Bemerkung As String) As Double
        Dim tmp() As String
        Dim tmpString As String
        Try
            If Bemerkung.IndexOf("~") > -1 Then
                tmp = Bemerkung.Split(New Char() {"~"c})
                If tmp.GetUpperBound(0) > 0 Then
                    tmpString = tmp(1).Substring(0, tmp(1).Length - 1)
                    tmpString = tmpString.Replace(",", ".")
                    Return Val(tmpString)
                Else
                    Return 0.0#
                End If
            Else
                Return 0.0#
            End If
        Catch ex As Exception
            Call WriteError("Function GetEstimatedValue, Bemerkung = " & Bemerkung, ex)
            Return 0.0#
        End Try

    End Function

    ''' <summary>
    ''' Runs on the receive thread. It blocks on Receive and overwrites Last_Received with each
    ''' non-empty block, so only the most recent block is kept. It stops when the peer closes the
    ''' connection or the socket fails, for example after CleanUP closes it.
    ''' </summary>
    Friend Sub GetServerData()
        Ende = False
        Dim Buffer() As Byte
        ' New Byte(1024) allocates 1025 bytes, so one Receive call returns at most 1025 bytes of
        ' the reply.
        Buffer = New Byte(1024) {}
        Dim Empfangen As Integer
        Dim Nachricht As String = String.Empty
        Empfangen = 0
        Try
            Do
                Nachricht = String.Empty
                Empfangen = Server.Receive(Buffer)
                If Empfangen > 0 Then
                    ' Only the bytes actually received are decoded as ASCII, so leftover data from
                    ' an earlier, longer block is not included.
                    Nachricht = System.Text.Encoding.ASCII.GetString(Buffer, 0, Empfangen)
                    If Nachricht <> String.Empty Then
                        Last_Received = Nachricht
                    End If
                Else
                    Ende = True
                End If
            Loop Until Ende
        Catch ex As Exception
            Call WriteError("Sub GetServerData", ex)
            Ende = True
        Finally
            Buffer = Nothing
            Buffer = Nothing

        End Try
    End Sub
End Class
