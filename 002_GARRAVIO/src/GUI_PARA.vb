Namespace GUI_PARA

    ''' <summary>
    ''' Parameters of the LIMS settings window (frmDBLIMS).
    ''' </summary>
    Friend Class clsGUILIMS

        ''' <summary>
        ''' How results go to the LIMS; the values are the ones stored in _LIMS.Type and read by
        ''' clsSendToLIMS and frmOnline (0 nothing, 1 file, 2 serial port, 3 TCP/IP, 4 database,
        ''' 5 ACRON file).
        ''' </summary>
        Friend Enum enumExport As Integer
            [nothing] = 0
            file = 1
            COM = 2
            TCP_IP = 3
            database = 4
            Acron = 5
        End Enum

    End Class

End Namespace
