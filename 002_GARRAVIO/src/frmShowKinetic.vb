' A fixed-size window that a parent frmUVIS form drives while a run is going on. The parent is
' assigned through SetMyParent, and Load then sizes the window and fills its captions from the
' parent's language lookup. The parent pushes elapsed seconds through Set_Time and closes the
' window with CloseWindow. SetMyParent must be set before the form loads, because Load, WriteError
' and the cancel handler all dereference MyParent.
Imports GARRAVIO.MyCommonTypes
Imports GARRAVIO.MySharedFunctions
Imports System.Globalization
Imports Microsoft.Win32

Friend Class frmShowKinetic
    Private MyParent As frmUVIS = Nothing
    Private CI As CultureInfo = CultureInfo.InvariantCulture

    Friend WriteOnly Property Set_Time() As Integer
        Set(ByVal Value As Integer)
            ' Negative values are shown as positive, so -5 displays as "5 sec."; Refresh repaints
            ' the label immediately instead of waiting for the message loop.
            Me.lblShowTime.Text = String.Concat((Math.Abs(Value)).ToString(CI), " sec.")
            Me.lblShowTime.Visible = True
            Me.lblShowTime.Refresh()
        End Set
    End Property
    Friend Sub CloseWindow()
        Me.Close()
    End Sub

#Region "Cleanup and Dispose"
    Private Sub CleanUp()
        Try
            Me.MyParent = Nothing
            Me.CI = Nothing

        Catch exc As Exception
        End Try
    End Sub
    Public Overloads Sub Dispose()
        Try
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        Catch exc As Exception
        End Try
    End Sub
#End Region

#Region "Error and Debug"
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrorString As String = String.Concat("Form ", Me.Name, ", ", Caller, ControlChars.NewLine, e.ToString)
            ' Any exception here, including one from a missing parent, is swallowed so that
            ' reporting an error never raises another.
            Me.MyParent.WriteErrorM(ErrorString, e)
        Catch exc As Exception
        End Try
    End Sub

#End Region

    Private Sub frmShowKinetic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Width = 540
            Me.Height = 255
            ' On systems where the parent reports Runs_On_Vista as False, the window is 12 pixels
            ' taller, giving 267 instead of 255.
            If MyParent.Runs_On_Vista = False Then
                Me.Height += 12
            End If

            Me.Text = Me.MyParent._lang.GetLangVal("frmShowKinetik", "Me.Text")
            Me.Label5.Text = Me.MyParent._lang.GetLangVal("frmShowKinetik", "Label5")
            Me.Label3.Text = Me.MyParent._lang.GetLangVal("frmMethodCenter", "T2")
            Me.Label2.Text = "0"
            Me.Label4.Text = "0"

            Me.Label6.Text = String.Empty

            Me.lblShowTime.Visible = False
            Me.lblShowTime.Text = String.Empty


            ' Equal minimum and maximum sizes lock the window at the size just set, so the user
            ' cannot resize it.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size

            Me.Label7.Text = String.Empty
        Catch ex As Exception
            WriteError("Sub frmShowKinetic_Load", ex)
        End Try
    End Sub


    Friend Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Try
            InitializeComponent()
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub


    Friend Property SetMyParent() As frmUVIS
        Get
            Return Me.MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            Me.MyParent = Value
        End Set
    End Property

    Private Sub frmShowKinetic_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Refresh()
    End Sub

    Private Sub cmdAbbrechen_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        ' This handler only sets the flag and leaves the window open.
        Me.MyParent._Software.Abbrechen = True
    End Sub
End Class
