Imports System.IO

Public NotInheritable Class SplashScreen1

#Region "Form Event Handlers"

    Private Sub SplashScreen1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        Try
            If Me.BackgroundImage IsNot Nothing Then
                ' Disposing on close releases the image resources now, without waiting for the
                ' form to be finalized.
                Me.BackgroundImage.Dispose()
            End If
        Catch ex As Exception
            Dim s As String = "SplashScreen1, Sub SplashScreen1_FormClosing" & vbCrLf
            s += ex.ToString
            WriteLog(s)
        End Try

    End Sub

    Private Sub SplashScreen1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Try

            'Set the topmost to True to bring the splash screen to the front
            Me.TopMost = True

            ' Fixed size in pixels, set on each load whatever the designer size is.
            Me.Width = 500
            Me.Height = 310

            'Set up version information as specified in assembly information
            Dim dtDatumBuild As DateTime = File.GetLastWriteTime(Application.StartupPath & "\GARRAVIO.exe")
            ' The build stamp is the last write time of the executable file in the startup folder,
            ' not the time it was built. If the file is missing, File.GetLastWriteTime returns a
            ' fixed early date instead of throwing.
            lblVersion.Text = "Version " & Application.ProductVersion
            Label4.Text = "© 2006-" & Format(Date.Now, "yyyy")
            lblDatum.Text = "build " & Format(dtDatumBuild, frmUVIS._Software.DateFormat)
            dtDatumBuild = Nothing
        Catch ex As Exception
            Dim s As String = "SplashScreen1, Sub SplashScreen1_Load" & vbCrLf
            s += ex.ToString
            WriteLog(s)
        End Try

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Shared, so it needs no form instance. The Using block disposes the writer even if WriteLog
    ''' throws, and the empty Catch keeps any logging failure from reaching the event handlers that
    ''' call it.
    ''' </summary>
    Private Shared Sub WriteLog(ByVal Message As String)
        Try
            Using objLog As New clsLogWriter

                With objLog
                    .SetMyParent = Nothing
                    .WriteLog(Message, 1, General.MeasurementRoutines.UVISWriteLogs.Exception)
                End With

            End Using
        Catch w As Exception
        End Try
    End Sub

#End Region


End Class
