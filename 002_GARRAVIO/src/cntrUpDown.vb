''' <summary>
''' Up and down button pair that reports presses through evUp and evDown.
''' </summary>
Public Class cntrUpDown
    Public Event evUp As System.EventHandler
    Public Event evDown As System.EventHandler

    ''' <summary>
    ''' Raised on mouse press, not click, so it fires for any mouse button before release.
    ''' </summary>
    Private Sub cmdDown_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdDown.MouseDown
        RaiseEvent evDown(Me, New System.EventArgs)
    End Sub

    Private Sub cmdUp_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdUp.MouseDown
        RaiseEvent evUp(Me, New System.EventArgs)
    End Sub
    ''' <summary>
    ''' Construction errors are passed on to the caller.
    ''' </summary>
    Friend Sub New()
        Try
            ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
