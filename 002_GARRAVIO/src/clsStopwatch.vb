' Shows the parent form's waiting window if a countdown runs out before it is stopped. The
' constructor sets the countdown to 3 seconds or to the given seconds. StartWatch starts the
' countdown, ResetWatch restarts it, and StopWatch closes any waiting window and disposes the
' object. When the timer elapses it stops itself and asks the parent to open the waiting window
' with the stored image number, unless the parent reports _Is_Original.
Option Explicit On

Imports System.Timers

Friend Class clsStopwatch2
    Implements IDisposable

    '-----------------------------------Init Vars-------------------------------------------------
    Private disposed As Boolean = False
    Private MyParent As frmUVIS = Nothing
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, since no SynchronizingObject is
    ''' set here.
    ''' </summary>
    Private WithEvents T As New Timers.Timer
    Private Interval As Double = 0
    ''' <summary>
    ''' Image number passed to the parent's waiting window when the countdown elapses.
    ''' </summary>
    Private Bild As Integer = 0
    '-----------------------------------------------------------------------------------------------

    '-----------------------------------Properties------------------------------------------------
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property
    '-----------------------------------------------------------------------------------------------

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    '-----------------------------------------------
                    If T IsNot Nothing Then
                        T.Stop()
                        T.Dispose()
                        T = Nothing
                    End If
                    Interval = 0
                    '-----------------------------------------------                        
                    Me.disposed = True
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub
    Friend Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try
            ' Stops the timer first so that no Elapsed fires while the rest of the teardown runs.
            If T IsNot Nothing Then
                T.Stop()
                T.Dispose()
                T = Nothing
            End If

            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Closes a waiting window that is still open, then releases the timer and the object. After
    ''' this T is Nothing, so no other method may be called.
    ''' </summary>
    Private Sub Close()
        Try
            If MyParent._Warten_Fenster IsNot Nothing AndAlso
                    Not MyParent._Warten_Fenster.IsDisposed Then
                MyParent.CloseWartenFenster()
            End If
            If T IsNot Nothing Then
                T.Stop()
                T.Dispose()
                T = Nothing
            End If
            Dispose()
        Catch ex As Exception
            WriteError("Sub Close", ex)
        End Try
    End Sub
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            ' Every caller passes a real exception; for Nothing, e.ToString would throw and the
            ' Catch would drop the message.
            Dim Z As String = "Class clsStopwatch, " & Caller & ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(Z, e)
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub New(ByVal Image As Integer)
        Try
            '-----------------------------------------------                
            Bild = Image
            Interval = 3000 'ms
            T.Interval = CInt(Interval)
            T.Enabled = False
            '-----------------------------------------------                
        Catch ex As Exception
            WriteError("Sub New, Image = " & Image.ToString(CI), ex)
        End Try
    End Sub
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property
    ''' <summary>
    ''' Example: Sekunden 1.5 gives 1500 ms. A value of 0 or less makes the Timer reject the
    ''' interval; the error is logged and the timer keeps its previous interval.
    ''' </summary>
    Friend Sub New(ByVal Image As Integer, ByVal Sekunden As Double)
        Try
            '-----------------------------------------------                
            Bild = Image
            Interval = Sekunden * 1000
            T.Interval = CInt(Interval)
            T.Enabled = False
            '-----------------------------------------------                
        Catch ex As Exception
            WriteError("Sub New, Sekunden = " & Sekunden.ToString(CI) & _
                       ", Image = " & Image.ToString(CI), ex)
        End Try
    End Sub

    Friend Sub StartWatch()
        T.Enabled = True
        T.Start()
    End Sub
    Friend Sub StopWatch()
        T.Stop()
        T.Enabled = False
        Close()
    End Sub
    ''' <summary>
    ''' Calling Stop and then Start restarts the countdown from its full interval.
    ''' </summary>
    Friend Sub ResetWatch()
        T.Stop()
        T.Start()
    End Sub
    ''' <summary>
    ''' Works as a one-shot: the timer stops before the window is created, so the window opens at
    ''' most once per start.
    ''' </summary>
    Private Sub T_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.Elapsed
        Try
            T.Stop()
            T.Enabled = False
            If Not MyParent._Is_Original Then MyParent.CreateWartenFenster(Bild)
        Catch ex As Exception
            WriteError("Sub T_Tick", ex)
        End Try
    End Sub

End Class
