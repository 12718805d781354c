''' <summary>
''' Rights of the user and of this process, as frmLOG lists them in the environment log. The
''' answers come from the runtime's identity of the process user: the administrator role is the
''' membership in the administrators group (the root group under Mono), and the process runs as
''' administrator, elevated, when its identity is the system account itself.
''' </summary>
Friend Class clsWindowsSecurity
    Implements IDisposable

    Private MyParent As frmUVIS = Nothing
    Private disposed As Boolean = False

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    ''' <summary>True when the user belongs to the administrators group.</summary>
    Friend ReadOnly Property Is_User_In_Admin_Group() As Boolean
        Get
            Try
                Using Identity As Security.Principal.WindowsIdentity = Security.Principal.WindowsIdentity.GetCurrent()
                    Dim Principal As New Security.Principal.WindowsPrincipal(Identity)
                    Return Principal.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
                End Using
            Catch ex As Exception
                WriteError("Property Is_User_In_Admin_Group", ex)
            End Try
            Return False
        End Get
    End Property

    ''' <summary>True when the process runs as the administrator (system) account.</summary>
    Friend ReadOnly Property Is_Run_As_Admin() As Boolean
        Get
            Return Get_Elevation_Type() = TOKEN_ELEVATION_TYPE.TokenElevationTypeFull
        End Get
    End Property

    ''' <summary>True when the process token has full administrator rights.</summary>
    Friend ReadOnly Property Is_Process_Elevated() As Boolean
        Get
            ' Without a split token (no UAC here) an administrator process is always elevated.
            Return Get_Elevation_Type() = TOKEN_ELEVATION_TYPE.TokenElevationTypeFull
        End Get
    End Property

    ''' <summary>"High" for an elevated process, "Medium" for any other.</summary>
    Friend ReadOnly Property Get_Process_Integrity_Level() As String
        Get
            If Is_Process_Elevated Then
                Return "High"
            Else
                Return "Medium"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Full for the system account, Limited for another member of the administrators group,
    ''' Default for any other user.
    ''' </summary>
    Private Function Get_Elevation_Type() As TOKEN_ELEVATION_TYPE
        Try
            Using Identity As Security.Principal.WindowsIdentity = Security.Principal.WindowsIdentity.GetCurrent()
                If Identity.IsSystem Then Return TOKEN_ELEVATION_TYPE.TokenElevationTypeFull
            End Using
            If Is_User_In_Admin_Group Then Return TOKEN_ELEVATION_TYPE.TokenElevationTypeLimited
        Catch ex As Exception
            WriteError("Function Get_Elevation_Type", ex)
        End Try
        Return TOKEN_ELEVATION_TYPE.TokenElevationTypeDefault
    End Function

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim fehler As String = "Class clsWindowsSecurity, " & Caller & ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(fehler, e)
        Catch exc As Exception
        End Try
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    MyParent = Nothing
                End If
            End If
            disposed = True
        Catch ex As Exception
            WriteError("Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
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

End Class
