' Handles application-wide events for a Windows Forms program built around the main form frmUVIS.
' When network availability changes, it shows or hides network-dependent controls. Unhandled
' exceptions are shown to the user and logged, and the program is kept running. Startup sets a
' minimum time for the splash screen. Error text goes first to the main form's writer through
' Save_Error, and falls back to the log file through MyApplication_WriteLogEntry, which swallows
' its own failures so reporting never throws back into a handler.
Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The status label and update menu item follow the network state directly. The log
        ''' window's mail button is enabled only when the network is back and the mail option is
        ''' checked. If the network returns while the option is unchecked, the button keeps its
        ''' current state.
        ''' </summary>
        Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As System.Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            Try
                If e.IsNetworkAvailable Then
                    frmUVIS.ToolStripStatusLabel17.Visible = True
                    frmUVIS.mnInfoUpdate.Visible = True
                Else
                    frmUVIS.ToolStripStatusLabel17.Visible = False
                    frmUVIS.mnInfoUpdate.Visible = False
                End If
                ' A result above -99 from CheckOpenWindow is treated as the log window being open,
                ' so _LOG_Fenster is only touched in that case.
                If frmUVIS.CheckOpenWindow("frmLog") > -99 Then
                    If e.IsNetworkAvailable Then
                        If frmUVIS._Einstellungen_Fenster.chkMail.Checked Then
                            frmUVIS._LOG_Fenster.cmdMailToMN.Enabled = True
                        End If
                    Else
                        frmUVIS._LOG_Fenster.cmdMailToMN.Enabled = False
                    End If
                End If


            Catch ex As Exception
                Dim ErrorMessage As String

                ErrorMessage = "Class MyApplication, Sub MyApplication_NetworkAvailabilityChanged" & vbNewLine
                ErrorMessage = ErrorMessage & ex.ToString

                MyApplication_WriteErrorMessage(ErrorMessage)

            End Try
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException

            ' Log the exception to My.Application.Log.
            My.Application.Log.WriteException(e.Exception, Diagnostics.TraceEventType.Critical, "Unhandled Exception.")

            ' Everything after the framework log entry is wrapped in Try, so a failure while
            ' reporting cannot raise a second exception from this handler.
            Try
                Dim sErrMessge As String

                sErrMessge = "An unhandled exception occured at " & e.Exception.Source & " !"
                sErrMessge = sErrMessge & vbNewLine & "Please contact BRIBEREN GmbH & Co. KG"

                ' Using disposes the message box helper once the user closes the dialog.
                Using clsMessageBox As New clsTopMostMessageBox
                    clsMessageBox.Show(sErrMessge, "MN QUARIRIA® UV/VIS - ERROR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Using

                sErrMessge = "An unhandled exception occured!" & vbNewLine
                sErrMessge = sErrMessge & e.Exception.ToString & vbNewLine
                sErrMessge = sErrMessge & sender.ToString & vbNewLine

                MyApplication_WriteLogEntry(sErrMessge)

                ' The main form's writer is used only when the form exists and has not been
                ' disposed. If Save_Error returns False, the same text is written to the log a
                ' second time, because it was already logged above.
                If frmUVIS Is Nothing = False Then
                    If frmUVIS.IsDisposed Then

                    Else
                        If frmUVIS._Writer.Save_Error(sErrMessge) = False Then
                            MyApplication_WriteLogEntry(sErrMessge)
                        End If
                    End If
                End If


            Catch ex As Exception
                Dim ErrorMessage As String

                ErrorMessage = "Class MyApplication, Sub MyApplication_UnhandledException" & vbNewLine
                ErrorMessage = ErrorMessage & ex.ToString

                MyApplication_WriteLogEntry(ErrorMessage)

            End Try

            ' Setting ExitApplication to False keeps the application running after the exception
            ' instead of ending it.
            e.ExitApplication = False

        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim frmSplashScreen2 As SplashScreen1 = Nothing

            Try
                ' The value is in milliseconds, so the splash screen stays up for at least four
                ' seconds before the main form is shown.
                Me.MinimumSplashScreenDisplayTime = 4000

                frmSplashScreen2 = My.Application.SplashScreen
            Catch ex As Exception
                Dim ErrorMessage As String

                ErrorMessage = "Class MyApplication, Sub MyApplication_Startup" & vbNewLine
                ErrorMessage = ErrorMessage & ex.ToString

                MyApplication_WriteErrorMessage(ErrorMessage)

            End Try
        End Sub


        ''' <summary>
        ''' A False result from Save_Error falls back to the log file. If an exception is thrown,
        ''' the log entry gets the original message with the exception details appended.
        ''' </summary>
        Private Sub MyApplication_WriteErrorMessage(ByVal Message As String)
            Try
                Using clsWriter As New clsMessageWriter
                    clsWriter.SetMyParent = Nothing

                    If frmUVIS._Writer.Save_Error(Message) Then

                    Else
                        MyApplication_WriteLogEntry(Message)
                    End If
                End Using
            Catch ex As Exception
                Dim ErrorMessage As String

                ErrorMessage = "Class MyApplication, Sub MyApplication_Startup" & vbNewLine
                ErrorMessage = ErrorMessage & ex.ToString

                MyApplication_WriteLogEntry(Message & vbNewLine & ErrorMessage)

            End Try
        End Sub
        ''' <summary>
        ''' This is the last-resort writer: it creates a new log writer for each call and records
        ''' the text as an exception entry.
        ''' </summary>
        Private Sub MyApplication_WriteLogEntry(ByVal Message As String)
            Try
                Using clsLogWriter As New clsLogWriter
                    clsLogWriter.SetMyParent = Nothing

                    clsLogWriter.WriteLog(Message, ENUM_LOG_ENTRY.nothing, General.MeasurementRoutines.UVISWriteLogs.Exception)
                End Using
            Catch ex As Exception
                Dim ErrorMessage As String

                ErrorMessage = "Class MyApplication, Sub MyApplication_Startup" & vbNewLine
                ErrorMessage = ErrorMessage & ex.ToString

            End Try
        End Sub

    End Class

End Namespace
