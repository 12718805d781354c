''' <summary>
''' Kind of photometer connected, compared with _Geraet.ConnectionType. clsRemoteControl sets 0
''' for a serial number containing "uv", 1 for any other and -99 when no photometer answers.
''' </summary>
Friend Enum CONNECTION_TYPE As Integer
    UV_VIS = 0
    VIS = 1
    NONE = -99
    ''' <summary>
    ''' frmEnzyme lets wavelengths below 340 nm pass only with this type. The UV/VIS unit is the
    ''' one that measures there (from 190 nm, VIS units from 340 nm), so it is the UV/VIS value.
    ''' </summary>
    Bluetooth = 0
End Enum

''' <summary>
''' Kind of original file handed to frmUVIS.SaveOriginal; clsOriginal picks the file name prefix
''' from it (8 = "brewery_test_").
''' </summary>
Friend Enum ReportType As Integer
    Bier_Protokoll = 8
End Enum

''' <summary>
''' Entry type for clsLogWriter.WriteLog (0 Error to 4 Warning). [nothing] names no type, so the
''' writer falls back to its default, Information.
''' </summary>
Friend Enum ENUM_LOG_ENTRY As Integer
    [nothing] = -1
End Enum

Namespace General

    Friend NotInheritable Class MeasurementRoutines

        ''' <summary>
        ''' Event IDs for clsLogWriter.WriteLog. Exception is 9999, the ID the log writer uses for
        ''' errors.
        ''' </summary>
        Friend Enum UVISWriteLogs As Integer
            Exception = 9999
        End Enum

        Private Sub New()
        End Sub

    End Class

End Namespace
