' Drives a serial photometer through framed text requests and finds the port it is attached to.
' Most request methods set Command (STX, a command letter, semicolon-separated arguments, ETX) and
' ComAbr, then call Clear. Clear writes the command, polls the port with DoEvents until ETX or a
' timeout, and leaves the decoded reply in ComEingang, which the method returns. FindPhotometer
' tries candidate ports through SetPhotometer, which opens a port and sends the remote-start
' request; on a "TRUE" reply, PhotometerAntwortTrue loads serial number, firmware, UV border and
' connection type into the parent form's device record. Separately, the one-second timer handler
' Uhr_Tick gathers frames into UhrEingang and STAT. SetMyParent has to be assigned before anything
' else, because it creates the serial port and nearly every path logs or reports through the
' parent form, and WriteError can hand certain HRESULTs to HandlePortException to reset the
' connection state.
Option Strict On
Imports System
Imports System.Globalization
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Management
Imports System.IO
Imports System.IO.Ports
Imports System.Windows.Forms.Clipboard

''' <summary>
''' Implements IDisposable. After Dispose has run, the disposed flag makes Clear and Uhr_Tick return
''' early, ends WaitForCuvette's polling, and makes StartRemote and StartOnlineMode refuse to send.
''' The parent is asked to run CreateNewCom whenever its _Make_New_Com flag is set at dispose time.
''' </summary>
Friend Class clsRemoteControl
    Implements IDisposable

#Region " --- Variables --- "

    ''' <summary>
    ''' Exposed as IsDisposed. The polling loops in Clear and WaitForCuvette read it on every pass,
    ''' so a dispose triggered from inside a DoEvents call ends them.
    ''' </summary>
    Private disposed As Boolean = False
    ''' <summary>
    ''' Owning form, assigned only through SetMyParent. Logging, localisation, the status bar, the
    ''' device record and the progress bar are all reached through it, so it must be set before any
    ''' request or search runs.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing

    ''' <summary>
    ''' Invariant culture used for numbers written into commands and status texts, so they never
    ''' pick up locale separators.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' Frame markers: a request goes out as STX, command letter, semicolon, arguments, ETX; for
    ''' example GetZero sends STX &amp; "z;a" &amp; ETX. Clear and Uhr_Tick take the reply text
    ''' between the first STX and the first ETX of the received data.
    ''' </summary>
    Private STX As Char = Chr(2)
    Private ETX As Char = Chr(3)
    Private SEP As Char = Chr(59) ';

    ''' <summary>
    ''' Command string of the request in flight. Clear writes it to the port and drops any received
    ''' chunk that contains it, treating such a chunk as an echo.
    ''' </summary>
    Private Command As String = String.Empty
    ''' <summary>
    ''' Abbreviation of the request in flight, set before each Clear. Clear shortens its timeout to
    ''' 10 s for "R" and "U", gives up after 3 s for "R", and for "U" keeps the whole payload
    ''' instead of cutting it after the first semicolon. Uhr_Tick looks for STX, this value and a
    ''' semicolon to recognise an answer.
    ''' </summary>
    Private ComAbr As String = String.Empty
    ''' <summary>
    ''' Assigned "ERROR" when Clear hits a port failure; callers read results from ComEingang, not
    ''' from this field.
    ''' </summary>
    Private Eingang As String = String.Empty
    ''' <summary>
    ''' Working copy of the timer buffer in Uhr_Tick. It keeps its value between ticks unless a
    ''' frame is accepted, and its length drives Counter and ComLength.
    ''' </summary>
    Private Eingang2 As String = String.Empty

    ''' <summary>
    ''' Result of the last Clear: the decoded reply text, or "ERROR" when no complete frame arrived,
    ''' the reply was empty, the form is closing or an exception occurred. The request methods
    ''' return it directly.
    ''' </summary>
    Private ComEingang As String = String.Empty
    ''' <summary>
    ''' Wavelength string of the last GoToW, or the end wavelength of the last GetZeroScan. It is
    ''' stored before the command is sent, so it changes even when the device does not answer.
    ''' </summary>
    Private LastWaveLengthPosition As String = String.Empty
    ''' <summary>
    ''' Collects the raw chunks read during one Clear. It is emptied at the start of each Clear, and
    ''' its text is copied to the clipboard when a frame is left unterminated.
    ''' </summary>
    Private strbldComEingang As StringBuilder = Nothing

    ''' <summary>
    ''' Last frame decoded by Uhr_Tick, or "WRONGCOMMAND" for an unrecognised frame. It is exposed
    ''' read-write through Data.
    ''' </summary>
    Private UhrEingang As String = String.Empty
    ''' <summary>
    ''' Raw text gathered by Uhr_Tick across ticks. It is emptied only when a tick ends with STAT
    ''' True, so unaccepted data stays and is parsed again together with the next bytes.
    ''' </summary>
    Private strbldUhrEingang As StringBuilder = Nothing

    ''' <summary>
    ''' Serial number and firmware text: "0000" and "0.900" after construction, dashes while
    ''' SetPhotometer probes a port, then the fields split from the GetSer reply in
    ''' PhotometerAntwortTrue.
    ''' </summary>
    Private mySN As String = String.Empty
    Private myFirmware As String = String.Empty

    ''' <summary>
    ''' Error text exposed as Error_Message. Most paths write a localized text here together with
    ''' STAT = False; Uhr_Tick writes the literal "WRONGCOMMAND ERROR!".
    ''' </summary>
    Private InternalErrorMessage As String = String.Empty
    ''' <summary>
    ''' Exposed as Status. It turns False after a failed request, search or timer frame, and True
    ''' after a successful search or close, an accepted timer frame or a timer frame containing
    ''' "true". A request that simply succeeds does not set it back to True.
    ''' </summary>
    Private STAT As Boolean = True

    Private K(2) As String
    ''' <summary>
    ''' Exposed as Busy; FindPhotometer sets it while it searches for the device.
    ''' </summary>
    Private Beschäftigt As Boolean = False

    ''' <summary>
    ''' Set by the parent through UV_IS_Is_Disposed; FindPhotometer checks it between its search
    ''' phases and stops early when it is set.
    ''' </summary>
    Private UVIS_Disposed As Boolean = False

    ''' <summary>
    ''' Updated by Uhr_Tick. ComLength is the length of the last accepted timer frame and is shown
    ''' in the status bar. Counter rises on each tick whose working text is empty or as long as the
    ''' previous frame.
    ''' </summary>
    Private Counter As Integer = 0
    Private ComLength As Integer = 0

    ''' <summary>
    ''' Windows Forms timer, so its Tick runs on the UI thread and may touch status-bar controls
    ''' directly. SetMyParent sets its interval to 1000 ms and leaves it off until Timer_On is set.
    ''' </summary>
    Private WithEvents Uhr As Timer = Nothing
    ''' <summary>What the caller last set through Timer_On; the tick turns the timer back on only then.</summary>
    Private UhrAn As Boolean = False
    ''' <summary>
    ''' Serial port to the photometer. CreateNewSerialPort replaces it, and ClearCom releases it and
    ''' sets it to Nothing, so FindPhotometer and ResetCom create a new one after clearing.
    ''' </summary>
    Friend WithEvents Com1 As System.IO.Ports.SerialPort = Nothing
    ''' <summary>
    ''' Base stream of Com1. It is fetched again every time the port is opened, and closed before
    ''' the port itself whenever the port is released.
    ''' </summary>
    Friend Com1Stream As Stream = Nothing
    ''' <summary>
    ''' Padding for the seven-character count field in the status bar: entry n holds 7 − n spaces,
    ''' so entry 3 followed by a three-digit number gives exactly seven characters.
    ''' </summary>
    Friend LeerString(6) As String
    ''' <summary>
    ''' Substrings that mark a WMI device name as excluded. GetFriendlyNames loops over its bounds,
    ''' so it must be set through Set_Exclusions before a search on a system where WMI answers.
    ''' </summary>
    Private Exclusions() As String
    ''' <summary>
    ''' Makes SendVersionMessage log the connection line only once per instance, however often the
    ''' device is found again.
    ''' </summary>
    Private VersionMessageIsSend As Boolean = False
    ''' <summary>
    ''' Ports excluded by the last GetFriendlyNames run. The port name is used as the key and the
    ''' stored item is a fixed text, so FindPhotometer's Contains(portName) finds them. It is
    ''' cleared at the start of each GetFriendlyNames.
    ''' </summary>
    Private RestrictedPorts As New Microsoft.VisualBasic.Collection

#End Region

    ''' <summary>
    ''' HRESULTs checked by WriteError. A match on entry 0, 1 or 4 calls HandlePortException with
    ''' that index, which selects the message key "Error_0", "Error_1" or "Error_4". Entry 2 ends
    ''' WriteError without further action, and any other code is only logged.
    ''' </summary>
    Private hresults As Integer() = _
        {-2147024891, -2146233079, -2146232059, -2146233083, _
         -2146232800, -2147467264, -2146232832, -2146232798}

    ''' <summary>
    ''' Exit flag of Clear's wait loop. It is set when ETX arrives, when the parent or this instance
    ''' is disposed, at the 3 s cutoff for "R", or when the overall timeout passes.
    ''' </summary>
    Private Abbrechen As Boolean = False
    Private DataReceived As Boolean = False
    ''' <summary>
    ''' Counts failed port opens in SetPhotometer. The first two failures are not logged, and from
    ''' the third on each failure goes to the error log; nothing here resets the count.
    ''' </summary>
    Private SuchZähler As Integer = 0
    ''' <summary>
    ''' Tick count of the last HandlePortException. An automatic reconnect is tried only when more
    ''' than 180000 ms (three minutes) have passed since then.
    ''' </summary>
    Private ErrorTimer As Integer = 0

    Friend ReadOnly Property Last_Wave_Length_Position() As String
        Get
            Return LastWaveLengthPosition
        End Get
    End Property


    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    Friend ReadOnly Property Error_Message() As String
        Get
            Return InternalErrorMessage
        End Get
    End Property

    Friend WriteOnly Property UV_IS_Is_Disposed() As Boolean
        Set(ByVal value As Boolean)
            Me.UVIS_Disposed = value
        End Set
    End Property

    Friend ReadOnly Property Status() As Boolean
        Get
            Return Me.STAT
        End Get
    End Property

    ''' <summary>
    ''' Setting True also opens the port if it is closed, so SetMyParent must have created the port
    ''' first. The getter reads Uhr.Enabled, which Uhr_Tick holds False while a tick runs, so it can
    ''' read False during a tick even though the timer was switched on.
    ''' </summary>
    Friend Property Timer_On() As Boolean
        Get
            Return Me.Uhr.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.UhrAn = Value
            Me.Uhr.Enabled = Value
            If Me.Uhr.Enabled Then
                If Not Me.Com1.IsOpen Then
                    Me.Com1.Open()
                    Me.Com1Stream = Me.Com1.BaseStream()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this only replaces the decoded text; the raw timer buffer strbldUhrEingang is left
    ''' untouched.
    ''' </summary>
    Friend Property Data() As String
        Get
            Return Me.UhrEingang
        End Get
        Set(ByVal Value As String)
            Me.UhrEingang = Value
        End Set
    End Property

    Friend ReadOnly Property Busy() As Boolean
        Get
            Return Me.Beschäftigt
        End Get
    End Property

    Friend WriteOnly Property Set_Exclusions() As String()
        Set(ByVal value As String())
            Me.Exclusions = value
        End Set
    End Property

