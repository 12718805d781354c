' Drives a pump controller over a serial port. It searches the available ports for a device that
' answers the STX Y;a ETX identification frame, then reads its pump and rinse times and a
' multi-line info block. It writes settings back to the device when the matching properties are
' assigned. Every exchange follows one path: a method sets ReadMode and Command and calls Clear to
' send, and Clear hands off to GetComInBuffer, which loops over ReadCom until the mode's
' completion test, a five-second timeout or disposal ends it, leaving the reply in ComEingang.
' Because Command, ReadMode and ComEingang are shared fields, exchanges must run one at a time,
' and callers read ComEingang right after Clear returns. Assigning SetMyParent starts the port
' search, so the parent form must be set before anything else is used.
Imports System.IO.Ports

Friend Class clsFP100
    Implements IDisposable

    'SOFTWARE_VERSION;1.0
    'BOARD_SN;99329-192 ph
    'BOARD_APP;SCC-010620-1
    'BOARD_REV;1-06
    'CH_RUN;0
    'MPD_RUN;0
    'DEVICE_RUN;1198340672
    'REQ_INTERVAL;60
    'REQ_LIMIT;1440
    'PS_EXTERN;23,9
    'PS_INTERN;5,0
    'PUMP_VOLTAGE;45.0
    'PUMP_RUN;7681470202
    'PUMP_STATE;0
    'PUMP_SPEED;114

    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Set by either Dispose overload; once True, Clear, GetComInBuffer and ReadCom return early,
    ''' so no further serial traffic happens.
    ''' </summary>
    Private disposed As Boolean = False
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Binary commands are framed as STX, then fields separated by SEP (the semicolon), then ETX;
    ''' text commands instead end with a carriage return.
    ''' </summary>
    Private STX As Char = Chr(2)
    Private ETX As Char = Chr(3)
    Private SEP As Char = Chr(59)
    Friend WithEvents Com1 As SerialPort = Nothing
    Friend Com1Stream As IO.Stream = Nothing
    Private SpectrometerPort As String = String.Empty
    Private AutosamplerPort As String = String.Empty
    Private Command As String = String.Empty
    ''' <summary>
    ''' Chooses the completion test in GetComInBuffer: 0 waits for a whole STX..ETX frame, 1 for a
    ''' CR after the first character, 2 for at least 16 CRs.
    ''' </summary>
    Private ReadMode As Integer = 0              '[0=StartStop ; 1=Command ; 2=Read]
    ''' <summary>
    ''' Accumulates the reply to the last Command; methods set it to "ERROR" after an exception, and
    ''' it stays empty when nothing arrives.
    ''' </summary>
    Private ComEingang As String = String.Empty
    Private IsConnected As Boolean = False
    Private PumpRunTime As String = String.Empty
    Private DeviceRunTime As String = String.Empty
    Private PSExtern As Integer = 0
    Private PSIntern As Integer = 0
    Private PumpVoltage As Integer = 0
    Private PumpSpeed As Integer = 0
    Private PumpTime As Integer = 0
    Private RinseTime As Integer = 0
    Private RequestInterval As Integer = 0
    Private RequestLimit As Integer = 0
    Private BoardSN As String = String.Empty
    Private BoardAPP As String = String.Empty
    Private BoardREV As String = String.Empty
    Private SoftwareVersion As String = String.Empty
    ''' <summary>
    ''' TickCount taken at the start of a read loop; IsTimeout ends the loop once MaxZeit
    ''' milliseconds (5000) have passed since then.
    ''' </summary>
    Private StartZeit As Integer = 0
    Private Const MaxZeit As Integer = 5000
    ''' <summary>
    ''' Counts successful set commands; GetPumpInfo and the Save_Status setter reset it to zero.
    ''' </summary>
    Private SaveStatus As Int32 = 0
    ''' <summary>
    ''' True only while SeperatePumpInfo parses device values, so the property setters it triggers
    ''' do not send those values back to the device.
    ''' </summary>
    Private IsSytem As Boolean = False

    Friend Property Save_Status() As Boolean
        Get
            ' True only at exactly four confirmed saves, e.g. pump/rinse time, request interval,
            ' request limit and pump speed each confirmed once; a fifth success makes it False
            ' again.
            If SaveStatus = 4 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' Either value resets the counter, so assigning this before a round of saves starts
            ' the count from zero.
            If Value = True Then
                SaveStatus = 0
            Else
                SaveStatus = 0
            End If
        End Set
    End Property
    Friend ReadOnly Property Port_Name() As String
        Get
            ' Shows "---" whenever no pump answered, even if a port object exists.
            If IsConnected Then Return Com1.PortName
            Return "---"
        End Get
    End Property
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property
    Friend ReadOnly Property Board_SN() As String
        Get
            Return BoardSN
        End Get
    End Property
    Friend ReadOnly Property Board_APP() As String
        Get
            Return BoardAPP
        End Get
    End Property
    Friend ReadOnly Property Board_REV() As String
        Get
            Return BoardREV
        End Get
    End Property
    Friend ReadOnly Property Software_Version() As String
        Get
            Return SoftwareVersion
        End Get
    End Property
    Friend ReadOnly Property Is_Connected() As Boolean
        Get
            Return IsConnected
        End Get
    End Property
    Friend ReadOnly Property Pump_Run_Time() As String
        Get
            Return PumpRunTime
        End Get
    End Property
    Friend ReadOnly Property Device_Run_Time() As String
        Get
            Return DeviceRunTime
        End Get
    End Property
    Friend ReadOnly Property Pump_Voltage() As Integer
        Get
            Return PumpVoltage
        End Get
    End Property
    Friend ReadOnly Property PS_Extern() As Integer
        Get
            Return PSExtern
        End Get
    End Property
    Friend ReadOnly Property PS_Intern() As Integer
        Get
            Return PSIntern
        End Get
    End Property
    Friend Property Pump_Time() As Integer
        Get
            Return PumpTime
        End Get
        Set(ByVal Value As Integer)
            ' Only stores the value; nothing is sent until Rinse_Time is assigned, because
            ' SetPumpTime sends both times together.
            PumpTime = Value
        End Set
    End Property
    Friend Property Rinse_Time() As Integer
        Get
            Return RinseTime
        End Get
        Set(ByVal Value As Integer)
            RinseTime = Value
            ' Sends the current PumpTime together with the new rinse time, so Pump_Time must be
            ' set first.
            SetPumpTime()
        End Set
    End Property
    Friend Property Pump_Speed() As Integer
        Get
            Return PumpSpeed
        End Get
        Set(ByVal Value As Integer)
            PumpSpeed = Value
            ' This setter and the two below store the value and send it at once, unless IsSytem is
            ' True during parsing.
            SetPumpSpeed()
        End Set
    End Property
    Friend Property Request_Interval() As Integer
        Get
            Return RequestInterval
        End Get
        Set(ByVal Value As Integer)
            RequestInterval = Value
            SetRequestInterval()
        End Set
    End Property
    Friend Property Request_Limit() As Integer
        Get
            Return RequestLimit
        End Get
        Set(ByVal Value As Integer)
            RequestLimit = Value
            SetRequestLimit()
        End Set
    End Property
#Region "Dispose"
    Private Sub CleanUp()
        Try
            ' IsConnected is cleared first so Port_Name reports "---" even if closing throws; the
            ' stream is closed before the port.
            IsConnected = False
            If Com1Stream IsNot Nothing Then
                Com1Stream.Close()
                Com1Stream.Dispose()
                Com1Stream = Nothing
            End If
            If Com1 IsNot Nothing Then
                If Com1.IsOpen = True Then Com1.Close()
                Com1.Dispose()
                Com1 = Nothing
            End If
        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not disposed Then
                If disposing Then
                    'Dispose(True):
                    'disposing is expected to be True. 
                    'The code in Dispose(True) will free both managed and unmanaged resources that belong to the object and has references to other objects. 
                    'When called with disposing set to True, it is safe for the overriding Dispose(True) to access all of the objects that the object has references to.
                    CleanUp()
                    disposed = True
                End If
            End If
            ' Marks the object disposed even for Dispose(False), which skips CleanUp, so later
            ' serial calls stop without the port being closed.
            disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            System.GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub
#End Region
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrorMessage As String = "Class clsFP100, " & Caller & ControlChars.CrLf &
                                         e.ToString
            ' Any failure here, including MyParent still being Nothing as it is during the
            ' constructor, is swallowed, so that error is lost.
            MyParent.WriteErrorM(ErrorMessage, e)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only stores the two port names the search must skip; no serial work happens until
    ''' SetMyParent is assigned.
    ''' </summary>
    Friend Sub New(ByVal Spectrometer_Port As String, ByVal Autosampler_Port As String)
        Try
            'SET VALUES FROM MDI-FORM 
            SpectrometerPort = Spectrometer_Port
            AutosamplerPort = Autosampler_Port
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
            ' Assigning the parent starts the port search at once, because FindPump needs the
            ' parent's port list and COM checker.
            FindPump()
        End Set
    End Property
    Private Sub CreateNewSerialPort()
        Try
            'Declaration
            Com1 = New SerialPort
            'CLOSE SERIAL PORT, IF OPEN
            If Com1.IsOpen = True Then
                Com1Stream = Com1.BaseStream
                Try
                    Com1Stream.Close()
                Catch ex As Exception

                End Try
                Com1.Close()
            End If
            ' Settings are fixed at 19200 baud, 8 data bits, no parity, one stop bit and no
            ' handshake; code page 1252 maps each byte to one character, so STX, ETX and CR arrive
            ' as single chars.
            Com1.ReadBufferSize = 2400                                      'Puffer [min. (Baud x 60] empfohlen; Baud = BaudRate
            Com1.WriteBufferSize = 512                                      'Puffer [512 Byte]
            Com1.BaudRate = 19200                                           'Baurate Datenübertragungsrate von 1200 bis 128000
            Com1.Encoding = System.Text.Encoding.GetEncoding(1252)          'ASCII-Kodierung ANSI (Standard für Codepage) (s.o.)
            Com1.Parity = Parity.None                                       'Parität [Keine]
            Com1.DataBits = 8                                               'Datenbits [8]
            Com1.StopBits = StopBits.One                                    'Stopbits [1]
            Com1.Handshake = Handshake.None
            IsConnected = False
        Catch ex As Exception
            WriteError("Sub CreateNewSerialPort", ex)
        End Try
    End Sub
    Friend Sub FindPump()
        Try
            If Com1 IsNot Nothing Then
                ' Drops the previous port object so a repeated search starts from a fresh, closed
                ' port.
                ClearCom(False)
            End If

            'STEP 1
            'NEW SERIAL PORT ERSTELLEN
            CreateNewSerialPort()

            'STEP 2
            'FRIENDLY NAMEN AUSLESEN
            Dim PortNames() As String = MyParent._Com1.GetFriendlyNames

            'STEP 3
            'VERFÜGBARE PUMPE SUCHEN
            IsConnected = False
            ' Ports are tried in list order; a port is skipped when the COM checker reports it
            ' taken or when it matches the spectrometer or autosampler port, and the first one
            ' whose reply identifies the pump ends the search.
            For i As Integer = 0 To PortNames.GetUpperBound(0)
                If MyParent._COM_Checker.Is_COM_Free(PortNames(i)) Then
                    If Not PortNames(i) = SpectrometerPort Then
                        If Not PortNames(i) = AutosamplerPort Then
                            If Com1.IsOpen = True Then Com1.Close()
                            Com1.PortName = PortNames(i)
                            IsConnected = ConnectPump()
                            If IsConnected Then Exit For
                        End If
                    End If
                End If
            Next

            'STEP 4
            'READ VALUES
            If Not IsConnected = True Then
                ' With no pump found, the port is closed but kept, and no values are read.
                If Com1 IsNot Nothing AndAlso Com1.IsOpen = True Then Com1.Close()
                Exit Sub
            End If
            ' Runs only after a successful identification, so times and info come from the port
            ' that just answered.
            ReadPumpValues()
        Catch ex As Exception
            WriteError("Sub FindPump", ex)
        End Try
    End Sub
    Private Sub ClearCom(ByVal WriteInfo As Boolean)
        Try
            Dim PortenName As String = Com1.PortName
            If WriteInfo Then MyParent._Writer.Save_Message = "   --- clsRemoteControl ResetCom old name : " & PortenName
            Try
                ' Each stage has its own empty Catch so a failing close still lets Dispose and the
                ' Nothing assignment run.
                If Com1.IsOpen Then
                    Com1Stream = Com1.BaseStream
                    Try
                        Com1Stream.Close()
                    Catch ex As Exception

                    End Try
                    Com1.Close()
                End If
                ' DoEvents lets queued window messages run between steps; WriteInfo only controls
                ' logging of each step.
                Application.DoEvents()
                If WriteInfo Then MyParent._Writer.Save_Message = "   --- serial port " & PortenName & " closed"
            Catch ex As Exception

            End Try


            Try
                Com1.Dispose()
                Application.DoEvents()
                If WriteInfo Then MyParent._Writer.Save_Message = "   --- serial port " & PortenName & " disposed"
            Catch ex As Exception

            End Try

            Com1 = Nothing
            Application.DoEvents()
            If WriteInfo Then MyParent._Writer.Save_Message = "   --- serial port " & PortenName & " set to nothing"

            If Com1Stream IsNot Nothing Then
                Com1Stream.Dispose()
                Com1Stream = Nothing
            End If
        Catch ex As Exception
            WriteError("Sub ClearCom, WriteInfo = " & WriteInfo.ToString, ex)
        End Try
    End Sub
    Private Function ConnectPump() As Boolean
        Try
            'To identify FP-100, send command 'Y;a'
            'Send: STX + "Y;a" + ETX
            '<STX>y;a<ETX>
            ReadMode = 0
            ' Identification request; the device replies with a lower-case y, which is what the
            ' check below looks for.
            Command = STX & "Y" & SEP & "a" & ETX
            Clear()
        Catch ex As Exception
            WriteError("Function ConnectPump", ex)
            ComEingang = "ERROR"
        End Try
        ' An empty reply after the timeout becomes "ERROR", so the test below fails.
        If ComEingang = String.Empty Then ComEingang = "ERROR"
        Dim ReturnCheck As String = STX & "y;a" & ETX
        If ComEingang.IndexOf(ReturnCheck, StringComparison.CurrentCulture) > -1 Then
            ' Registers the port so the COM checker reports it taken, keeping other searches off
            ' it.
            MyParent._COM_Checker.Register_COM(Com1.PortName, "clsFP100, ConnectPump", "FP-100")
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub SetPumpTime()
        Try
            If IsSytem = True Then Exit Sub
            ReadMode = 0
            ' Each time is padded by IntToString to at least three digits, e.g. PumpTime 5 and
            ' RinseTime 10 give STX H;005;010 ETX.
            Command = STX & "H" & SEP & IntToString(PumpTime) & SEP & IntToString(RinseTime) & ETX
            Clear()
            ' Success needs the echo with a lower-case h and the same padded values; any other
            ' reply logs a failure and leaves SaveStatus unchanged.
            If ComEingang = STX & "h" & SEP & IntToString(PumpTime) & SEP & IntToString(RinseTime) & ETX Then
                MyParent._Writer.Save_Message = " --- set FP 100 pump time to " & PumpTime.ToString(CI) & ", rinse time to " & RinseTime.ToString(CI) & " by user " & MyParent._MN_User.User_Name
                SaveStatus += 1
            Else
                MyParent._Writer.Save_Message = " --- save FP 100 pump time to failed"
            End If
        Catch ex As Exception
            WriteError("Function SetPumpTime", ex)
            ComEingang = "ERROR"
        End Try
        If ComEingang = String.Empty Then ComEingang = "ERROR"
    End Sub
    Private Sub GetPumpTime()
        Try
            'Send: STX + "H" + SEP + "a" + ETX
            '<STX>H;a<ETX>
            ReadMode = 0
            Command = STX & "H" & SEP & "a" & ETX
            Clear()
            ' ComEingang has already been cut by IsMode0Complete to the first STX..ETX frame.
            If ComEingang.Length > 0 Then
                If Not ComEingang = "ERROR" Then
                    If ComEingang.IndexOf(STX) > -1 And ComEingang.IndexOf(ETX) > -1 And ComEingang.IndexOf("h;", StringComparison.CurrentCulture) > -1 Then
                        ' Drops STX, 'h' and ';' and then the trailing ETX, e.g. STX h;00507;00010
                        ' ETX becomes 00507;00010, giving PumpTime 507 and RinseTime 10; a reply
                        ' with only one field throws on T(1) and is logged.
                        ComEingang = ComEingang.Substring(3)
                        ComEingang = ComEingang.Substring(0, ComEingang.Length - 1)
                        Dim T() As String = ComEingang.Split(SEP)
                        '<STX>00507;00010<ETX>
                        '<STX>h;00507<ETX>
                        PumpTime = CInt(T(0))
                        RinseTime = CInt(T(1))
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError("Function GetPumpTime", ex)
        End Try
    End Sub
    Private Sub GetPumpInfo()
        Try
            'bootinfo REQUEST
            ReadMode = 2
            ' Text command read in mode 2, which waits for at least 16 carriage returns, enough
            ' for the multi-line info block.
            Command = "binfo" & ControlChars.Cr
            Clear()
            ' Reading the info block starts a new save count.
            SaveStatus = 0
        Catch ex As Exception
            WriteError("Function GetPumpInfo", ex)
            ComEingang = "ERROR"
        End Try

    End Sub
    Friend Sub SetRequestInterval()
        Try
            If IsSytem = True Then Exit Sub
            ReadMode = 1
            ' Text commands end with CR and are read in ReadMode 1, which ends at the first CR of
            ' the reply. The change is logged and counted only when a CR-terminated reply arrives.
            Command = "sri " & RequestInterval.ToString(CI).Trim & ControlChars.Cr
            ComEingang = String.Empty
            Clear()
            If IsMode1Complete() Then
                MyParent._Writer.Save_Message = " --- set FP 100 request interval to " & RequestInterval.ToString(CI) & " by user " & MyParent._MN_User.User_Name
                SaveStatus += 1
            End If
        Catch ex As Exception
            WriteError("Sub SetRequestInterval", ex)
            ComEingang = "ERROR"
        End Try
    End Sub
    Friend Sub SetRequestLimit()
        Try
            If IsSytem = True Then Exit Sub
            ReadMode = 1
            ' Same exchange as SetRequestInterval, using the srl command.
            Command = "srl " & RequestLimit.ToString(CI).Trim & ControlChars.Cr
            ComEingang = String.Empty
            Clear()
            If IsMode1Complete() Then
                MyParent._Writer.Save_Message = " --- set FP 100 request limit to " & RequestLimit.ToString(CI) & " by user " & MyParent._MN_User.User_Name
                SaveStatus += 1
            End If
        Catch ex As Exception
            WriteError("Sub SetRequestLimit", ex)
            ComEingang = "ERROR"
        End Try
    End Sub
    Friend Sub SetPumpSpeed()
        Try
            If IsSytem = True Then Exit Sub
            ReadMode = 1
            ' Same exchange again with the pwm command; success is only a CR-terminated reply, not
            ' a checked echo.
            Command = "pwm " & PumpSpeed.ToString(CI).Trim & ControlChars.Cr
            ComEingang = String.Empty
            Clear()
            If IsMode1Complete() Then
                MyParent._Writer.Save_Message = " --- set FP 100 pump speed to " & PumpSpeed.ToString(CI) & " by user " & MyParent._MN_User.User_Name
                SaveStatus += 1
            End If
        Catch ex As Exception
            WriteError("SetPumpSpeed", ex)
            ComEingang = "ERROR"
        End Try
    End Sub
    Private Sub ReadPumpValues()
        Try
            ' Order matters: the time exchange runs first, and the info reply must be the last
            ' thing in ComEingang when it is split below.
            GetPumpTime()
            GetPumpInfo()
            ' Splits the info reply into lines; SeperatePumpInfo reads them by fixed position.
            Dim T() As String = ComEingang.Split(ControlChars.Cr)
            SeperatePumpInfo(T)
        Catch ex As Exception
            WriteError("Sub ReadPumpValues", ex)
        End Try
    End Sub
    Private Sub SeperatePumpInfo(ByVal T() As String)
        Try
            'FP-100 Firmware Version 1.0
            'bootinfo
            'SOFTWARE_VERSION;1.0
            'BOARD_SN;99329-192 ph
            'BOARD_APP;SCC-010620-1
            'BOARD_REV;1-06
            'CH_RUN;0
            'MPD_RUN;0
            'DEVICE_RUN;1198340672
            'REQ_INTERVAL;60
            'REQ_LIMIT;1440
            'PS_EXTERN;23,9
            'PS_INTERN;5,0
            'PUMP_VOLTAGE;45.0
            'PUMP_RUN;7681470202
            'PUMP_STATE;0
            'PUMP_SPEED;114

            IsSytem = True

            ' IsSytem is set above so that assigning Request_Interval below does not send the
            ' value back. Fields are taken by fixed array index and fixed character offsets, so a
            ' reply with another line order or other prefixes throws; the exception is logged and
            ' the fields parsed before it keep their new values.
            SoftwareVersion = T(1)                                                              'SOFTWARE_VERSION;1.0
            SoftwareVersion = SoftwareVersion.Substring(3)
            SoftwareVersion = SoftwareVersion.Trim

            BoardSN = T(2)                                                                      'BOARD_SN;99329-192 ph
            BoardSN = BoardSN.Trim

            BoardAPP = T(3)                                                                     'BOARD_APP;SCC-010620-1
            BoardAPP = BoardAPP.Trim

            BoardREV = T(4)                                                                     'BOARD_REV;1-06
            BoardREV = BoardREV.Trim

            T(5) = T(5).Substring(19, T(5).Length - 21)                                         'REQ_INTERVAL;60
            ' Goes through the property so only the stored value is updated; no send happens while
            ' IsSytem is True.
            Request_Interval = CInt(T(5).Trim)

            T(6) = T(6).Substring(16, T(6).Length - 16)                                         'REQ_LIMIT;1440
            RequestLimit = CInt(T(6).Trim)

            T(7) = T(7).Substring(15, 5).Trim                                                   'PS_EXTERN;23,9
            PSExtern = CInt(T(7).Trim)

            T(8) = T(8).Substring(15, 5).Trim                                                   'PS_INTERN;5,0
            PSIntern = CInt(T(8).Trim)

            T(9) = T(9).Substring(14, 5).Trim                                                   'PUMP_VOLTAGE;45.0
            PumpVoltage = CInt(T(9).Trim)

            DeviceRunTime = T(11).Substring(10)                                                 'DEVICE_RUN;1198340672
            DeviceRunTime = DeviceRunTime.Trim

            PumpRunTime = T(12).Substring(14)                                                   'PUMP_RUN;7681470202
            PumpRunTime = PumpRunTime.Trim

            T(13) = T(13).Substring(10)                                                         'PUMP_SPEED;114
            T(13) = T(13).Trim
            PumpSpeed = CInt(T(13))

            MyParent._Writer.Save_Message = " --- connected to FP 100 " & BoardSN

        Catch ex As Exception
            WriteError("Sub SeperatePumpInfo, T = " & T.ToString, ex)
        End Try
        ' Sits outside the Try so the flag is cleared even after a parse error.
        IsSytem = False
    End Sub

    Private Sub Clear()
        Try
            If disposed Then Exit Sub
            ' In the parent's energy-saving mode nothing is sent and ComEingang keeps whatever it
            ' held before.
            If disposed Or Me.MyParent._Software.EnergieSparModus Then Exit Sub
            ComEingang = String.Empty
            'CHECK IF SERIAL PORT IS OPEN
            If Not Me.Com1.IsOpen Then Me.Com1.Open() : Com1Stream = Com1.BaseStream

            'clear serial i/o buffers
            Me.Com1.DiscardInBuffer()
            ' Discarding both buffers drops bytes left from earlier exchanges, so they cannot be
            ' taken for this reply.
            Me.Com1.DiscardOutBuffer()

            'write the command string to the serial port
            'Send: STX + "H" + SEP + "a" + ETX
            '<STX>H;a<ETX>
            Me.Com1.Write(Command)

            If Not disposed Then
                Application.DoEvents()
                ' Waits for the reply, pausing one second on each read that finds nothing new.
                GetComInBuffer(1)
            End If
        Catch ex As Exception
            WriteError("Sub Clear", ex)
        End Try
    End Sub
    Private Sub GetComInBuffer(ByVal Sekunden As Double)
        Try
            If disposed Then Exit Sub
            Try
                ' Open failures are swallowed; if the port stays closed no read runs and
                ' ComEingang stays as Clear left it.
                If Not Me.Com1.IsOpen Then Me.Com1.Open()
            Catch ex As Exception

            End Try
            If Me.Com1.IsOpen = True Then
                StartZeit = Environment.TickCount()
                If ReadMode = 0 Then
                    ' Each Do...Loop Until reads at least once, and the timeout is checked after
                    ' each read, so a silent device ends the loop after somewhat more than five
                    ' seconds.
                    Do
                        ReadCom(Sekunden)
                    Loop Until IsMode0Complete() Or IsTimeout() Or disposed
                End If
                If ReadMode = 1 Then
                    Do
                        ReadCom(Sekunden)
                    Loop Until IsMode1Complete() Or IsTimeout() Or disposed
                End If
                If ReadMode = 2 Then
                    Do
                        ReadCom(Sekunden)
                    Loop Until IsMode2Complete() Or IsTimeout() Or disposed
                End If
            End If
        Catch ex As Exception
            WriteError("Sub GetComInBuffer, Sekunden = " & Sekunden.ToString(CI), ex)
            ComEingang = "ERROR"
        End Try
    End Sub
    Private Sub ReadCom(ByVal Sekunden As Double)
        Try
            If disposed Then Exit Sub
            Application.DoEvents()
            'Read the pump response from the device buffer
            Dim ReadExisting As String = If(Me.Com1.BytesToRead > 0, Me.Com1.ReadExisting, String.Empty)
            ' Appends a chunk only when it is non-empty and does not contain the Command text;
            ' otherwise waits Sekunden seconds and tries once more under the same rule, so a chunk
            ' holding the echoed command is dropped whole.
            If ReadExisting.IndexOf(Command, StringComparison.CurrentCulture) = -1 And Not ReadExisting = String.Empty Then
                ComEingang += ReadExisting
            Else
                frmUVIS.Sleep(CInt(Sekunden * 1000))
                Application.DoEvents()
                'Read the pump response from the device buffer
                ReadExisting = If(Me.Com1.BytesToRead > 0, Me.Com1.ReadExisting, String.Empty)
                If ReadExisting.IndexOf(Command, StringComparison.CurrentCulture) = -1 And Not ReadExisting = String.Empty Then
                    ComEingang += ReadExisting
                End If
            End If
        Catch ex As Exception
            WriteError("Sub ReadCom", ex)
            ComEingang = "ERROR"
        End Try
    End Sub
    Private Function IsMode0Complete() As Boolean
        'Send: STX + "a" + ETX
        If ComEingang.Length > 0 Then
            ' Finds the first STX and the first ETX after it, then cuts ComEingang to that frame,
            ' e.g. "x" STX y;a ETX "z" becomes STX y;a ETX; an STX without a later ETX keeps the
            ' loop reading.
            Dim T As Integer = ComEingang.IndexOf(STX, 0)
            If T > -1 Then
                Dim P As Integer = ComEingang.IndexOf(ETX, T + 1)
                If P > T Then
                    ComEingang = ComEingang.Substring(T, P - T + 1)
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsMode1Complete() As Boolean
        If ComEingang.Length > 0 Then
            Dim I As Integer = ComEingang.IndexOf(vbCr, 0, StringComparison.CurrentCulture)
            ' A CR at index 0 does not count, so a reply that begins with its terminator keeps the
            ' loop waiting.
            If I > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsMode2Complete() As Boolean
        If ComEingang.Length > 0 Then
            ' Counts CR bytes; more than 15, i.e. at least 16, ends the info read.
            Dim ComArray() As Byte = System.Text.Encoding.ASCII.GetBytes(ComEingang)
            Dim CR As Integer = 0
            For i As Integer = 0 To ComArray.GetUpperBound(0)
                If ComArray(i) = 13 Then CR += 1
            Next
            If CR > 15 Then Return True Else Return False
        Else
            Return False
        End If
    End Function
    Private Function IsTimeout() As Boolean
        ' Compares against the start time plus 5000 ms, so the read loop gives up five seconds
        ' after StartZeit.
        If Environment.TickCount < StartZeit + MaxZeit Then Return False
        Return True
    End Function
    Private Function IntToString(ByVal I As Integer) As String
        Try
            Dim T As String = I.ToString(CI).Trim
            ' Pads to at least three digits: 7 gives 007, 42 gives 042, 507 stays 507 and 1234
            ' stays 1234.
            Select Case T.Length
                Case 1
                    Return ("00" & T).Trim
                Case 2
                    Return ("0" & T).Trim
                Case 3
                    Return T.Trim
                Case Else
                    Return I.ToString(CI).Trim
            End Select
        Catch ex As Exception
            WriteError("Function IntToString, I = " & I.ToString(CI), ex)
            Return I.ToString(CI).Trim
        End Try
    End Function
End Class