#Region " --- Const & Dispose --- "

    ''' <summary>
    ''' Releases resources only on the first call with disposing True. Both dispose flags are set
    ''' and the parent's _Make_New_Com is checked on every call, so a repeated Dispose can trigger
    ''' CreateNewCom again. Exceptions are logged rather than thrown.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not disposed Then
                If disposing Then
                    ' Release other disposable objects used by this object here.
                    Me.CleanUP()
                    disposed = True
                End If
            End If
            Me.UVIS_Disposed = True
            Me.disposed = True
            If Me.MyParent._Make_New_Com Then
                Me.MyParent.CreateNewCom()
            End If
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Standard IDisposable entry: managed cleanup through Dispose(True), followed by
    ''' SuppressFinalize.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the buffers, stops the timer and releases the port. The timer is disabled before
    ''' ClearCom, so no later tick reaches Com1 once it has been set to Nothing.
    ''' </summary>
    Private Sub CleanUP()
        Try
            Me.LeerString = Nothing
            Me.Exclusions = Nothing

            Me.K = Nothing
            Me.LeerString = Nothing
            Me.Exclusions = Nothing
            Me.K = Nothing
            Me.strbldComEingang.Remove(0, Me.strbldComEingang.Length)
            Me.strbldComEingang = Nothing

            Me.strbldUhrEingang.Remove(0, Me.strbldUhrEingang.Length)
            Me.strbldUhrEingang = Nothing

            If Not Me.Uhr Is Nothing Then
                Me.Uhr.Enabled = False
                Me.Uhr = Nothing
            End If

            If Not Me.Com1 Is Nothing Then
                Me.ClearCom(False)
            End If
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the caller name and exception text to the parent's error log, then checks the
    ''' exception's HRESULT against hresults (see there for the mapping). Any failure inside is
    ''' caught and dropped, so error reporting does not throw back into the request methods.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim myString As String = "Class clsRemoteControl" & vbCrLf
            If e Is Nothing Then
                myString &= ", " & Caller & vbCrLf
                Me.MyParent.WriteErrorM(myString)
            Else
                myString &= ", " & Caller & vbCrLf & e.ToString
                Me.MyParent.WriteErrorM(myString, e)
            End If

            Dim Errorcode As Integer = System.Runtime.InteropServices.Marshal.GetHRForException(e)

            Select Case Errorcode
                Case Me.hresults(0)
                    Me.HandlePortException(0)

                Case Me.hresults(1)
                    Me.HandlePortException(1)

                Case Me.hresults(2)
                    Return

                Case Me.hresults(4)
                    Me.HandlePortException(4)
            End Select
            Return
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Text-only variant for reports without an exception, such as Clear's unterminated-frame
    ''' message; it does no HRESULT handling.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal Fehler As String)
        Try
            Dim myString As String = "Class clsRemoteControl" & vbCrLf
            myString &= ", " & Caller & vbCrLf & Fehler
            Me.MyParent.WriteErrorM(myString)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Builds the buffers and the timer and sets placeholder serial and firmware values. The serial
    ''' port is created later by SetMyParent. An exception here is caught and dropped.
    ''' </summary>
    Friend Sub New()
        Try
            Me.mySN = "0000"
            Me.myFirmware = "0.900"

            Me.K.Initialize()
            Me.LeerString.Initialize()

            Me.strbldComEingang = New StringBuilder(20000)
            Me.strbldUhrEingang = New StringBuilder(5000)
            Me.Uhr = New Timer()

            Me.K(0) = STX & "NUV"
            Me.K(1) = STX & "NV"

            Me.LeerString(0) = "       "
            Me.LeerString(1) = "      "
            Me.LeerString(2) = "     "
            Me.LeerString(3) = "    "
            Me.LeerString(4) = "   "
            Me.LeerString(5) = "  "
            Me.LeerString(6) = " "
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Assigning the parent sets the timer to 1000 ms, leaves it off and creates a fresh serial
    ''' port. MyParent is stored first so that CreateNewSerialPort can log through it if it fails.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return Me.MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            Me.MyParent = Value
            Me.Uhr.Interval = 1000
            Me.Uhr.Enabled = False
            Me.CreateNewSerialPort()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Probes one port. It closes the current connection if open, renames the port, opens it and
    ''' sends the remote-start request. It returns that reply, which FindPhotometer compares with
    ''' "TRUE", or "ERROR" when opening throws. Serial number and firmware show dashes while the
    ''' probe runs.
    ''' </summary>
    Private Function SetPhotometer(ByVal PortName As String) As String
        Dim myString As String = String.Empty
        Try
            Me.mySN = "-------"
            Me.myFirmware = "-------"
            If Me.Com1.IsOpen Then
                Me.Com1Stream = Me.Com1.BaseStream
                Try
                    Me.Com1Stream.Close()
                Catch exC1 As Exception
                End Try
                Me.Com1.Close()
            End If
            Me.Com1.PortName = PortName
            Me.Com1.Open()
            Me.Com1Stream = Me.Com1.BaseStream

            myString = Me.StartRemote()
        Catch ex As Exception
            If Me.SuchZähler > 1 Then
                Me.WriteError("Function SetPhotometer, PortName = " & PortName, ex)
            End If
            myString = "ERROR"
            Me.SuchZähler += 1
        End Try
        Return myString
    End Function

    ''' <summary>
    ''' Sets the parent's UV border from the device. The device is queried only when the serial
    ''' number contains "uv" (in any case) and the firmware number is above 1.01; every other case,
    ''' a failed query or an exception stores 340.
    ''' </summary>
    Private Sub SetUVBorder()
        Dim myUVBorder As String = String.Empty
        Try
            Me.myFirmware = Me.myFirmware.Trim
            ' Val reads the leading number with '.' as the decimal point. "1.02" gives 1.02 and
            ' leads to a device query, while "1.01" gives 1.01 and falls back to 340.
            Dim myFirmwareNumber As Double = Val(myFirmware)

            Me.MyParent.SetSNLabel()
            If LCase(mySN).IndexOf("uv", StringComparison.Ordinal) > -1 And myFirmwareNumber > 1.01 Then
                myUVBorder = Me.GetUVBorder()
                If Me.STAT Then
                    myUVBorder = myUVBorder.Trim
                    ' An empty reply becomes a space so that Val returns 0. The stored border is
                    ' the reply plus 1: reply "254" gives 255, and an empty reply gives 1.
                    If myUVBorder = String.Empty Then myUVBorder = " "
                    Me.MyParent._Geraet.UVBorder = CInt(Val(myUVBorder)) + 1
                Else
                    Me.MyParent._Geraet.UVBorder = 340
                End If
            Else
                Me.MyParent._Geraet.UVBorder = 340
            End If
        Catch ex As Exception
            Me.MyParent._Geraet.UVBorder = 340
            Me.WriteError("Sub SetUVBorder, MyParent._Gerät.UVBorder set to 340 nm", ex)
        End Try
    End Sub

    ''' <summary>
    ''' True only when the system lists the port name and the parent's COM checker reports the port
    ''' as free. An exception is logged and yields False.
    ''' </summary>
    Private Function IsPortAvailable(ByVal Name As String) As Boolean
        Try
            Dim coms() As String = System.IO.Ports.SerialPort.GetPortNames
            Dim Element As String = String.Empty
            Dim t As Integer
            For t = coms.GetUpperBound(0) To 0 Step -1
                Element = coms(t)
                If Element = Name And Me.MyParent._COM_Checker.Is_COM_Free(Element) Then
                    Return True
                End If
            Next t
        Catch ex As Exception
            WriteError("Sub IsPortAvailable, Name = " & Name, ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Searches for the photometer and connects, trying in turn the port used last, the WMI-named
    ''' ports, every other system port, and finally the InitialerCOMName port. Each candidate goes
    ''' through SetPhotometer and counts as found only when the reply is "TRUE". A found port is
    ''' registered with the parent's COM checker, and PhotometerAntwortTrue then reads the device
    ''' data. Between phases, the search stops if the parent or this instance has been disposed.
    ''' </summary>
    Friend Sub FindPhotometer()

        Dim COM_Name As String = String.Empty
        Dim myString As String = String.Empty
        Dim myStrings() As String = Nothing
        Try
            ' The old port object is released and a new one created, so the search starts from a
            ' closed port with default settings.
            If Not Me.Com1 Is Nothing Then
                Me.ClearCom(False)
            End If
            Me.CreateNewSerialPort()
            If Me.UVIS_Disposed Or Me.disposed Then Exit Sub
            Me.Beschäftigt = True
            myString = String.Empty
            ' Phase one: the port in BenutzterPortName, which PhotometerAntwortTrue stores after
            ' it reads a serial reply.
            If Me.MyParent._Geraet.BenutzterPortName <> String.Empty Then
                myString = Me.SetPhotometer(Me.MyParent._Geraet.BenutzterPortName)
                If myString = "TRUE" Then
                    Me.MyParent._COM_Checker.Register_COM(Me.MyParent._Geraet.BenutzterPortName, _
                        "clsRemoteControl, FindPhotometer, Geraet.BenutzterPortName", "Photometer")
                End If
            End If
            Dim t As Integer
            If myString <> "TRUE" Then
                If Me.UVIS_Disposed Or Me.disposed Then Exit Sub
                ' Phase two: ports that have a WMI device name, without the excluded ones.
                myStrings = Me.GetFriendlyNames()
                If myStrings.Length = 0 Then
                    Me.Beschäftigt = False
                Else
                    Dim myNames As String = String.Empty
                    ' Joins the names for the parent's COM_List; {"COM3", "COM5"} gives "COM3;
                    ' COM5".
                    For t = 0 To myStrings.Length - 2
                        myNames &= myStrings(t) & "; "
                    Next t
                    myNames &= myStrings(myStrings.Length - 1)
                    Me.MyParent.COM_List = myNames
                    Me.MyParent.ToolStripProgressBar1.Minimum = 0
                    ' The bar runs from 0 to the last index and wraps to 0 when it reaches the
                    ' maximum. With three names, the maximum is 2 and the value steps 0 → 1 → 2 →
                    ' 0.
                    Me.MyParent.ToolStripProgressBar1.Maximum = myStrings.GetUpperBound(0)
                    Me.MyParent.ToolStripProgressBar1.Value = 0
                    Me.MyParent.ToolStripProgressBar1.Visible = True
                    Dim CopyComName As New StringBuilder(1000)

                    ' Candidates are tried from the last entry to the first. Names failing
                    ' PortNameIsOK, and ports the parent's COM checker reports as taken, are
                    ' skipped without being opened.
                    For t = myStrings.GetUpperBound(0) To 0 Step -1
                        If Me.PortNameIsOK(myStrings(t)) Then
                            COM_Name = myStrings(t)
                            Try
                                If Me.MyParent._COM_Checker.Is_COM_Free(COM_Name) Then
                                    myString = Me.SetPhotometer(COM_Name)
                                    If myString = "TRUE" Then
                                        Me.MyParent._COM_Checker.Register_COM(COM_Name, _
                                            "clsRemoteControl, FindPhotometer (GetFriendlyNames)", "Photometer")
                                        Me.MyParent._Writer.Save_Message = "   --- connected to " & COM_Name & _
                                            " from GetFriendlyNames"
                                        Exit For
                                    End If
                                End If
                            Catch ex As Exception
                                Me.WriteError("Sub FindPhotometer(1)", ex)
                            End Try
                        Else
                            Me.MyParent._Writer.Save_Message = " --- found special com cPorts(" & _
                                t.ToString(Me.CI) & ") : " & myStrings(t)
                        End If
                        If Me.MyParent.ToolStripProgressBar1.Value < Me.MyParent.ToolStripProgressBar1.Maximum Then
                            Me.MyParent.ToolStripProgressBar1.Value += 1
                        Else
                            Me.MyParent.ToolStripProgressBar1.Value = 0
                        End If
                        ' Each name is appended to a list that goes to the clipboard after the
                        ' loop.
                        CopyComName.Append(" - " & COM_Name & vbCrLf)
                    Next t

                    If CopyComName.ToString.Length > 0 Then
                        System.Windows.Forms.Clipboard.SetText(CopyComName.ToString)
                    End If
                End If
            End If
            If Me.UVIS_Disposed Or Me.disposed Then
                Me.MyParent.ToolStripProgressBar1.Visible = False
                Exit Sub
            End If

            ' Phase three: every system port that was not already tried in phase two and was not
            ' excluded by GetFriendlyNames.
            If myString <> "TRUE" Then
                Dim myPorts As String() = System.IO.Ports.SerialPort.GetPortNames()

                If myPorts.Length = 0 Then
                    Me.Beschäftigt = False
                Else
                    Me.MyParent.ToolStripProgressBar1.Minimum = 0
                    Me.MyParent.ToolStripProgressBar1.Maximum = myPorts.GetUpperBound(0)
                    Me.MyParent.ToolStripProgressBar1.Value = 0
                    Me.MyParent.ToolStripProgressBar1.Visible = True
                    Dim CopyComName As New StringBuilder(1000)

                    For t = myPorts.GetUpperBound(0) To 0 Step -1
                        If Me.PortNameIsOK(myPorts(t)) Then
                            Try
                                COM_Name = myPorts(t)
                                If Me.MyParent._COM_Checker.Is_COM_Free(COM_Name) Then
                                    ' Array.IndexOf skips names already probed in phase two.
                                    If Array.IndexOf(myStrings, COM_Name, 0) = -1 Then
                                        If Not Me.RestrictedPorts.Contains(COM_Name) Then
                                            myString = Me.SetPhotometer(COM_Name)
                                            If myString = "TRUE" Then
                                                Me.MyParent._COM_Checker.Register_COM(COM_Name, _
                                                    "clsRemoteControl, FindPhotometer (GetPortList)", "Photometer")
                                                Me.MyParent._Writer.Save_Message = "   --- connected to " & COM_Name & _
                                                    " from GetPortList"
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                Me.WriteError("Sub FindPhotometer(2)", ex)
                            End Try
                        Else
                            Me.MyParent._Writer.Save_Message = " --- found special com cPorts2(" & _
                                t.ToString(Me.CI) & ") : " & myPorts(t)
                        End If

                        If Me.MyParent.ToolStripProgressBar1.Value < Me.MyParent.ToolStripProgressBar1.Maximum Then
                            Me.MyParent.ToolStripProgressBar1.Value += 1
                        Else
                            Me.MyParent.ToolStripProgressBar1.Value = 0
                        End If
                        CopyComName.Append(" - " & COM_Name & vbCrLf)
                    Next t
                    If CopyComName.ToString.Length > 0 Then
                        System.Windows.Forms.Clipboard.SetText(CopyComName.ToString)
                    End If
                End If
            End If
            If Me.UVIS_Disposed Or Me.disposed Then
                Me.MyParent.ToolStripProgressBar1.Visible = False
                Exit Sub
            End If

            If myString = "TRUE" Then
                Me.PhotometerAntwortTrue()
            Else

                ' Last fallback: the InitialerCOMName port, accepted only with 4 to 6 characters,
                ' i.e. "COM1" up to "COM999".
                If Me.MyParent._Geraet.InitialerCOMName <> String.Empty And _
                    Me.MyParent._Geraet.InitialerCOMName.Length > 3 And _
                    Me.MyParent._Geraet.InitialerCOMName.Length < 7 Then
                    If Me.MyParent._COM_Checker.Is_COM_Free(Me.MyParent._Geraet.InitialerCOMName) Then
                        myString = Me.SetPhotometer(Me.MyParent._Geraet.InitialerCOMName)
                        If myString = "TRUE" Then
                            Me.MyParent._COM_Checker.Register_COM(Me.MyParent._Geraet.InitialerCOMName, _
                                "clsRemoteControl, FindPhotometer (_Geraet.InitialerCOMName)", "Photometer")
                            Me.PhotometerAntwortTrue()
                            Me.MyParent._Writer.Save_Message = "   --- connected to " & _
                                Me.MyParent._Geraet.InitialerCOMName & " (com.ini)"
                            System.Windows.Forms.Clipboard.SetText(" - " & Me.MyParent._Geraet.InitialerCOMName)
                        End If
                    End If
                End If

                If myString <> "TRUE" Then
                    If Me.UVIS_Disposed Or Me.disposed Then
                        Me.MyParent.ToolStripProgressBar1.Visible = False
                        Exit Sub
                    End If

                    ' No port answered. STAT becomes False with the localized error text, and the
                    ' failure is logged with code 1010. Without the parent's language object, the
                    ' method returns before the text is set.
                    Me.STAT = False
                    If Me.MyParent._lang Is Nothing Then
                        Me.MyParent.ToolStripProgressBar1.Visible = False
                        Exit Sub
                    End If
                    Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
                    myString = " - no photometer detected"
                    Me.MyParent._Writer.Save_Message = myString
                    Me.MyParent._Log_Writer.WriteLog(myString, 1, 1010)
                End If
            End If
            Me.Beschäftigt = False
        Catch ex As Exception
            Me.WriteError("Sub FindPhotometer(3)", ex)
        End Try
        ' Hidden on every path that reaches this point, including after an exception.
        Me.MyParent.ToolStripProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Accepts a port name only when the text after its first three characters has at most three
    ''' characters and contains no ASCII letter. "COM7" and "COM12" pass; "COM1234" (four digits)
    ''' and "COMA" fail. A name shorter than three characters makes Substring throw; this is logged
    ''' and the name is accepted.
    ''' </summary>
    Private Function PortNameIsOK(ByVal PortName As String) As Boolean
        Try
            Dim myPart As String = PortName.Substring(3)
            If myPart.Length > 3 Then
                Return False
            End If
            Dim i As Integer
            For i = 0 To 25
                If myPart.IndexOf(Chr(i + 65)) > -1 Then
                    Return False
                End If
                If myPart.IndexOf(Chr(i + 97)) > -1 Then
                    Return False
                End If
            Next i
        Catch ex As Exception
            Me.WriteError("Function PortNameIsOK, PortName = " & PortName, ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs after a successful probe. It enables the method window's context menu and asks for the
    ''' serial reply. If the reply holds a semicolon at index 3 or later, it stores serial number
    ''' and firmware, sets the UV border and connection type, remembers the port, warns about a
    ''' reported cuvette and reads the turbidimeter air value.
    ''' </summary>
    Private Sub PhotometerAntwortTrue()
        Dim mySerialReply As String = String.Empty
        Try
            mySerialReply = String.Empty
            Me.STAT = True

            If Not Me.MyParent._Methoden_Fenster Is Nothing Then
                If Not Me.MyParent._Methoden_Fenster.IsDisposed Then
                    Me.MyParent._Methoden_Fenster.EnableContextMenu()
                End If
            End If
            mySerialReply = Me.GetSer
            ' A reply "UV1234;1.05" splits into serial "UV1234" and firmware "1.05"; because the
            ' serial contains "uv", the connection type becomes UV_VIS. A reply without such a
            ' semicolon is kept whole as the serial number, with dashes as firmware.
            If mySerialReply.IndexOf(";", 3, StringComparison.Ordinal) > 1 Then
                Dim mySerialNumberString() As String = mySerialReply.Split(CChar(";"))
                Me.mySN = mySerialNumberString(0).Trim
                Me.myFirmware = mySerialNumberString(1).Trim

                Me.MyParent._Geraet.Seriennummer = Me.mySN
                Me.MyParent._Geraet.PhotometerVersion = Me.myFirmware

                Me.SendVersionMessage(Me.mySN, Me.myFirmware)

                ' SetUVBorder reads mySN and myFirmware, so it has to run after both are assigned.
                Me.SetUVBorder()

                If Me.mySN <> String.Empty Then
                    If LCase(mySN).IndexOf("uv", StringComparison.Ordinal) > -1 Then
                        Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS
                        If Not Me.MyParent._Standard_Fenster Is Nothing Then
                            Me.MyParent._Standard_Fenster.cmdTrübung.Visible = True
                        End If
                    Else
                        Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.VIS
                    End If
                Else
                    Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE
                End If

                Me.MyParent._Geraet.BenutzterPortName = Me.Com1.PortName
                Dim myCuvette As String = Me.GetCuvette()
                ' These are the same cuvette codes that WaitForCuvette accepts when Remove is
                ' False. For any of them, a localized warning is shown before GetAirValue is
                ' called.
                If myCuvette = "2" Or myCuvette = "10" Or myCuvette = "14" Or _
                    myCuvette = "20" Or myCuvette = "40" Or myCuvette = "50" Then
                    Dim myMessage As String = Me.MyParent._lang.GetLangVal("General", "ProbeEntfernen")
                    MessageBox.Show(myMessage, Me.MyParent._lang.GetLangVal("General", "MessageBox Warnung"), _
                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Me.MyParent._Turbidimeter.GetAirValue()
            Else
                Me.mySN = mySerialReply
                Me.myFirmware = "-------"
                Me.MyParent._Geraet.Seriennummer = Me.mySN
                Me.MyParent._Geraet.PhotometerVersion = Me.myFirmware
                Me.MyParent.SetSNLabel()
            End If

        Catch ex As Exception
            Me.WriteError("Sub PhotometerAntwortTrue", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the current connection by sending the serial-number query. Returns True when the
    ''' reply has more than two characters, and False on an exception.
    ''' </summary>
    Friend Function QuickFind() As Boolean
        QuickFind = False
        Try
            Dim myString As String = String.Empty

            myString = Me.GetSer
            If myString.Length > 2 Then
                QuickFind = True
            End If
        Catch ex As Exception
            Me.WriteError("Function QuickFind", ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends the stop-remote request. On "TRUE" it resets the serial number, STAT and connection
    ''' type and releases the port. Otherwise it sets STAT False with the error text and leaves the
    ''' port open.
    ''' </summary>
    Friend Sub ClosePhotometer()
        Dim myString As String = String.Empty
        Try
            myString = Me.StopRemote()
            If myString = "TRUE" Then
                Me.mySN = "--------"
                Me.MyParent._Geraet.Seriennummer = "--------"
                Me.STAT = True
                Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE
                If Not Me.Com1 Is Nothing Then
                    Me.ClearCom(False)
                End If
            Else
                Me.STAT = False
                Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            End If
        Catch ex As Exception
            Me.WriteError("Sub ClosePhotometer", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends Command and waits for the framed reply, leaving the decoded text in ComEingang. It
    ''' chooses a timeout, empties the buffers, opens the port if needed and writes the command. It
    ''' then polls with DoEvents until ETX, a timeout or form closing, cuts out the text between STX
    ''' and ETX, repairs characters, and removes everything up to the first semicolon.
    ''' </summary>
    Private Sub Clear()
        ' Löscht den Eingang der seriellen Schnittstelle
        Dim IndexSTX7 As Int32 = -99
        Dim IndexETX7 As Int32 = -99
        Dim Uhrzeit As Int32 = -99

        Dim myString As String = String.Empty
        Dim Sekunden As Int32 = -99
        Dim MaxZeit As Int32 = 160
        Dim StrBuild As StringBuilder = Nothing
        Dim E As String = String.Empty

        Try

            ' In energy-saving mode or after dispose, it returns before ComEingang is reset, so
            ' the caller returns the reply of the previous request.
            If Me.disposed Or Me.MyParent._Software.EnergieSparModus Then Exit Sub

            ' Timeouts are 160 s by default, 300 s for a UV-VIS device and 10 s for "R" and "U".
            ' The "R"/"U" rule is checked last and wins, so GetSer on a UV-VIS device waits at
            ' most 10 s.
            If Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.UV_VIS Then MaxZeit = 300
            If Me.ComAbr = "R" Or Me.ComAbr = "U" Then MaxZeit = 10

            Me.ComEingang = String.Empty
            Me.strbldComEingang.Remove(0, Me.strbldComEingang.Length)

            If Not Me.Com1 Is Nothing Then
                Try
                    If Not Me.Com1.IsOpen Then
                        Me.Com1.Open()
                        Me.Com1Stream = Me.Com1.BaseStream
                    End If
                Catch ex As Exception
                    Me.WriteError("Sub Clear(I)", ex)
                    Eingang = "ERROR"
                    Me.STAT = False
                    Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
                End Try

                ' Discarding both buffers keeps bytes from earlier requests or timer traffic out
                ' of this reply.
                Me.Com1.DiscardInBuffer()
                Me.Com1.DiscardOutBuffer()

                Me.Com1.Write(Me.Command)
                If Not disposed Then
                    Me.Abbrechen = False
                    Me.DataReceived = False
                    If Not Me.Com1 Is Nothing Then
                        Uhrzeit = Environment.TickCount
                        Me.MyParent.ToolStripStatusLabel20.Text = "0s -> " & MaxZeit.ToString(Me.CI) & "s max."
                        Me.MyParent.ToolStripStatusLabel20.Visible = True
                        Me.MyParent.StatusStrip1.Refresh()
                        Dim myStatusLabel4 As String = Me.MyParent._lang.GetLangVal("frmUVIS", "StatusLabel4")
                        Do
                            ' DoEvents keeps the form responsive during the wait. Because it can
                            ' run other handlers, the loop re-checks the port, the parent and this
                            ' instance on every pass.
                            Application.DoEvents()
                            myString = String.Empty
                            Try
                                If Not Me.Com1.IsOpen Then
                                    Me.Com1.Open()
                                    Me.Com1Stream = Me.Com1.BaseStream
                                End If
                            Catch ex As Exception
                                Me.WriteError("Sub Clear(II)", ex)
                                Eingang = "ERROR"
                                Me.STAT = False
                                Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
                            End Try

                            If Me.Com1.IsOpen AndAlso Me.Com1.BytesToRead > 0 Then
                                myString = Me.Com1.ReadExisting
                            End If

                            ' A chunk containing the command text is dropped as an echo, together
                            ' with any other bytes in it. Any other non-empty chunk is kept, and a
                            ' chunk containing ETX ends the wait.
                            If myString.IndexOf(Me.Command, StringComparison.Ordinal) = -1 And myString <> String.Empty Then
                                strbldComEingang.Append(myString)
                                If myString.IndexOf(Me.ETX) > -1 Then
                                    Me.Abbrechen = True
                                End If

                            End If

                            If Me.MyParent.IsDisposed Then Me.Abbrechen = True

                            If Me.IsDisposed Then Me.Abbrechen = True

                            ' "R" requests stop after 3000 ms, even though their timeout is 10 s.
                            If Me.ComAbr = "R" And Environment.TickCount > Uhrzeit + 3000 Then
                                Me.Abbrechen = True
                            End If
                            ' Elapsed seconds for the status label. CInt rounds halves to even, so
                            ' 2500 ms shows 2 s and 3500 ms shows 4 s.
                            Sekunden = CInt((Environment.TickCount - Uhrzeit) / 1000)
                            Me.MyParent.ToolStripStatusLabel20.Text = Sekunden.ToString(Me.CI) & "s -> " & _
                                MaxZeit.ToString(Me.CI) & "s max."
                            Me.MyParent.StatusStrip1.Refresh()

                            If Environment.TickCount > Uhrzeit + MaxZeit * 1000 Then Me.Abbrechen = True

                            ' Only chunks shorter than seven characters update the count label; a
                            ' three-character chunk shows four spaces followed by "3".
                            Dim Anzahl As Integer = myString.Length
                            If Anzahl < 7 Then
                                Me.MyParent.ToolStripStatusLabel4.Text = Me.LeerString(Anzahl) & _
                                    myString.Length.ToString(Me.CI).Trim & " " & myStatusLabel4

                                Me.MyParent.ToolStrip1.Refresh()
                            End If
                        Loop Until Me.DataReceived Or Me.Abbrechen Or Me.MyParent._Software.FormDisposing

                        Me.MyParent.ToolStripStatusLabel20.Visible = False
                        Me.MyParent.StatusStrip1.Refresh()

                        Me.ComEingang = strbldComEingang.ToString

                        IndexSTX7 = Me.ComEingang.IndexOf(Me.STX)
                        IndexETX7 = Me.ComEingang.IndexOf(Me.ETX)

                        ' STX arrived without ETX. An ETX is appended so the payload can still be
                        ' cut out below. The user sees a localized error with the serial number in
                        ' place of "XXXXXXXX", and any raw data goes to the clipboard and the
                        ' message log.
                        If IndexSTX7 > -1 And IndexETX7 = -1 Then
                            Me.ComEingang &= Me.ETX
                            StrBuild = New StringBuilder(200)
                            E = Me.MyParent._lang.GetLangVal("General", "CriticalPhotometerError1")
                            StrBuild.Append(E.Replace("XXXXXXXX", Me.MyParent._Geraet.Seriennummer) & vbCrLf)
                            If Me.strbldComEingang.ToString.Length > 0 Then
                                System.Windows.Forms.Clipboard.SetText(Me.strbldComEingang.ToString)
                                StrBuild.Append(Me.MyParent._lang.GetLangVal("General", _
                                    "CriticalPhotometerError2") & vbCrLf)
                                Me.MyParent._Writer.Save_Message = " --- critical photometer error, " & _
                                    "reveived data written to clipboard, length = " & _
                                    Me.strbldComEingang.ToString.Length.ToString(Me.CI)
                            Else
                                StrBuild.Append(Me.MyParent._lang.GetLangVal("frmUVIS", "MessageBox NoData") & _
                                    vbCrLf)
                                Me.MyParent._Writer.Save_Message = " --- critical photometer error, " & _
                                    "no data reveived"
                            End If
                            System.Windows.Forms.MessageBox.Show(StrBuild.ToString, _
                                Me.MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxIcon.Error)
                            Me.WriteError("Sub Clear", StrBuild.ToString)
                        End If

                        IndexSTX7 = Me.ComEingang.IndexOf(Me.STX)
                        IndexETX7 = Me.ComEingang.IndexOf(Me.ETX)
                        ' Received STX & "R;TRUE" & ETX gives "R;TRUE" here. After
                        ' CorrectCharacters, the step below removes "R;" and ComEingang becomes
                        ' "TRUE". With ETX before STX, or no STX at all, the result is "ERROR".
                        If IndexSTX7 > -1 And IndexETX7 > IndexSTX7 Then
                            Me.ComEingang = Me.ComEingang.Substring(IndexSTX7 + 1, _
                                IndexETX7 - IndexSTX7 - 1)
                            Me.ComEingang = Me.CorrectCharacters(Me.ComEingang)
                        Else
                            Me.ComEingang = "ERROR"
                        End If

                        If Me.MyParent._Software.FormDisposing Then
                            Me.ComEingang = "ERROR"
                            Me.Abbrechen = True
                        End If
                    Else
                        Exit Sub
                    End If

                    If Me.ComEingang.Length < 1 Then
                        Me.ComEingang = "ERROR"
                        Me.STAT = False
                        Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
                    End If
                    ' IndexSTX7 is reused for the position of the first semicolon. Everything up
                    ' to and including it is removed, except for "U", whose payload
                    ' PhotometerAntwortTrue splits itself.
                    IndexSTX7 = Me.ComEingang.IndexOf(Me.SEP)
                    If IndexSTX7 > -1 And Me.ComAbr <> "U" Then
                        Me.ComEingang = Me.ComEingang.Substring(IndexSTX7 + 1)
                    End If

                End If
            End If
        Catch ex As Exception
            Me.WriteError("Sub Clear(III)", ex)
            Me.Eingang = "ERROR"
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
        Finally
            IndexSTX7 = 0
            IndexETX7 = 0
            Uhrzeit = 0
            Sekunden = 0

            If Not StrBuild Is Nothing Then
                If StrBuild.Length > 0 Then
                    StrBuild.Length = 0
                End If
                StrBuild = Nothing
            End If
            E = String.Empty
            myString = String.Empty
            E = Nothing
            myString = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Polls the port on each timer tick, decodes a complete frame into UhrEingang, and updates
    ''' STAT and the received-count label in the status bar.
    ''' </summary>
    Private Sub Uhr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Uhr.Tick

        Try
            ' The timer is stopped for the whole tick because DoEvents below can deliver another
            ' Tick. The Finally block turns it back on, unless Timer_On switched it off or the
            ' object was disposed meanwhile.
            Me.Uhr.Enabled = False
            If Me.disposed Then
                Me.Uhr.Enabled = False
                Exit Sub
            End If

            If Not Me.Com1.IsOpen Then
                Me.Com1.Open()
                Me.Com1Stream = Me.Com1.BaseStream
            End If

            ' The port is read both before and after DoEvents, so bytes that arrive while other
            ' handlers run are taken in the same tick.
            If Me.Com1.IsOpen AndAlso Me.Com1.BytesToRead > 0 Then
                Me.strbldUhrEingang.Append(Me.Com1.ReadExisting)
            End If
            Application.DoEvents()
            If Me.disposed Then Exit Sub

            If Me.Com1.IsOpen AndAlso Me.Com1.BytesToRead > 0 Then
                Me.strbldUhrEingang.Append(Me.Com1.ReadExisting)
            End If

            Dim EingangOK As Boolean
            Dim IndexSTX As Integer = Me.strbldUhrEingang.ToString.IndexOf(Me.STX)
            Dim IndexETX As Integer = Me.strbldUhrEingang.ToString.IndexOf(Me.ETX)
            ' A frame is complete once the buffer holds an STX followed later by an ETX.
            If IndexSTX > -1 And IndexETX > IndexSTX Then
                EingangOK = True
            Else
                EingangOK = False
            End If

            If EingangOK Then
                Eingang2 = Me.strbldUhrEingang.ToString
                ' Case 1, an answer to the current request type other than "R". The first and last
                ' characters (STX and ETX) are removed, then a trailing CR LF, and the text is
                ' decoded and the buffer emptied.
                If Eingang2.IndexOf(Me.STX & Me.ComAbr & Me.SEP, StringComparison.Ordinal) > -1 And Me.ComAbr <> "R" Then
                    Eingang2 = Eingang2.Substring(1, Eingang2.Length - 2)
                    If Eingang2.Substring(Eingang2.Length - 2, 2) = vbCrLf Then
                        Eingang2 = Eingang2.Substring(0, Eingang2.Length - 2)
                    End If
                    Me.UhrEingang = Me.CorrectCharacters(Eingang2)
                    Eingang2 = String.Empty
                    Me.strbldUhrEingang.Remove(0, Me.strbldUhrEingang.Length)
                    Me.STAT = True
                Else
                    ' Case 2, "R" data. The text is cut from the first STX, then STX, "R" and the
                    ' semicolon are dropped from the front and the last character from the end.
                    ' STX & "R;0.532" & ETX gives "0.532", which is also passed to the parent's
                    ' Line while the online or statistics window is open.
                    If Eingang2.IndexOf(Me.STX & "R" & Me.SEP, StringComparison.Ordinal) > -1 Then
                        IndexSTX = Eingang2.IndexOf(Me.STX)
                        If IndexSTX > 0 Then Eingang2 = Eingang2.Substring(IndexSTX)
                        Eingang2 = Eingang2.Substring(3, Eingang2.Length - 4)
                        Me.UhrEingang = Me.CorrectCharacters(Eingang2)
                        If Me.MyParent.CheckOpenWindow("frmOnline") > -99 Or _
                            Me.MyParent.CheckOpenWindow("frmStatistik") > -99 Then
                            Me.MyParent.Line = Me.UhrEingang
                        End If
                        Me.STAT = True
                    Else
                        ' A working text starting with "aa" loses its first four characters and
                        ' leaves STAT unchanged. Any other frame is marked "WRONGCOMMAND" with
                        ' STAT False.
                        If Eingang2.Substring(0, 2) = "aa" Then
                            Eingang2 = Eingang2.Substring(4)
                        Else
                            Me.UhrEingang = "WRONGCOMMAND"
                            Me.STAT = False
                            Me.InternalErrorMessage = "WRONGCOMMAND ERROR!"
                        End If
                    End If
                End If
            End If

            ' After case 1 the working text is already empty, so Counter rises for each such
            ' frame.
            If Eingang2.Length = 0 Or Eingang2.Length = Me.ComLength Then
                Me.Counter += 1
            End If
            ' "true" or "false" anywhere in the working text, in any case, overrides STAT. If both
            ' are present, False wins because it is checked second.
            If LCase(Eingang2).IndexOf("true", StringComparison.Ordinal) > -1 Then
                Me.STAT = True
            End If
            If LCase(Eingang2).IndexOf("false", StringComparison.Ordinal) > -1 Then
                Me.STAT = False
                Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            End If
            ' On success, the frame length is stored and shown right-aligned in seven characters:
            ' 125 gives four spaces and "125". Otherwise the label shows six spaces and "0", and
            ' the raw buffer is kept for the next tick.
            If Me.STAT Then
                Me.ComLength = Eingang2.Length
                Eingang2 = String.Empty
                Me.strbldUhrEingang.Remove(0, Me.strbldUhrEingang.Length)
                Dim Anzahl As Integer = Me.ComLength.ToString(Me.CI).Trim.Length
                Me.MyParent.ToolStripStatusLabel4.Text = Me.LeerString(Anzahl) & _
                    Me.ComLength.ToString(Me.CI).Trim & " " & Me.MyParent._lang.GetLangVal("frmUVIS", "StatusLabel4")
            Else
                Me.MyParent.ToolStripStatusLabel4.Text = Me.LeerString(1) & "0 " & _
                    Me.MyParent._lang.GetLangVal("frmUVIS", "StatusLabel4")
            End If
            If Me.disposed Then
                Me.Uhr.Enabled = False
                Exit Sub
            End If

        Catch ex As Exception
            Me.WriteError("Sub Uhr_Tick, used com port name = " & Me.Com1.PortName, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
        Finally
            If Me.UhrAn And Not Me.disposed Then Me.Uhr.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Polls GetCuvette about once per second until the wanted state appears, the deadline passes
    ''' (600000 ms, or 1200000 ms with WaitLong), the user cancels through _Software.Abbrechen, or
    ''' something is disposed. Returns "OK", "False", or "NOCONNECTION" when no device is connected.
    ''' _Software.IsBusy is set while it waits.
    ''' </summary>
    Friend Function WaitForCuvette(ByVal Remove As Boolean, ByVal WaitLong As Boolean) As String
        Me.MyParent._Software.Abbrechen = False
        Me.MyParent._Software.IsBusy = True
        Try
            If Me.MyParent._Geraet.ConnectionType = CONNECTION_TYPE.NONE Then
                Me.MyParent._Software.IsBusy = False
                Return "NOCONNECTION"
            End If
            Dim Kuevettenstatus As String
            Dim StartZeit As Int32
            Dim StopZeit As Int32 = 0
            If WaitLong Then
                StopZeit = Environment.TickCount + 1200000
            Else
                StopZeit = Environment.TickCount + 600000
            End If
            Do
                StartZeit = Environment.TickCount
                Kuevettenstatus = Me.GetCuvette
                ' GetCuvette never returns an empty string (it maps that to "ERROR"), so Asc
                ' always has a character to read. A reply starting with character code 8 is
                ' handled as code "40".
                If Asc(Kuevettenstatus) = 8 Then Kuevettenstatus = "40"
                If Remove Then
                    ' With Remove, it waits for "0". Otherwise any of the listed codes counts,
                    ' followed by a 1000 ms WaitEvent before returning.
                    If Kuevettenstatus = "0" Then
                        Me.MyParent._Software.IsBusy = False
                        Return "OK"
                    End If
                Else
                    If Kuevettenstatus = "2" Or Kuevettenstatus = "10" Or Kuevettenstatus = "14" _
                         Or Kuevettenstatus = "20" Or Kuevettenstatus = "50" Or Kuevettenstatus = "40" Then
                        Me.MyParent.WaitEvent(1000)
                        Me.MyParent._Software.IsBusy = False
                        Return "OK"
                    End If
                End If
                ' Runs DoEvents until one second after this poll began. The outer test compares
                ' the poll start with the deadline, so the last poll may start just before it.
                Do
                    Application.DoEvents()
                Loop Until Environment.TickCount > StartZeit + 1000 Or Me.MyParent._Software.Abbrechen _
                     Or Me.disposed Or Me.MyParent.IsDisposed
            Loop Until StartZeit > StopZeit Or Me.MyParent._Software.Abbrechen Or Me.disposed _
                 Or Me.MyParent.IsDisposed
            Me.MyParent._Software.IsBusy = False
            Return "False"
        Catch ex As Exception
            Me.WriteError("Function WaitForCuvette, Remove = " & Remove.ToString & _
                ", WaitLong = " & WaitLong.ToString, ex)
            Me.ComEingang = "ERROR"
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Return "False"
        End Try
    End Function

    ''' <summary>
    ''' Sends "i;g" and returns four values, each reply field divided by 10: "2500;3000;3500;4000"
    ''' gives 250, 300, 350 and 400. A leading "S" and a leading semicolon are removed first. A
    ''' reply with fewer than four fields, "ERROR" included, throws at the first missing index; the
    ''' handler marks failure, and the array keeps the values parsed so far with zeros elsewhere.
    ''' </summary>
    Friend Function GetHolmWavelength() As Double()
        Dim myWavelength(3) As Double
        myWavelength.Initialize()
        Try
            Me.ComAbr = "B"
            Me.Command = Me.STX & "i" & Me.SEP & "g" & Me.ETX
            Me.Clear()
            Dim result As String = Me.ComEingang.Trim
            If result.Substring(0, 1) = "S" Then result = result.Substring(1)
            If result.Substring(0, 1) = ";" Then result = result.Substring(1)
            Dim resultAsArray() As String = result.Split(Me.SEP)
            myWavelength(0) = Val(resultAsArray(0)) : myWavelength(0) /= 10
            myWavelength(1) = Val(resultAsArray(1)) : myWavelength(1) /= 10
            myWavelength(2) = Val(resultAsArray(2)) : myWavelength(2) /= 10
            myWavelength(3) = Val(resultAsArray(3)) : myWavelength(3) /= 10
        Catch ex As Exception
            Me.WriteError("Function StartBarCode", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return myWavelength
    End Function

    ''' <summary>
    ''' Sends the four integers of d with invariant formatting: {2500, 3000, 3500, 4000} gives STX
    ''' &amp; "i;s;2500;3000;3500;4000" &amp; ETX. d needs at least four elements; otherwise the
    ''' handler reports failure.
    ''' </summary>
    Friend Function SaveHolmWavelength(ByVal d() As Int32) As String
        Try
            Me.ComAbr = "B"
            Me.Command = Me.STX & "i" & Me.SEP & "s" & Me.SEP & d(0).ToString(Me.CI) & Me.SEP & d(1).ToString(Me.CI) _
                & Me.SEP & d(2).ToString(Me.CI) & Me.SEP & d(3).ToString(Me.CI) & Me.ETX

            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function StartBarCode", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "b;s"; StopBarCode below sends "b;e". Both return ComEingang unchanged.
    ''' </summary>
    Friend Function StartBarCode() As String
        Try
            Me.ComAbr = "B"
            Me.Command = Me.STX & "b" & Me.SEP & "s" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function StartBarCode", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    Friend Function StopBarCode() As String
        Try
            Me.ComAbr = "B"
            Me.Command = Me.STX & "b" & Me.SEP & "e" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function StopBarCode", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "d;a". The delete variants below differ only in the argument after the semicolon.
    ''' </summary>
    Friend Function DelMem() As String
        Try
            Me.ComAbr = "D"
            Me.Command = Me.STX & "d" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function DelMem", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' The sample number is cut to four characters and appended to "b1" without a separator:
    ''' "123456" gives STX &amp; "d;b11234" &amp; ETX.
    ''' </summary>
    Friend Function DelMessungProbeNummer(ByVal ProbeNummer As String) As String
        Try
            If ProbeNummer.Length > 4 Then ProbeNummer = ProbeNummer.Substring(0, 4)

            Me.ComAbr = "D"
            Me.Command = Me.STX & "d" & Me.SEP & "b1" & ProbeNummer & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function DelMessungProbeNummer, ProbeNummer = " & ProbeNummer, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' The user text is cut to ten characters and appended directly to "b4".
    ''' </summary>
    Friend Function DelMessungUser(ByVal User As String) As String
        Try
            If User.Length > 10 Then User = User.Substring(0, 10)
            Me.ComAbr = "D"
            Me.Command = Me.STX & "d" & Me.SEP & "b4" & User & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function DelMessungUser, User = " & User, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' The location text is cut to ten characters and appended directly to "b5".
    ''' </summary>
    Friend Function DelMessungProbeort(ByVal Ort As String) As String
        Try
            If Ort.Length > 10 Then Ort = Ort.Substring(0, 10)
            Me.ComAbr = "D"
            Me.Command = Me.STX & "d" & Me.SEP & "b5" & Ort & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function DelMessungProbeort, Ort = " & Ort, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' An empty method number returns "EMPTY PARAMETER" without contacting the device. Otherwise
    ''' the number is sent after "d;" exactly as given.
    ''' </summary>
    Friend Function DelMet(ByVal MethodNumber As String) As String
        Try
            If MethodNumber = String.Empty Then
                Return "EMPTY PARAMETER"
            End If
            Me.ComAbr = "D"
            Me.Command = Me.STX & "d" & Me.SEP & MethodNumber & Me.ETX
            Me.Clear()
            MethodNumber = String.Empty
        Catch ex As Exception
            Me.WriteError("Function DelMet, MethodNumber = " & MethodNumber, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Single-wavelength form: the same value is both sent and shown.
    ''' </summary>
    Friend Function GoToW(ByVal WaveLength1 As String, ByVal ShowMessage As Boolean, _
        ByVal MakeNoise As Boolean) As String
        Return Me.GoToW(WaveLength1, WaveLength1, ShowMessage, MakeNoise)
    End Function

    ''' <summary>
    ''' Moves to WaveLength1; WaveLength2 only appears in the optional notice window. That window is
    ''' shown before the request (with the system asterisk sound when MakeNoise is set) and hidden
    ''' after Clear returns. An empty WaveLength1 returns "EMPTY PARAMETER".
    ''' </summary>
    Friend Function GoToW(ByVal WaveLength1 As String, ByVal WaveLength2 As String, _
        ByVal ShowMessage As Boolean, ByVal MakeNoise As Boolean) As String
        Try
            If ShowMessage Then
                Dim myString As String = Me.MyParent._lang.GetLangVal("General", "GoingToWL") & _
                    " " & WaveLength2 & " nm"
                Me.MyParent._MNMessage.txtLabel.Text = myString
                Me.MyParent._MNMessage.Text = Me.MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                Me.MyParent._MNMessage.txtLabel.SelectionStart = Me.MyParent._MNMessage.txtLabel.Text.Length
                If MakeNoise Then System.Media.SystemSounds.Asterisk.Play()
                Me.MyParent._MNMessage.Show()
                Me.MyParent._MNMessage.BringToFront()
            End If
            If WaveLength1 = String.Empty Then
                Return "EMPTY PARAMETER"
            End If
            Me.ComAbr = "G"
            Me.Command = Me.STX & "g" & Me.SEP & WaveLength1 & Me.ETX
            Me.LastWaveLengthPosition = WaveLength1
            Me.Clear()
            WaveLength1 = String.Empty
            If ShowMessage Then Me.MyParent._MNMessage.Hide()
        Catch ex As Exception
            Me.WriteError("Function GoToW, WaveLength1 = " & WaveLength1 & ", ShowMessage = " & ShowMessage.ToString _
                & ", MakeNoise = " & MakeNoise.ToString, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "z;a" under abbreviation "Z", the same abbreviation GetZeroScan uses.
    ''' </summary>
    Friend Function GetZero() As String
        Try
            Me.ComAbr = "Z"
            Me.Command = Me.STX & "z" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetZero", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "q;a"; SetUVBorder turns the reply into the parent's UV border.
    ''' </summary>
    Friend Function GetUVBorder() As String
        Try
            Me.ComAbr = "Q"
            Me.Command = Me.STX & "q" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetUVBorder", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "w;a" and removes every semicolon from the result, so "12;5" becomes "125".
    ''' </summary>
    Friend Function GetStrey() As String
        Try
            Me.ComAbr = "W"
            Me.Command = Me.STX & "w" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetStrey", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Me.ComEingang = Me.ComEingang.Replace(";", String.Empty)
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "c;r" and turns the reply into a positive integer. An empty or "TRUE" reply is retried
    ''' once after frmUVIS.Sleep(1000). Only the text before the first semicolon is used. An empty
    ''' or non-positive value is logged and replaced by -99, which the final clamp raises to 1, so
    ''' the result is at least 1; only an exception returns -99.
    ''' </summary>
    Friend Function GetNewRefRawValue() As Int32
        Try
            Me.ComAbr = "C"
            Me.Command = Me.STX & "c" & Me.SEP & "r" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            WriteError("Function GetNewRefRawValue(I)", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
            Return -99
        End Try

        Dim myIndex As Int32 = -99
        Try
            If Me.ComEingang = String.Empty Or Me.ComEingang = "TRUE" Then
                frmUVIS.Sleep(1000)

                Me.ComAbr = "C"
                Me.Command = Me.STX & "c" & Me.SEP & "r" & Me.ETX
                Me.Clear()
            End If
            myIndex = Me.ComEingang.IndexOf(";", StringComparison.Ordinal)
            If myIndex > 0 Then
                Me.ComEingang = Me.ComEingang.Substring(0, myIndex)
            End If
            If Me.ComEingang.Trim = String.Empty Then
                Me.MyParent._Writer.Save_Error(" --- clsRemoteControl, " & _
                    "Function GetNewRefRawValue, ComEingang.Trim is String.Empty, set to -99!")
                Me.ComEingang = "-99"
            End If
            ' Val reads only the leading number, but CInt below parses the whole text: "12abc"
            ' passes this check, then CInt throws and the method returns -99.
            If Val(Me.ComEingang.Trim) < 1 Then
                Me.MyParent._Writer.Save_Error(" --- clsRemoteControl, " & _
                    "Function GetNewRefRawValue, Val(ComEingang.Trim) < 1, set to -99!")
                Me.ComEingang = "-99"
            End If
            myIndex = CInt(Me.ComEingang)
            If myIndex < 1 Then myIndex = 1
        Catch ex As Exception
            WriteError("Function GetNewRefRawValue(II)", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
            Return -99
        End Try
        Return myIndex
    End Function

    ''' <summary>
    ''' Same flow as GetNewRefRawValue but with "c;m", except that a non-positive value becomes "1"
    ''' without a log entry.
    ''' </summary>
    Friend Function GetNewMeasRawValue() As Int32
        Try
            Me.ComAbr = "C"
            Me.Command = Me.STX & "c" & Me.SEP & "m" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            WriteError("Function GetNewMeasRawValue(I)", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
            Return -99
        End Try

        Dim myIndex As Int32 = -99
        Try
            If Me.ComEingang = String.Empty Or Me.ComEingang = "TRUE" Then
                frmUVIS.Sleep(1000)

                Me.ComAbr = "C"
                Me.Command = Me.STX & "c" & Me.SEP & "m" & Me.ETX
                Me.Clear()
            End If
            myIndex = Me.ComEingang.IndexOf(";", StringComparison.Ordinal)
            If myIndex > 0 Then
                Me.ComEingang = Me.ComEingang.Substring(0, myIndex)
            End If
            If Me.ComEingang.Trim = String.Empty Then
                Me.MyParent._Writer.Save_Error(" --- clsRemoteControl, " & _
                    "Function GetNewMeasRawValue, ComEingang.Trim is String.Empty, set to -99!")
                Me.ComEingang = "-99"
            End If
            If Val(Me.ComEingang.Trim) < 1 Then
                Me.ComEingang = "1"
            End If
            myIndex = CInt(Me.ComEingang)
            If myIndex < 1 Then myIndex = 1
        Catch ex As Exception
            WriteError("Function GetNewMeasRawValue(II)", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
            Return -99
        End Try
        Return myIndex
    End Function

    ''' <summary>
    ''' Sends "o;a"; GetScanRawValue below sends "o;b". Both use abbreviation "O".
    ''' </summary>
    Friend Function GetZeroScanRawValue() As String
        Try
            Me.ComAbr = "O"
            Me.Command = Me.STX & "o" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetZeroScanRawValue", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    Friend Function GetScanRawValue() As String
        Try
            Me.ComAbr = "O"
            Me.Command = Me.STX & "o" & Me.SEP & "b" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetScanRawValue", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Zero scan between two wavelengths with an optional lamp character. A null character (CChar
    ''' of an empty string) sends "z;" &amp; WaveLength1 &amp; ";" &amp; WaveLength2. Any other
    ''' character goes directly before WaveLength1: "X", "200", "800" gives STX &amp; "z;X200;800"
    ''' &amp; ETX. An empty wavelength returns "EMPTY PARAMETER".
    ''' </summary>
    Friend Function GetZeroScan(ByVal WaveLength1 As String, ByVal WaveLength2 As String, ByVal Lampe As Char) As String
        Try

            If WaveLength1 = String.Empty Or WaveLength2 = String.Empty Then
                Return "EMPTY PARAMETER"
            End If
            Me.ComAbr = "Z"
            If Lampe = CChar(String.Empty) Then
                Me.Command = Me.STX & "z" & Me.SEP & WaveLength1 & Me.SEP & WaveLength2 & Me.ETX
            Else
                Me.Command = Me.STX & "z" & Me.SEP & Lampe & WaveLength1 & Me.SEP & WaveLength2 & Me.ETX
            End If
            Me.LastWaveLengthPosition = WaveLength2
            Me.Clear()
            WaveLength1 = String.Empty
            WaveLength2 = String.Empty
            ' The parent's _Zero_Scan_Performed is set after the request whatever the reply,
            ' because Clear reports failures only through ComEingang and STAT.
            Me.MyParent._Zero_Scan_Performed = True
        Catch ex As Exception
            Me.WriteError("Function GetZeroScan, WaveLength1 = " & WaveLength1 & ", WaveLength2 = " & _
                WaveLength2 & ", Lampe = " & CType(Lampe, String), ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "e;a" under abbreviation "E"; GetScan below sends "s;a" under "S".
    ''' </summary>
    Friend Function GetExt() As String

        Try
            Me.ComAbr = "E"
            Me.Command = Me.STX & "e" & Me.SEP & "a" & Me.ETX
            Me.Clear()

        Catch ex As Exception
            Me.WriteError("Function GetExt", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try

        Return Me.ComEingang
    End Function

    Friend Function GetScan() As String

        Try
            Me.ComAbr = "S"
            Me.Command = Me.STX & "s" & Me.SEP & "a" & Me.ETX
            Me.Clear()

        Catch ex As Exception
            Me.WriteError("Function GetScan", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try

        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "H" with no argument, under abbreviation "O". A reply longer than 50 characters loses
    ''' everything up to and including its first line feed. Without a line feed, IndexOf gives -1
    ''' and the text stays whole.
    ''' </summary>
    Friend Function GetHolmScan() As String
        Try
            Me.ComAbr = "O"
            Me.Command = Me.STX & "H" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            WriteError("Function GetHolmScan(I)", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Try
            If Me.ComEingang <> "ERROR" And Me.ComEingang.Length > 50 Then
                Dim myIndex As Integer = Me.ComEingang.IndexOf(vbLf, 0, StringComparison.Ordinal)
                Me.ComEingang = Me.ComEingang.Substring(myIndex + 1)
            End If
        Catch ex As Exception
            WriteError("Function GetHolmScan(II)", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' The lamp switches send "lh;1", "lh;0", "ld;1" and "ld;0". Their three-letter abbreviations
    ''' never equal "R" or "U", so Clear uses the 160 s or 300 s timeout.
    ''' </summary>
    Friend Function HalLampOn() As String

        Try
            Me.ComAbr = "LH1"
            Me.Command = Me.STX & "lh" & Me.SEP & "1" & Me.ETX
            Me.Clear()

        Catch ex As Exception
            Me.WriteError("Function HalLampOn", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try

        Return Me.ComEingang
    End Function

    Friend Function HalLampOff() As String

        Try
            Me.ComAbr = "LH0"
            Me.Command = Me.STX & "lh" & Me.SEP & "0" & Me.ETX
            Me.Clear()

        Catch ex As Exception
            Me.WriteError("Function HalLampOff", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try

        Return Me.ComEingang
    End Function

    Friend Function DLampOn() As String

        Try
            Me.ComAbr = "LD1"
            Me.Command = Me.STX & "ld" & Me.SEP & "1" & Me.ETX
            Me.Clear()

        Catch ex As Exception
            Me.WriteError("Function DLampOn", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try

        Return Me.ComEingang
    End Function

    Friend Function DLampOff() As String

        Try
            Me.ComAbr = "LD0"
            Me.Command = Me.STX & "ld" & Me.SEP & "0" & Me.ETX
            Me.Clear()

        Catch ex As Exception
            Me.WriteError("Function DLampOff", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try

        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Both arguments are required and are sent as given: "10" and "5" give STX &amp; "k;10;5"
    ''' &amp; ETX.
    ''' </summary>
    Friend Function GetKin(ByVal IntervalSec As String, ByVal Minutes As String) As String
        Try
            If IntervalSec = String.Empty Or Minutes = String.Empty Then
                Return "EMPTY PARAMETER"
            End If
            Me.ComAbr = "K"
            Me.Command = Me.STX & "k" & Me.SEP & IntervalSec & Me.SEP & Minutes & Me.ETX
            Me.Clear()
            IntervalSec = String.Empty
            Minutes = String.Empty
        Catch ex As Exception
            Me.WriteError("Function GetKin, IntervalSec = " & IntervalSec & ", Minutes = " & Minutes, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "m;a"; GetMemFilt below sends "m;" followed by the method number, and requires that
    ''' number.
    ''' </summary>
    Friend Function GetMemAll() As String
        Try
            Me.ComAbr = "M"
            Me.Command = Me.STX & "m" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetMemAll", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    Friend Function GetMemFilt(ByVal MethodNumber As String) As String
        Try
            If MethodNumber = String.Empty Then
                Return "EMPTY PARAMETER"
            End If
            Me.ComAbr = "M"
            Me.Command = Me.STX & "m" & Me.SEP & MethodNumber & Me.ETX
            Me.Clear()
            MethodNumber = String.Empty
        Catch ex As Exception
            Me.WriteError("Function GetMemFilt, MethodNumber = " & MethodNumber, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "t;" followed by the method number. An empty number returns "EMPTY PARAMETER" without
    ''' contacting the device.
    ''' </summary>
    Friend Function GetMet(ByVal MethodNumber As String) As String
        Try
            If MethodNumber = String.Empty Then
                Return "EMPTY PARAMETER"
            End If
            Me.ComAbr = "T"
            Me.Command = Me.STX & "t" & Me.SEP & MethodNumber & Me.ETX
            Me.Clear()
            MethodNumber = String.Empty
        Catch ex As Exception
            Me.WriteError("Function GetMet, MethodNumber = " & MethodNumber, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try

        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Builds the 24-field method record, each field followed by a semicolon, and sends it with
    ''' "p;". Text fields are truncated first (name 12, unit and form 10, factors 8 characters), and
    ''' decimal commas become dots. Factors and range limits are reformatted by size, and accents
    ''' are replaced. A factor or range above 99999 shows an error box and returns an empty string
    ''' without sending.
    ''' </summary>
    Friend Function SetMet(ByVal M As frmUVIS.MethodParameter) As String

        Try
            ' Verkleinerung der int. Variablen
            If M.MethodName.Length > 12 Then M.MethodName = M.MethodName.Substring(0, 12)
            If M.Unit.Length > 10 Then M.Unit = M.Unit.Substring(0, 10)
            If M.Form.Length > 10 Then M.Form = M.Form.Substring(0, 10)
            If M.F0.Length > 8 Then M.F0 = M.F0.Substring(0, 8)
            If M.F1.Length > 8 Then M.F1 = M.F1.Substring(0, 8)
            If M.F2.Length > 8 Then M.F2 = M.F2.Substring(0, 8)
            If M.F3.Length > 8 Then M.F3 = M.F3.Substring(0, 8)
            If M.F4.Length > 8 Then M.F4 = M.F4.Substring(0, 8)

            ' Commas become dots because Val accepts only '.': "1,5" would otherwise be read as 1.
            M.F0 = M.F0.Replace(",", ".")
            M.F1 = M.F1.Replace(",", ".")
            M.F2 = M.F2.Replace(",", ".")
            M.F3 = M.F3.Replace(",", ".")
            M.F4 = M.F4.Replace(",", ".")

            Dim F(4) As Double
            Dim FaktorenStr(4) As String

            F(0) = Val(M.F0.Trim)
            F(1) = Val(M.F1.Trim)
            F(2) = Val(M.F2.Trim)
            F(3) = Val(M.F3.Trim)
            F(4) = Val(M.F4.Trim)

            Dim Bereich(1) As Double
            Dim BereichStr(1) As String

            Bereich(0) = Val(M.Range1.Trim)
            Bereich(1) = Val(M.Range2.Trim)

            Dim i As Int32 = 0
            Dim conv As Double = 0
            Dim Stellen As Int32

            ' Umwandlung der Faktoren und des 
            ' Lesebereiches in die richtige Reihenfolge.

            ' Faktoren
            For i = 0 To 4
                ' Decimals by size: three below 10, two below 100, one below 1000, none below
                ' 99999. For example, 1.23456 gives "1.235", 45.678 gives "45.68" and 2500.6 gives
                ' "2501". Zero is sent as "0". Format uses the current culture, hence the comma
                ' replacement.
                If Not F(i) = 0.0 Then
                    If Math.Abs(F(i)) < 10 Then
                        conv = Math.Round(F(i), 3) : FaktorenStr(i) = Format(conv, "0.000").Replace(",", ".")
                    End If
                    If Math.Abs(F(i)) >= 10 And Math.Abs(F(i)) < 100 Then
                        conv = Math.Round(F(i), 2) : FaktorenStr(i) = Format(conv, "0.00").Replace(",", ".")
                    End If
                    If Math.Abs(F(i)) >= 100 And Math.Abs(F(i)) < 1000 Then
                        conv = Math.Round(F(i), 1) : FaktorenStr(i) = Format(conv, "0.0").Replace(",", ".")
                    End If
                    If Math.Abs(F(i)) >= 1000 And Math.Abs(F(i)) < 99999 Then
                        conv = Math.Round(F(i), 0) : FaktorenStr(i) = Format(conv, "0")
                    End If
                    If Math.Abs(F(i)) > 99999 Then
                        Dim myMessage As String = "Illegal factor F(" & i.ToString(Me.CI) & "), factor to large!"
                        MessageBox.Show(myMessage, "ERROR", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return String.Empty
                    End If
                Else
                    FaktorenStr(i) = "0"
                End If
            Next i
            ' Stellen
            Stellen = CInt(Val(M.Decimals.Trim))

            ' Lesebereich
            For i = 0 To 1
                ' Range limits use the method's decimal count, capped at two below 100, one below
                ' 1000 and none from 1000. For example, 12.3456 with Decimals "3" gives "12.35",
                ' and 5.5 with "0" gives "6", because Math.Round rounds halves to even.
                If Not Bereich(i) = 0.0 Then
                    If Math.Abs(Bereich(i)) < 10 Then
                        Select Case Stellen
                            Case 0
                                conv = Math.Round(Bereich(i), 0) : BereichStr(i) = Format(conv, "0").Replace(",", ".")
                            Case 1
                                conv = Math.Round(Bereich(i), 1) : BereichStr(i) = Format(conv, "0.0").Replace(",", ".")
                            Case 2
                                conv = Math.Round(Bereich(i), 2) : BereichStr(i) = Format(conv, "0.00").Replace(",", ".")
                            Case 3
                                conv = Math.Round(Bereich(i), 3) : BereichStr(i) = Format(conv, "0.000").Replace(",", ".")
                        End Select
                    End If

                    If Math.Abs(Bereich(i)) >= 10 And Math.Abs(Bereich(i)) < 100 Then
                        Select Case Stellen
                            Case 0
                                conv = Math.Round(Bereich(i), 0) : BereichStr(i) = Format(conv, "0").Replace(",", ".")
                            Case 1
                                conv = Math.Round(Bereich(i), 1) : BereichStr(i) = Format(conv, "0.0").Replace(",", ".")
                            Case 2
                                conv = Math.Round(Bereich(i), 2) : BereichStr(i) = Format(conv, "0.00").Replace(",", ".")
                            Case Else
                                conv = Math.Round(Bereich(i), 2) : BereichStr(i) = Format(conv, "0.00").Replace(",", ".")
                        End Select
                    End If

                    If Math.Abs(Bereich(i)) >= 100 And Math.Abs(Bereich(i)) < 1000 Then
                        Select Case Stellen
                            Case 0
                                conv = Math.Round(Bereich(i), 0) : BereichStr(i) = Format(conv, "0").Replace(",", ".")
                            Case 1
                                conv = Math.Round(Bereich(i), 1) : BereichStr(i) = Format(conv, "0.0").Replace(",", ".")
                            Case Else
                                conv = Math.Round(Bereich(i), 1) : BereichStr(i) = Format(conv, "0.0").Replace(",", ".")
                        End Select
                    End If

                    If Math.Abs(Bereich(i)) >= 1000 And Math.Abs(Bereich(i)) < 99999 Then
                        conv = (Math.Round(Bereich(i), 0)) : BereichStr(i) = Format(conv, "0")
                    End If
                    If Math.Abs(Bereich(i)) > 99999 Then
                        Dim myMessage As String = "Illegal range R(" & i.ToString(Me.CI) & "), range to large!"
                        MessageBox.Show(myMessage, "ERROR", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return String.Empty
                    End If
                Else
                    BereichStr(i) = "0"
                End If
            Next i

            Dim myString As String
            ' Only this first part (number, name, type, calculation type, first wavelength) has
            ' its commas replaced; later fields are appended as they are.
            myString = M.MethodNumber & Me.SEP & M.MethodName & Me.SEP & M.MethodType & Me.SEP & M.CalculationType & _
                Me.SEP & M.Wavelength1 & Me.SEP
            myString = myString.Replace(",", ".")

            myString &= M.Wavelength2 & Me.SEP & M.Wavelength3 & Me.SEP & M.Wavelength4 & Me.SEP & _
                M.Unit & Me.SEP & M.Form & Me.SEP & M.Cuvette & Me.SEP & FaktorenStr(0) & Me.SEP

            myString &= FaktorenStr(1) & Me.SEP & FaktorenStr(2) & Me.SEP & FaktorenStr(3) & Me.SEP & _
                FaktorenStr(4) & Me.SEP & BereichStr(0) & Me.SEP & BereichStr(1) & Me.SEP & M.Decimals & Me.SEP & _
                M.Direction & Me.SEP

            myString &= M.Correction & Me.SEP & M.Time1 & Me.SEP & M.Time2 & Me.SEP & M.BAR_Code_Number.ToString(Me.CI) _
                & Me.SEP

            ' The micro sign is converted for the device first, then accented letters are reduced
            ' to ASCII.
            myString = Me.CorrectCharactersInverse(myString)

            myString = Me.ChangeInvalidCharacters(myString)

            Me.ComAbr = "P"
            Me.Command = Me.STX & "p" & Me.SEP & myString & Me.ETX
            Me.Clear()

        Catch ex As Exception
            Me.WriteError("Function SetMet, M = " & M.ToString, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try

        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "l;a" under abbreviation "L".
    ''' </summary>
    Friend Function GetMetList() As String
        Try
            Me.ComAbr = "L"
            Me.Command = Me.STX & "l" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetMetList", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "a;a"; an empty reply is reported as "ERROR".
    ''' </summary>
    Friend Function GetStreyCal() As String
        Try
            Me.ComAbr = "A"
            Me.Command = Me.STX & "a" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetStreyCal", ex)
            Me.STAT = False
            Me.ComEingang = "ERROR"
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
        End Try
        If Me.ComEingang = String.Empty Then Me.ComEingang = "ERROR"
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' The method number is required; sends "f;" followed by the number.
    ''' </summary>
    Friend Function IsMetFree(ByVal MethodNumber As String) As String
        Try
            If MethodNumber = String.Empty Then
                Return "EMPTY PARAMETER"
            End If
            Me.ComAbr = "F"
            Me.Command = Me.STX & "f" & Me.SEP & MethodNumber & Me.ETX
            Me.Clear()
            MethodNumber = String.Empty
        Catch ex As Exception
            Me.WriteError("Function IsMetFree, MethodNumber = " & MethodNumber, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Sends "n;a" under abbreviation "N".
    ''' </summary>
    Friend Function GetUserName() As String
        Try
            Me.ComAbr = "N"
            Me.Command = Me.STX & "n" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetUserName", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Serial-number query "u;a". Abbreviation "U" gives a 10 s timeout and keeps the payload
    ''' unsplit for PhotometerAntwortTrue.
    ''' </summary>
    Friend Function GetSer() As String
        Try
            Me.ComAbr = "U"
            Me.Command = Me.STX & "u" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetSer", ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Cuvette query "v;a". An empty reply becomes "ERROR", and "10" is reported as "2" when the
    ''' parent's _Is_2_mm is set.
    ''' </summary>
    Friend Function GetCuvette() As String
        Try
            Me.ComAbr = "V"
            Me.Command = Me.STX & "v" & Me.SEP & "a" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function GetCuvette", ex)
            Me.STAT = False
            Me.ComEingang = "ERROR"
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
        End Try
        If Me.ComEingang = String.Empty Then Me.ComEingang = "ERROR"
        If Me.ComEingang = "10" And Me.MyParent._Is_2_mm Then
            Return "2"
        Else
            Return Me.ComEingang
        End If
    End Function

    ''' <summary>
    ''' Sends "r;t". Like StartRemote ("r;s") and StopRemote ("r;e") it uses abbreviation "R", so
    ''' Clear waits at most 3 s. This method and StartRemote return "DISPOSED" without sending after
    ''' dispose.
    ''' </summary>
    Friend Function StartOnlineMode() As String
        Try
            If Me.disposed Then Return "DISPOSED"
            Me.ComAbr = "R"
            Me.Command = Me.STX & "r" & Me.SEP & "t" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function StartOnlineMode", ex)
            Me.STAT = False
            Me.ComEingang = "ERROR"
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
        End Try
        Return Me.ComEingang
    End Function

    Friend Function StartRemote() As String
        Try
            If Me.disposed Then Return "DISPOSED"
            Me.ComAbr = "R"
            Me.Command = Me.STX & "r" & Me.SEP & "s" & Me.ETX
            Me.Clear()
        Catch ex As Exception
            Me.WriteError("Function StartRemote", ex)
            Me.STAT = False
            Me.ComEingang = "ERROR"
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
        End Try
        Return Me.ComEingang
    End Function

    Private Function StopRemote() As String

        Try
            Me.ComAbr = "R"
            Me.Command = Me.STX & "r" & Me.SEP & "e" & Me.ETX
            Me.Clear()

        Catch ex As Exception
            Me.WriteError("Function StopRemote", ex)
            Me.STAT = False
            Me.ComEingang = "ERROR"
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
        End Try

        Return Me.ComEingang
    End Function

    ''' <summary>
    ''' Decodes device text. Characters 200 to 203 become the digits 2 to 5, "?" before "l", "g" or
    ''' "mol" becomes "µ", one leading and one trailing CR are dropped, and the result is trimmed:
    ''' "12.5?l" &amp; CR gives "12.5µl". An empty input makes Substring throw, which is logged, and
    ''' the result is empty.
    ''' </summary>
    Private Function CorrectCharacters(ByVal myEingang As String) As String
        Dim CorrectOutput As String = String.Empty
        Try
            CorrectOutput = myEingang.Replace(Chr(200), CChar("2"))
            CorrectOutput = CorrectOutput.Replace(Chr(201), CChar("3"))
            CorrectOutput = CorrectOutput.Replace(Chr(202), CChar("4"))
            CorrectOutput = CorrectOutput.Replace(Chr(203), CChar("5"))
            CorrectOutput = CorrectOutput.Replace("?l", "µl")
            CorrectOutput = CorrectOutput.Replace("?g", "µg")
            CorrectOutput = CorrectOutput.Replace("?mol", "µmol")

            If CorrectOutput.Substring(CorrectOutput.Length - 1, 1) = vbCr Then
                CorrectOutput = CorrectOutput.Substring(0, CorrectOutput.Length - 1)
            End If

            If CorrectOutput.Substring(0, 1) = vbCr Then
                CorrectOutput = CorrectOutput.Substring(1)
            End If

        Catch ex As Exception
            Me.WriteError("Function CorrectCharacters, myEingang = " & myEingang, ex)
        End Try
        Return CorrectOutput.Trim
    End Function

    ''' <summary>
    ''' Replaces "µ" with Chr(181) before sending. If the replacement throws, the result is empty.
    ''' </summary>
    Private Function CorrectCharactersInverse(ByVal myEingang As String) As String
        Dim CorrectOutput As String = String.Empty
        Try
            CorrectOutput = myEingang.Replace("µ", Chr(181))
        Catch ex As Exception
            Me.WriteError("Function CorrectCharactersInverse, myEingang = " & myEingang, ex)
        End Try
        Return CorrectOutput
    End Function

    ''' <summary>
    ''' Reduces accented Latin letters to plain ASCII for the device, writing ä, ö, ü and their
    ''' capitals as two letters: "Lösung" becomes "Loesung". Characters not in the list, such as
    ''' "ß", pass unchanged.
    ''' </summary>
    Private Function ChangeInvalidCharacters(ByVal myEingang As String) As String
        Dim myString As String = String.Empty
        Try
            myString = myEingang.Replace("à", "a")
            myString = myString.Replace("á", "a")
            myString = myString.Replace("â", "a")
            myString = myString.Replace("ã", "a")
            myString = myString.Replace("å", "a")
            myString = myString.Replace("ä", "ae")
            myString = myString.Replace("À", "A")
            myString = myString.Replace("Á", "A")
            myString = myString.Replace("Ã", "A")
            myString = myString.Replace("Â", "A")
            myString = myString.Replace("Å", "A")
            myString = myString.Replace("Ä", "Ae")
            myString = myString.Replace("è", "e")
            myString = myString.Replace("é", "e")
            myString = myString.Replace("ë", "e")
            myString = myString.Replace("ê", "e")
            myString = myString.Replace("È", "E")
            myString = myString.Replace("É", "E")
            myString = myString.Replace("Ë", "E")
            myString = myString.Replace("Ê", "E")
            myString = myString.Replace("ì", "i")
            myString = myString.Replace("í", "i")
            myString = myString.Replace("ï", "i")
            myString = myString.Replace("î", "i")
            myString = myString.Replace("Ì", "I")
            myString = myString.Replace("Í", "I")
            myString = myString.Replace("Î", "I")
            myString = myString.Replace("Ò", "O")
            myString = myString.Replace("Ó", "O")
            myString = myString.Replace("Ö", "Oe")
            myString = myString.Replace("Ô", "O")
            myString = myString.Replace("Õ", "O")
            myString = myString.Replace("Ø", "O")
            myString = myString.Replace("ò", "o")
            myString = myString.Replace("ó", "o")
            myString = myString.Replace("ö", "oe")
            myString = myString.Replace("ô", "o")
            myString = myString.Replace("õ", "o")
            myString = myString.Replace("ø", "o")
            myString = myString.Replace("Ù", "U")
            myString = myString.Replace("Ú", "U")
            myString = myString.Replace("Ü", "Ue")
            myString = myString.Replace("Û", "U")
            myString = myString.Replace("Ý", "Y")
            myString = myString.Replace("ù", "u")
            myString = myString.Replace("ú", "u")
            myString = myString.Replace("ü", "ue")
            myString = myString.Replace("û", "u")
            myString = myString.Replace("ý", "y")
            myString = myString.Replace("ç", "c")
            myString = myString.Replace("Ç", "C")
            myString = myString.Replace("ñ", "n")
            myString = myString.Replace("Ñ", "N")
        Catch ex As Exception
            Me.WriteError("Function ChangeInvalidCharacters, Eingang = " & Me.Eingang, ex)
        End Try
        Return myString
    End Function

    Private Sub Wait(ByVal I As Double)
        Dim Start As Integer
        Try
            I *= 1000
            Start = Environment.TickCount
            Do
                Application.DoEvents()
            Loop Until Environment.TickCount > Start + I Or Me.MyParent._Software.Abbrechen
        Catch ex As Exception
            Me.WriteError("Sub Wait, I = " & I.ToString(Me.CI), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the trimmed cuvette code with Cell after a one-second wait, then retries up to
    ''' three more times one second apart. That makes at most four queries, about four seconds plus
    ''' query time. Returns False when none matches or on an exception.
    ''' </summary>
    Friend Function CheckForCorrectCell(ByVal Cell As String) As Boolean
        Try
            Me.Wait(1)
            Dim CurrentCell As String = Me.GetCuvette.Trim
            If CurrentCell <> Cell.Trim Then
                For i As Integer = 0 To 2
                    Wait(1)
                    CurrentCell = Me.GetCuvette.Trim
                    If CurrentCell = Cell.Trim Then Return True
                Next i
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Me.WriteError("Function CheckForCorrectCell, Cell = " & Cell, ex)
            Me.STAT = False
            Me.InternalErrorMessage = Me.MyParent._lang.GetLangVal("General", "PhotometerError")
            Me.ComEingang = "ERROR"
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns port names only, without device descriptions.
    ''' </summary>
    Friend Function GetFriendlyNames() As String()
        Return Me.GetFriendlyNames(False)
    End Function

    ''' <summary>
    ''' Lists serial ports that have a WMI device name: each Win32_PnPEntity of the given ClassGuid
    ''' whose Name ends in "(COMn)" for a port the system reports. "USB Serial Port (COM5)" gives
    ''' key "COM5". Names containing an exclusion are logged and recorded in RestrictedPorts
    ''' instead. With SendFullName, the device names are returned instead of the port names.
    ''' </summary>
    Friend Function GetFriendlyNames(ByVal SendFullName As Boolean) As String()
        Dim PortNames As New Collections.Generic.Dictionary(Of String, String)

        Dim myStrings() As String = Nothing
        Try
            Dim myComCollection As ManagementObjectCollection = _
                Me.GetManagementObjectCollection("Win32_PnPEntity", "ClassGuid", _
                "{4D36E978-E325-11CE-BFC1-08002BE10318}")
            Dim myPorts() As String = System.IO.Ports.SerialPort.GetPortNames()
            ' RestrictedPorts is rebuilt on each call, so FindPhotometer sees the exclusions of
            ' the latest scan.
            If Me.RestrictedPorts.Count > 0 Then Me.RestrictedPorts.Clear()
            ' Without WMI (Mono) no device names can be read: the plain port list is returned,
            ' with the COMn links of the working folder, which Mono opens under these names.
            If myComCollection Is Nothing Then
                Return myPorts.Union(From f In Directory.GetFiles(".", "COM*") Select Path.GetFileName(f)).ToArray()
            End If
            For Each Port As ManagementObject In myComCollection
                Dim fullName As String = Port.Item("Name").ToString.Trim
                For Each portName As String In myPorts
                    If fullName.EndsWith(String.Format(Me.CI, "({0})", portName.Trim), StringComparison.Ordinal) Then
                        Dim CanBeAdded As Boolean = True
                        For i As Integer = 0 To Me.Exclusions.GetUpperBound(0)
                            If fullName.IndexOf(Me.Exclusions(i), StringComparison.Ordinal) > -1 Then
                                CanBeAdded = False
                                Me.RestrictedPorts.Add("ComPortName", portName)
                                Me.MyParent._Writer.Save_Message = " - found restricted COM port " & _
                                    portName & ", restriction = " & Me.Exclusions(i)
                                Exit For
                            End If
                        Next i
                        ' The dictionary is keyed by port name. A second device for the same port
                        ' makes Add throw, and the handler leaves the result Nothing.
                        If CanBeAdded Then PortNames.Add(portName, fullName)
                    End If
                Next portName
            Next Port

            ' ReDim to Count − 1. With no match this is ReDim (-1), which gives an empty array
            ' rather than Nothing.
            ReDim myStrings(PortNames.Count - 1) : myStrings.Initialize()
            If SendFullName Then
                PortNames.Values.CopyTo(myStrings, 0)
            Else
                PortNames.Keys.CopyTo(myStrings, 0)
            End If

        Catch ex As Exception
            Me.WriteError("Function GetFriendlyNames, SendFullName = " & SendFullName.ToString, ex)
        End Try
        Return myStrings
    End Function

    ''' <summary>
    ''' Runs the WQL query "SELECT * FROM table WHERE field LIKE 'value'", with single quotes in the
    ''' value escaped by a backslash. Returns Nothing when building or running the query throws,
    ''' which GetFriendlyNames treats as no WMI.
    ''' </summary>
    Friend Overloads Function GetManagementObjectCollection(ByVal Table As String, _
              ByVal Field As String, ByVal Value As String) As ManagementObjectCollection
        Try
            Dim myString As String = "SELECT * FROM " & Table & " WHERE " & Field & " LIKE '" & _
                Value.Replace("'", "\'") & "'"
            Using Searcher As New ManagementObjectSearcher(myString)
                Return Searcher.Get
            End Using
        Catch ex As Exception
            WriteError("Function GetManagementObjectCollection, Table = " & Table & _
                ", Field = " & Field & ", Value = " & Value, ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same without a filter, returning every row of the table.
    ''' </summary>
    Friend Overloads Function GetManagementObjectCollection(ByVal Table As String) As ManagementObjectCollection
        Try
            Dim Querry As String = "SELECT * FROM " & Table
            Using Searcher As New ManagementObjectSearcher(Querry)
                Return Searcher.Get()
            End Using
        Catch ex As Exception
            Me.WriteError("Function GetManagementObjectCollection, Table = " & Table, ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same, but in the WMI namespace given by Root.
    ''' </summary>
    Friend Overloads Function GetManagementObjectCollection(ByVal Root As String, ByVal Table As String) As ManagementObjectCollection
        Try
            Dim Querry As String = "SELECT * FROM " & Table
            Using Searcher As New ManagementObjectSearcher(Root, Querry)
                Return Searcher.Get()
            End Using
        Catch ex As Exception
            Me.WriteError("Function GetManagementObjectCollection, Table = " & Table, ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Logs serial number, firmware and port name, guarded by VersionMessageIsSend.
    ''' </summary>
    Private Sub SendVersionMessage(ByVal SN As String, ByVal Firmware As String)
        Try
            If Not Me.VersionMessageIsSend Then
                Dim myString As String = "   --- connected to photometer " & SN & " version " & _
                    Firmware & " on " & Me.Com1.PortName
                Me.MyParent._Writer.Save_Message = myString
                Me.VersionMessageIsSend = True
            End If
        Catch ex As Exception
            Me.WriteError("Sub SendVersionMessage, SN = " & SN & _
                ", Firmware = " & Firmware, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates an unopened port with fixed settings: 19200 baud, 8 data bits, no parity, one stop
    ''' bit, no handshake, code page 1252 text, and 24000-byte read and 512-byte write buffers. The
    ''' port name keeps its default until SetPhotometer or ResetCom sets it.
    ''' </summary>
    Private Sub CreateNewSerialPort()
        Try
            Me.Com1 = New System.IO.Ports.SerialPort
            If Me.Com1.IsOpen Then
                Me.Com1Stream = Me.Com1.BaseStream
                Try
                    Me.Com1Stream.Close()
                Catch ex1 As Exception

                End Try
                Me.Com1.Close()
            End If

            Me.Com1.ReadBufferSize = 24000
            Me.Com1.WriteBufferSize = 512

            Me.Com1.BaudRate = 19200
            Me.Com1.Encoding = System.Text.Encoding.GetEncoding(1252)
            Me.Com1.Parity = Parity.None
            Me.Com1.DataBits = 8
            Me.Com1.StopBits = StopBits.One
            Me.Com1.Handshake = Handshake.None
        Catch ex As Exception
            Me.WriteError("Sub CreateNewSerialPort", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the port under the same name: logs and releases the old one, creates a fresh one
    ''' and reopens it. Nothing happens when Com1 is Nothing.
    ''' </summary>
    Friend Sub ResetCom()
        Try
            If Not Me.Com1 Is Nothing Then
                Dim ComName As String = Me.Com1.PortName
                Me.ClearCom(True)

                Me.CreateNewSerialPort()
                If Me.Com1.IsOpen Then
                    Me.Com1Stream = Me.Com1.BaseStream
                    Try
                        Me.Com1Stream.Close()
                    Catch ex1 As Exception

                    End Try
                    Me.Com1.Close()
                End If
                Me.Com1.PortName = ComName
                If Not Me.Com1.IsOpen Then
                    Me.Com1.Open()
                    Me.Com1Stream = Me.Com1.BaseStream
                End If
                Me.MyParent._Writer.Save_Message = "   --- new serial port created " & ComName

            End If
        Catch ex As Exception
            Me.WriteError("Sub ResetCom", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Releases the port in order: close the base stream, close the port, dispose the port, set it
    ''' to Nothing, then dispose the saved stream. Each step's failure is swallowed so the later
    ''' steps still run. Com1 must not be Nothing, which callers check first.
    ''' </summary>
    Private Sub ClearCom(ByVal WriteInfo As Boolean)
        Try
            Dim ComName As String = Me.Com1.PortName
            If WriteInfo Then Me.MyParent._Writer.Save_Message = "   --- clsRemoteControl " & _
                "ResetCom old name : " & ComName

            Try
                If Me.Com1.IsOpen Then
                    Me.Com1Stream = Me.Com1.BaseStream
                    Try
                        Me.Com1Stream.Close()
                    Catch ex1 As Exception

                    End Try
                    Me.Com1.Close()
                End If
                If WriteInfo Then Me.MyParent._Writer.Save_Message = "   --- serial port " & _
                    ComName & " closed"

            Catch ex2 As Exception

            End Try

            Try
                Me.Com1.Dispose()
                If WriteInfo Then Me.MyParent._Writer.Save_Message = "   --- serial port " & _
                    ComName & " disposed"
            Catch ex3 As Exception
            End Try

            Me.Com1 = Nothing
            If WriteInfo Then Me.MyParent._Writer.Save_Message = "   --- serial port " & _
                ComName & " set to nothing"
            If Not Me.Com1Stream Is Nothing Then
                Me.Com1Stream.Dispose()
                Me.Com1Stream = Nothing
            End If
        Catch ex As Exception
            Me.WriteError("Sub ClearCom, WriteInfo = " & WriteInfo.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a localized message built from "Error_" plus the index, "LOST" and "TRY", with "XXX"
    ''' replaced by the port name. It then marks the device as disconnected, clears the stored port
    ''' and resets the connect and disconnect controls.
    ''' </summary>
    Private Sub HandlePortException(ByVal ErrorNumber As Integer)
        Try
            Dim ErrorStringBuilder As New StringBuilder(500)
            ErrorStringBuilder.Append(Me.MyParent._lang.GetLangVal("clsRemoteControl", _
                "Error_" & ErrorNumber.ToString(Me.CI).Trim) & vbCrLf)
            ErrorStringBuilder.Append(Me.MyParent._lang.GetLangVal("clsRemoteControl", "LOST") & vbCrLf)
            ErrorStringBuilder.Append(Me.MyParent._lang.GetLangVal("clsRemoteControl", "TRY"))
            ErrorStringBuilder = ErrorStringBuilder.Replace("XXX", Me.Com1.PortName)
            System.Windows.Forms.MessageBox.Show(ErrorStringBuilder.ToString, _
            Me.MyParent._lang.GetLangVal("General", "MessageBox Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            With Me.MyParent
                ._Geraet.ConnectionType = CONNECTION_TYPE.NONE
                ._Geraet.BenutzterPortName = String.Empty

                .mnTrennen.Enabled = False
                .btnTrennen.Enabled = False
                .mnVerbinden.Enabled = True
                .btnConnect.Enabled = True
                ' An automatic reconnect through mnVerbinden_Click happens only if more than
                ' 180000 ms have passed since the last handled error and the parent's
                ' _Verbinden_Counter is below 3. A second error 60 s after the first only shows
                ' the message. ErrorTimer starts at 0, so the first error reconnects whenever the
                ' system has been running for more than three minutes.
                If Environment.TickCount - Me.ErrorTimer > 180000 And ._Verbinden_Counter < 3 Then
                    ._Verbinden_Counter += 1
                    .mnVerbinden_Click(New Object, New EventArgs)
                End If
            End With
            Me.MyParent._Writer.Save_Message = " --- clsRemoteControl, Sub HandlePortException resetted structure " & _
                "frmUVIS_Gerät"
            Me.ErrorTimer = Environment.TickCount

        Catch ex As Exception
            Me.WriteError("Sub HandlePortException, ErrorNumber = " & ErrorNumber.ToString(Me.CI), ex)
        End Try
    End Sub

End Class
